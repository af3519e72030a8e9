' Handles four close buttons that each just close the form, and runs the client licence check that
' trims the component tree to what the server is licensed for. The check reads an install path
' from HKCU Software\ElviRa\X3Integration and copies DbLUQuery.exe from it into the roaming
' AppData folder. It then writes and runs a three-line batch that queries the server typed in
' appsserver, and expects the utility to leave cals.xml beside it. The CID values in that file are
' gathered into calsfound, and each tree node whose licence number is absent is unchecked and
' removed. Controls are locked for the run and unlocked afterwards, with status text in the
' language picked in language.languagecb.
Imports Microsoft.SqlServer.Management.Smo
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Data
Imports System.io
Imports System.Data.OleDb
Imports System.data.oracleclient
Imports System.Drawing.Color
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Management
Imports System.Xml
Partial Public Class install
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Close() acts on the whole install form, so any of these buttons ends the installer, not just
    ''' one panel.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serversettings_closebutton.Click
        Close()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailclosebutton.Click
        Close()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbfaxinstallclosebutton.Click
        Close()
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ocrclosebutton.Click
        Close()
    End Sub

#Region "Client Install"

    ''' <summary>
    ''' Runs synchronously on the UI thread: clientbuttoninstall first, then the copy, batch run,
    ''' XML read and tree pruning, with fixed sleeps and Update calls so the progress bar visibly
    ''' moves while nothing else is pumped.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clientcheckbutton.Click
        'Run installation procedure
        clientbuttoninstall()
        TreeView1.Enabled = False
        TreeView1.Refresh()
        TreeView1.Update()
        Dim strAppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' Earlier copies are deleted first so that a cals.xml left by a previous run cannot later
        ' pass the FileExists test as this run's result; a missing file just lands in the empty
        ' Catch.
        Try
            My.Computer.FileSystem.DeleteFile(strAppDataPath & "\DBLU.bat")
        Catch ex As Exception
        End Try
        Try
            My.Computer.FileSystem.DeleteFile(strAppDataPath & "\DbLUQuery.exe")
        Catch ex As Exception
        End Try
        Try
            My.Computer.FileSystem.DeleteFile(strAppDataPath & "\cals.xml")
        Catch ex As Exception
        End Try
        If appsserver.Text = "localhost" Or appsserver.Text = "127.0.0.1" Then
            appsserver.Text = Environment.MachineName
            appsserver.Update()
        End If
        ' clientcheckbutton, appsserver and clientconfigclosebutton come back in both outcomes
        ' below, but the install button and mailsystemcb only when cals.xml is found.
        mailsystemcb.Enabled = False
        clientcheckbutton.Enabled = False
        appsserver.Enabled = False
        clientconfiginstallbutton.Enabled = False
        clientconfigclosebutton.Enabled = False

        Dim checkingtext As String
        Dim clienthwlictext As String
        ' If the chosen language is none of these five, both strings stay Nothing and the status
        ' shows just the server name padded by spaces.
        If language.languagecb.Text = "English" Then
            checkingtext = "Checking"
            clienthwlictext = "for client licences ..."
        ElseIf language.languagecb.Text = "Français" Then
            checkingtext = "Vérification"
            clienthwlictext = "de licences client ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            checkingtext = "Überprüfen"
            clienthwlictext = "für Client-Lizenzen ..."
        ElseIf language.languagecb.Text = "Español" Then
            checkingtext = "Comprobación"
            clienthwlictext = "para licencias de cliente ..."
        ElseIf language.languagecb.Text = "Português" Then
            checkingtext = "Verificando"
            clienthwlictext = "para licenças de cliente ..."
        End If
        ToolStripStatusLabel1.Text = checkingtext & " " & appsserver.Text & " " & clienthwlictext
        ' Update forces a repaint now, since the handler keeps the UI thread busy and ordinary
        ' paint messages would wait until it returns.
        Me.Update()
        ToolStripToolStripProgressBar1.Value = 10
        Threading.Thread.Sleep(500)
        Me.Update()

        Dim clientreg As Microsoft.Win32.RegistryKey
        clientreg = Registry.CurrentUser
        ' CreateSubKey opens the key, or creates it empty if absent, so this line does not fail on
        ' a machine without the key.
        Dim actionkey As RegistryKey = clientreg.CreateSubKey("Software\ElviRa\X3Integration")
        Dim x3installpath As String = actionkey.GetValue("X3Install")
        Try
            My.Computer.FileSystem.CopyFile(
                x3installpath & "\utils\DbLUQuery.exe",
                strAppDataPath & "\DbLUQuery.exe")
        Catch ex As Exception
        End Try
        Try
            Dim File_name As String = strAppDataPath & "\DBLU.bat"
            Dim FileLines(2) As String
            ' The batch changes to the drive root, then uses cd /d so the drive switches too, and
            ' finally runs the utility with cals.xml as its output path.
            FileLines(0) = "cd\"
            FileLines(1) = "cd /d " & Quote(strAppDataPath)
            ' Double quotes and percent signs are stripped so the server text cannot close the
            ' quoted -s argument or be read by cmd as a variable reference.
            FileLines(2) = "DbLUQuery.exe -s " & """" & appsserver.Text.Replace("""", "").Replace("%", "") & """" & " -c cal -n " & strAppDataPath & "\cals.xml"
            Dim sw As New System.IO.StreamWriter(File_name)
            Dim iLines As Integer
            For iLines = 0 To 2
                sw.WriteLine(FileLines(iLines))
            Next
            ' Closing the writer flushes the lines to disk before the batch is started below.
            sw.Close()
            Threading.Thread.Sleep(500)
        Catch ex As Exception
        End Try
        Try
            ' Wait is True, so this blocks until the batch exits. It uses Shell's default timeout,
            ' which waits without limit. The batch runs through cmd /c, as only Windows starts a .bat by itself.
            Shell("cmd /c " & Quote(strAppDataPath & "\DBLU.bat"), AppWinStyle.Hide, True)
        Catch ex As Exception
        End Try
        ToolStripToolStripProgressBar1.Value = 30
        Threading.Thread.Sleep(2000)
        Me.Update()
        ' The batch and the utility are removed once it has run; cals.xml is kept because it is
        ' read next.
        Try
            My.Computer.FileSystem.DeleteFile(strAppDataPath & "\DBLU.bat")
        Catch ex As Exception
        End Try
        Try
            My.Computer.FileSystem.DeleteFile(strAppDataPath & "\DbLUQuery.exe")
        Catch ex As Exception
        End Try
        Dim sFileExists As Boolean
        ' The only success test is whether the utility wrote cals.xml; its exit code is never
        ' read.
        sFileExists = My.Computer.FileSystem.FileExists(strAppDataPath & "\cals.xml")
        If sFileExists = True Then
            Dim xmlDoc As New XmlDocument
            ' Load sits outside any Try, so a malformed cals.xml raises out of the handler with
            ' the controls still disabled.
            xmlDoc.Load(strAppDataPath & "\cals.xml")
            Dim servers As XmlNodeList 'declare variable to READ node data
            servers = xmlDoc.GetElementsByTagName("CID")
            ' Each CID's text goes into calsfound through SelectedText rather than by setting
            ' Text. If the CIDs are 256 and 1540 and calsfound's text becomes 2561540, DbLogin
            ' Admin Console and DbDeposit stay, DbArchive stays for DbDeposit, and the other six
            ' nodes are removed.
            For Each server As XmlElement In servers
                calsfound.SelectedText = server.InnerText
            Next

            'dblogin admin console cals = 256
            If calsfound.Text.Contains("256") Then
            Else
                ' The string indexer finds nodes by their Name key; each is unchecked before
                ' removal, and the tests are substring searches over the whole calsfound text.
                TreeView1.Nodes("DbLogin Admin Console").Checked = False
                TreeView1.Nodes("DbLogin Admin Console").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'blobtype manager 1539
            If calsfound.Text.Contains("1539") Then
            Else
                TreeView1.Nodes("DbArchive").Nodes("BLOB Type Manager").Checked = False
                TreeView1.Nodes("DbArchive").Nodes("BLOB Type Manager").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'dbdeposit 1540
            If calsfound.Text.Contains("1540") Then
            Else
                TreeView1.Nodes("DbArchive").Nodes("DbDeposit").Checked = False
                TreeView1.Nodes("DbArchive").Nodes("DbDeposit").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'dbscanner 1542
            If calsfound.Text.Contains("1542") Then
            Else
                TreeView1.Nodes("DbArchive").Nodes("DbScanner").Checked = False
                TreeView1.Nodes("DbArchive").Nodes("DbScanner").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'completely remove treenode dbarchive cals are not valid 1539 blobtype, 1540 dbdeposit nor 1542 dbscanner
            If calsfound.Text.Contains("1539") = False And calsfound.Text.Contains("1540") = False And calsfound.Text.Contains("1542") = False Then
                TreeView1.Nodes("DbArchive").Checked = False
                TreeView1.Nodes("DbArchive").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            ' solvifen cals = 1024
            If calsfound.Text.Contains("1024") Then
            Else
                TreeView1.Nodes("SolviFen").Checked = False
                TreeView1.Nodes("SolviFen").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'dbmail cals = 1280
            If calsfound.Text.Contains("1280") Then
            Else
                TreeView1.Nodes("DbMail").Checked = False
                TreeView1.Nodes("DbMail").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'capture interactive client 514
            If calsfound.Text.Contains("514") Then
            Else
                TreeView1.Nodes("DbCapture Interactive Client").Checked = False
                TreeView1.Nodes("DbCapture Interactive Client").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            'capture admin client 512
            If calsfound.Text.Contains("512") Then
            Else
                TreeView1.Nodes("DbCapture Admin Client").Checked = False
                TreeView1.Nodes("DbCapture Admin Client").Remove()
                TreeView1.Refresh()
                TreeView1.Update()
                Me.Refresh()
                Me.Update()
            End If
            ' Progress jumps from 30 to 100 here; the pruning above sets no intermediate value.
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()
            Threading.Thread.Sleep(500)
            'Alert user that the check is complete
            Dim instcomplete As String
            If language.languagecb.Text = "English" Then
                instcomplete = "Check complete. Please select client(s) required and click Install."
            ElseIf language.languagecb.Text = "Français" Then
                instcomplete = "Vérifiez complet. Veuillez sélectionner client(s) requis et cliquez sur Installez." 'not native
            ElseIf language.languagecb.Text = "Deutsch" Then
                instcomplete = "Überprüfen abgeschlossen. Wählen Sie Client(s), und klicken Sie auf Installieren." 'not native
            ElseIf language.languagecb.Text = "Español" Then
                instcomplete = "Compruebe completa. Por favor, seleccione cliente(s) requerido y haga clic en Instalar." 'not native
            ElseIf language.languagecb.Text = "Português" Then
                instcomplete = "Verifique completa. Por favor seleccione cliente(s) exigido e clique em Instalar." 'not native
            End If
            ToolStripStatusLabel1.Text = instcomplete
            Me.Update()
            ' Only the success path re-enables the install button and clientcb, so Install is
            ' reachable only after a licence list was read.
            clientcheckbutton.Enabled = True  'renable click
            appsserver.Enabled = True  'renable appserver address 1.5.0
            mailsystemcb.Enabled = True  '3.2.5.0 renable mail system control
            clientconfiginstallbutton.Enabled = True  'renable install button
            clientconfigclosebutton.Enabled = True
            Me.Update()
            ' ExpandAll shows every surviving node so the user can tick the clients to install.
            TreeView1.ExpandAll()
            TreeView1.Enabled = True
            TreeView1.Refresh()
            TreeView1.Update()
            clientcb.Enabled = True
            Me.Refresh()
            Me.Update()
        Else
            'Alert user to installation failure to find cals.xml after running dblquery utility
            Dim appserverfail As String
            Dim customercheckaddress As String
            If language.languagecb.Text = "English" Then
                appserverfail = "The check has failed to find an installation on "
                customercheckaddress = ",please check the address and try again."
            ElseIf language.languagecb.Text = "Français" Then
                appserverfail = "La vérification n'a pas réussi à trouver une installation sur " 'not native
                customercheckaddress = ",s'il vous plaît vérifier l'adresse et essayer à nouveau." 'not native
            ElseIf language.languagecb.Text = "Deutsch" Then
                appserverfail = "Die Prüfung hat es versäumt, eine Installation auf finden " 'not native
                customercheckaddress = ",bitte überprüfen Sie die Adresse und versuchen Sie es erneut." 'not native
            ElseIf language.languagecb.Text = "Español" Then
                appserverfail = "El cheque no ha logrado encontrar una instalación en " 'not native
                customercheckaddress = ",compruebe la dirección e inténtelo de nuevo, por favor." 'not native
            ElseIf language.languagecb.Text = "Português" Then
                appserverfail = "O cheque não foi capaz de encontrar uma instalação em " 'not native
                customercheckaddress = ",por favor verifique o endereço e tente novamente." 'not native
            End If
            ' The message box is modal, so the controls below stay locked until the user dismisses
            ' it.
            MsgBox(appserverfail & appsserver.Text & customercheckaddress)
            clientcheckbutton.Enabled = True  'renable click
            appsserver.Enabled = True  'renable appserver address 1.5.0
            ' The install button stays disabled after a failed check, so the user must correct the
            ' address and check again before installing.
            clientconfiginstallbutton.Enabled = False
            clientconfigclosebutton.Enabled = True
            Me.Update()
            ' The progress bar is reset to 0 so a later retry starts from an empty bar.
            ToolStripToolStripProgressBar1.Value = 0
            Me.Update()
            Dim stepnotify As String
            If language.languagecb.Text = "English" Then
                stepnotify = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                stepnotify = "Attente de saisies utilisateur ..." 'not native
            ElseIf language.languagecb.Text = "Deutsch" Then
                stepnotify = "Warten auf Benutzereingaben ..." 'not native
            ElseIf language.languagecb.Text = "Español" Then
                stepnotify = "Esperando datos introducidos por el usuario ..." 'not native
            ElseIf language.languagecb.Text = "Português" Then
                stepnotify = "Aguardando a entrada do usuário ..." 'not native
            End If
            ToolStripStatusLabel1.Text = stepnotify
            Me.Update()
        End If

    End Sub

#End Region

End Class
