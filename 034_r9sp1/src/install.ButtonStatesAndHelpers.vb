' Helpers for the install form. The first few grant folder access, end processes by name, reset
' file attributes and quote strings. A group of enable-state routines turns each section's install
' or test button on only when that section's required text fields hold something other than
' whitespace. The click handler lets the user pick a solution.xml and copies its web and print
' server names and ports into the server settings fields. It then enables those controls and
' reports the outcome in the status bar, using the language chosen in language.languagecb.
Imports System
Imports System.Threading
Imports System.IO
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Xml
Imports System.Management
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security
Imports System.Security.Permissions
Partial Public Class install
    Inherits System.Windows.Forms.Form

    'set folder permissions on specified path, inherited by subfolders and files
    Private Function SetAllFolderPerms(ByVal path As String) As Boolean
        ' The result is True only if every step, from creating the folder through writing the ACL
        ' back, completes.
        Dim blnStatus As Boolean
        Dim sidEveryone As System.Security.Principal.SecurityIdentifier
        Dim dirAc As DirectorySecurity

        ' Any exception from creating the folder or from reading or writing its ACL is swallowed
        ' and comes back only as False.
        Try
            ' A missing folder is created first so GetAccessControl has a target. CreateDirectory
            ' also creates any missing parent folders.
            If Not Directory.Exists(path) Then
                Directory.CreateDirectory(path)
            End If

            'get current access rules on folder
            dirAc = Directory.GetAccessControl(path)

            'create sid for: Everyone account
            sidEveryone = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing)

            'grant the account full control
            dirAc.AddAccessRule(New FileSystemAccessRule(sidEveryone, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))

            'apply the modified access rules
            Directory.SetAccessControl(path, dirAc)
            ' The rule written above uses ContainerInherit Or ObjectInherit with
            ' PropagationFlags.None, so it covers the folder itself, its subfolders and its files.
            blnStatus = True
        Catch
            blnStatus = False
        End Try
        Return blnStatus
    End Function

    ''' <summary>
    ''' ProcessName carries no ".exe" extension, so callers pass the bare name. There is no handler
    ''' here, so if one Kill fails the exception reaches the caller and the remaining processes are
    ''' not examined.
    ''' </summary>
    Public Function killprocess(ByVal processname As String)

        Dim Processes() As Process
        Processes = Process.GetProcesses
        Dim i As Integer
        ' GetUpperBound(0) is the last index. An empty array gives -1, so the loop body never
        ' runs.
        For i = 0 To Processes.GetUpperBound(0)
            If (Processes(i).ProcessName = processname) Then
                Processes(i).Kill()
            End If
        Next
    End Function
    ''' <summary>
    ''' Each enable routine trims before testing length, so whitespace-only input counts as blank.
    ''' For example, a web server port of "  " has trimmed length 0 and keeps the button disabled.
    ''' </summary>
    Private Sub INSTALLBUTTONSERVERSETTINGS()
        serversettings_installbutton.Enabled = (solutionsxmltb.Text.Trim.Length > 0) And (x3printservername.Text.Trim.Length > 0) And (x3printserverport.Text.Trim.Length > 0) And (x3webservername.Text.Trim.Length > 0) And (x3webserverport.Text.Trim.Length > 0)
    End Sub
    Private Sub INSTALLBUTTONFOLDERSETTINGS()
        poolinstallbutton.Enabled = (poolaliasname.Text.Trim.Length > 0) And (poolaliasuser.Text.Trim.Length > 0)
    End Sub
    Private Sub INSTALLBUTTONEMAILSETTINGS()
        dbmailserverinstallbutton.Enabled = (mailserver.Text.Trim.Length > 0) And (mailserverport.Text.Trim.Length > 0) And (mailserveradminaddress.Text.Trim.Length > 0) And (mailserverreplyaddress.Text.Trim.Length > 0)
    End Sub
    Private Sub INSTALLBUTTONFAXSETTINGS()
        dbfaxinstallbutton.Enabled = (faxserver.Text.Trim.Length > 0) And (hostphone.Text.Trim.Length > 0)
    End Sub
    Private Sub CLIENTBUTTONINSTALL()
        clientcheckbutton.Enabled = (appsserver.Text.Trim.Length > 0)
    End Sub
    Private Sub OCRBUTTONINSTALL()
        ocrinstallbutton.Enabled = (ocrappsservertb.Text.Trim.Length > 0) And (importfolder.Text.Trim.Length > 0)
    End Sub
    Private Sub TESTSQLBUTTON()
        database_testconnection.Enabled = (sql_instance_name.Text.Trim.Length > 0)
    End Sub
    ''' <summary>
    ''' Index 1 requires user, password and database name, while index 0 requires instance name and
    ''' database name. Any other index, such as -1 for no selection, leaves the button's current
    ''' state untouched.
    ''' </summary>
    Private Sub INSTALLBUTTONDBSETTINGS()
        If sql_auth_type.SelectedIndex = 1 Then
            database_installbutton.Enabled = (sql_sql_user.Text.Trim.Length > 0) And (sql_sql_pass.Text.Trim.Length > 0) And (databasename.Text.Trim.Length > 0)
        ElseIf sql_auth_type.SelectedIndex = 0 Then
            database_installbutton.Enabled = (sql_instance_name.Text.Trim.Length > 0) And (databasename.Text.Trim.Length > 0)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the text in double quotes as given, e.g. C:\Program Files becomes "C:\Program Files".
    ''' </summary>
    Function Quote(ByVal s As String) As String
        Return """" & s & """"
    End Function

    ''' <summary>
    ''' Only the folder's top-level files are visited, because GetFiles is called without a
    ''' recursive search option.
    ''' </summary>
    Public Function PermissionsAllFilesInFolder(ByVal FolderPath As String) As Boolean

        ' Process all files in the directory passed in.
        Dim fileEntries As String() = Directory.GetFiles(FolderPath.Replace("\", Path.DirectorySeparatorChar))
        Dim fileName As String
        For Each fileName In fileEntries
            ' The test is exact equality with Normal, so a file flagged only Archive is reset too.
            ' A file flagged ReadOnly Or Archive is set to Normal, which clears its read-only
            ' flag.
            If File.GetAttributes(fileName) <> System.IO.FileAttributes.Normal Then
                System.IO.File.SetAttributes(fileName, System.IO.FileAttributes.Normal)
            End If
        Next fileName
    End Function
    ''' <summary>
    ''' ShowDialog's result is not checked. On Cancel the file name stays "*.xml", which fails the
    ''' solution.xml test below and shows the error status.
    ''' </summary>
    Private Sub browseforsollutionsxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseforsollutionsxml.Click
        OpenFileDialog1.FileName = "*.xml"
        OpenFileDialog1.ShowDialog()
        solutionsxmltb.Text = OpenFileDialog1.FileName

        Try
            ' A substring test on the whole path. It accepts any path containing "solution.xml"
            ' and rejects a different letter case such as "Solution.xml".
            If solutionsxmltb.Text.Contains("solution.xml") Then
                ' Errors while loading or reading the file are caught by the inner handler and
                ' passed on to the outer handler, which shows its message for them.
                Try
                    Dim xml As New XmlDocument()
                    ' With no resolver, external resources the file refers to, such as DTDs, are
                    ' not fetched during Load.
                    xml.XmlResolver = Nothing
                    xml.Load(solutionsxmltb.Text)

                    ' Each loop assigns every matching element in turn, so the last match in
                    ' document order wins. With no match, the field keeps its previous text.
                    Dim webServerNodes As XmlNodeList = xml.GetElementsByTagName("component.web.servername")

                    For Each webServerNode As XmlElement In webServerNodes
                        x3webservername.Text = webServerNode.InnerText

                    Next

                    Dim node As XmlNodeList = xml.GetElementsByTagName("web.http.port")

                    For Each port As XmlElement In node
                        x3webserverport.Text = port.InnerText
                    Next

                    Dim node1 As XmlNodeList = xml.GetElementsByTagName("component.report.servername")

                    For Each printServerNode As XmlElement In node1
                        x3printservername.Text = printServerNode.InnerText

                    Next

                    Dim printPortNodes As XmlNodeList = xml.GetElementsByTagName("report.service.printport")

                    For Each printPortNode As XmlElement In printPortNodes
                        x3printserverport.Text = printPortNode.InnerText

                    Next

                    ' Fallbacks apply only when the file supplied nothing and the field was
                    ' already empty: the local machine name for the server and "1890" for the
                    ' port.
                    If x3printservername.Text = "" Then
                        x3printservername.Text = System.Environment.MachineName()
                    End If
                    If x3printserverport.Text = "" Then
                        x3printserverport.Text = "1890"
                    End If

                    ' These are enabled directly rather than through INSTALLBUTTONSERVERSETTINGS.
                    ' The install button is therefore on even if the web server fields are still
                    ' blank.
                    x3serverssetupgb.Enabled = True
                    serversettings_installbutton.Enabled = True
                    x3printservername.Enabled = True
                    x3printserverport.Enabled = True
                    x3webservername.Enabled = True
                    x3webserverport.Enabled = True


                    ' The message is chosen by matching the language box text against five names.
                    ' Any other text leaves the status label as it was. Update repaints the form
                    ' at once, so the message shows before the handler returns.
                    If language.languagecb.Text = "Français" Then
                        ToolStripStatusLabel1.Text = "Sage X3 chemin solution.xml confirmé."
                        Me.Update()
                    ElseIf language.languagecb.Text = "English" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml path confirmed."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Español" Then
                        ToolStripStatusLabel1.Text = "Sage X3 camino solution.xml confirmado."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Português" Then
                        ToolStripStatusLabel1.Text = "Sage X3 caminho solution.xml confirmada."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml Pfad bestätigt."
                        Me.Update()
                    End If
                    Me.Update()


                Catch ex As Exception
                    Throw
                End Try

            Else

                ' At this point solutionsxmltb already holds the rejected path. Only the status
                ' message changes before the early exit.
                If language.languagecb.Text = "Français" Then
                    ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "English" Then
                    ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Español" Then
                    ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Português" Then
                    ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Deutsch" Then
                    ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                    Me.Update()
                End If

                Exit Sub
            End If
        Catch ex As Exception
            ' This handler covers failures outside the inner Try, such as the substring test on
            ' the path, and those passed on from the inner handler.
            If language.languagecb.Text = "Français" Then
                ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "English" Then
                ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                Me.Update()
            End If
            Exit Sub
        End Try

    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbinfogb.Enter

    End Sub

End Class
