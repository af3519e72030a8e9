' Lets a user view, add, edit and delete mappings between archive table fields and email
' properties, and stores them as XML in the DbLogin environment settings. When the form is shown
' it restores its layout, connects and logs on to the archive server, then ReloadData loads the
' document cache once, reads the mappings into the shared myMappings list and redraws the list
' view. All edits change only myMappings, and each list row's index matches its position in that
' list. SaveChanges rewrites the whole EmailMappings section from myMappings, while Refresh or a
' server change rereads it and drops unsaved edits.
Imports SyriRia
Imports ZALBEREN.Globalization

Public Class EmailEditorMainForm

    ''' <summary>
    ''' Email property names a mapping can target; UpdateDisplay turns such a name into a display
    ''' string by adding the "PLUGIN_EMAIL_" prefix.
    ''' </summary>
    Public Shared DefinedMappings() As String = {"SENDER", "RECIPIENT", "SUBJECT", "DATERCVD", "NATTACH", "ATTACHLIST", "TOLIST", "CCLIST"}
    ''' <summary>
    ''' In-memory mappings in list-view order; the edit and delete handlers use a selected row's
    ''' Index directly as a position in this list.
    ''' </summary>
    Public Shared myMappings As New List(Of EmailMapping)
    Public Shared myArchive As DbArchive
    ''' <summary>
    ''' Empty means Form1_Shown and ChangeServer log on with a fixed name and password; otherwise
    ''' they log on with this session ID.
    ''' </summary>
    Public SIDStr As String
    ''' <summary>
    ''' Reused by SaveChanges, which loads the current settings into it on each save.
    ''' </summary>
    Public Shared doc As New System.Xml.XmlDocument
    Public Shared dbloginsession As New DbLoginLib.Session
    ''' <summary>
    ''' Reset whenever a new archive connection is made, so that ReloadData loads the document cache
    ''' again for that connection.
    ''' </summary>
    Public Shared loadedTables As Boolean
    Public Shared email() As EmailMapping
    Public Shared dirty As Boolean

    ''' <summary>
    ''' Linear scan that returns True at the first mapping whose table and field both match, and
    ''' False for an empty list.
    ''' </summary>
    Public Shared Function MappingExists(ByVal table As String, ByVal field As String) As Boolean
        For mapIndex As Integer = 0 To myMappings.Count - 1
            Dim thisMapping As EmailMapping = myMappings.Item(mapIndex)
            If (thisMapping.TableName = table) AndAlso (thisMapping.FieldName = field) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds myMappings from the stored settings XML; the list is cleared first, so any early
    ''' exit leaves it empty.
    ''' </summary>
    Private Sub ReadEmailMappings()

        Dim nprops As Integer = 0
        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim sb As New System.Text.StringBuilder(32000)
        Dim bufsize As Integer = sb.Capacity
        Dim xmlmap As String = String.Empty
        Try

            myMappings.Clear()

            ' A status of 13 is treated as a request to retry once with a new builder of capacity
            ' bufsize; any other nonzero status after that aborts the read.
            Dim status As Integer = DbLoginIf.DbCSGetEnvAppXML("Live", "DbArchive", sb, bufsize)
            If status = 13 Then
                sb = New System.Text.StringBuilder(bufsize)
                status = DbLoginIf.DbCSGetEnvAppXML("Live", "DbArchive", sb, bufsize)
            End If

            If status <> 0 Then
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("PE_ERR_NO_MAP"), ZALBEREN.Globalization.MessageFactory.GetString("PE_TITLE"))
                Exit Sub
            End If

            xmlmap = sb.ToString
            doc.LoadXml(xmlmap)
            ' Set as soon as the settings XML parses, before any mapping has been found.
            dirty = True

            'Find the email mapping section
            Dim mappingNode As System.Xml.XmlNode = doc.SelectSingleNode("//EmailMappings")
            If mappingNode Is Nothing Then Exit Sub

            'Extract all the email mapping fields
            Dim mappings As System.Xml.XmlNodeList = doc.SelectNodes("//EmailMapping")
            If mappings Is Nothing Then Exit Sub

            'Check whether all mapping fields exist. If any are missing then we will reconstruct them. It doesn't matter if there are too many fields
            Dim inMap As String = mappingNode.InnerXml
            Dim thisMapping As EmailMapping
            For Each mapNode As System.Xml.XmlNode In mappings
                Dim atTable As System.Xml.XmlNode = mapNode.SelectSingleNode("./Table")
                Dim atField As System.Xml.XmlNode = mapNode.SelectSingleNode("./Field")

                Dim atMap As System.Xml.XmlNode = mapNode.SelectSingleNode("./Email")
                Dim ok As Boolean = True

                ' If a node lacks a Table, Field or Email child, the InnerText read fails, the
                ' Catch below shows the exception, and mappings added before it stay in the list.
                If ok Then
                    thisMapping.TableName = atTable.InnerText
                    thisMapping.FieldName = atField.InnerText
                    thisMapping.EmailField = atMap.InnerText
                    myMappings.Add(thisMapping)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub EmailEditorMainForm_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick

    End Sub

#Region "LOAD IN FIRST"
    ''' <summary>
    ''' Order matters: the layout is restored and the edit and delete tools are disabled before
    ''' connecting, and data is loaded only after a successful logon.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        myArchive = New DbArchive
        Dim myServerForm As New ArchiveServerDetailsForm
        Dim archiveConnected As Boolean 'True if we are connected to the archive server
        Dim archiveLogon As Integer 'Non-zero if we can log on successfully

        Dim userName As String = String.Empty

        LoadDisplayLayout()

        loadedTables = False

        ' Toolbars(1) is the second toolbar in the manager's collection.
        Me.UltraToolbarsManager1.Toolbars(1).Tools("EditMapping").SharedProps.Enabled = False
        Me.UltraToolbarsManager1.Toolbars(1).Tools("DeleteMapping").SharedProps.Enabled = False
        Dim srvName As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Name", ""))
        Dim darchiveport As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Port", "31417"))
        ' With no stored server name, the dialog repeats until a connection succeeds; Cancel
        ' closes the form. Only a successful server and port are written back to the registry.
        If srvName = "" Then

            archiveConnected = False
            Do
                If myServerForm.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Me.Close()
                    Exit Sub
                End If

                archiveConnected = (myArchive.DbCSConnect(myServerForm.serverName, myServerForm.serverPort) IsNot Nothing)
            Loop Until archiveConnected

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Name", myServerForm.serverName)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Port", myServerForm.serverPort.ToString)

            srvName = myServerForm.serverName
            darchiveport = CStr(myServerForm.serverPort)
        Else
            ' The connect result is not checked here; a failed connection surfaces through the
            ' logon result below.
            myArchive.DbCSConnect(srvName, CInt(darchiveport))
        End If

        'Log in using the currently defined login name and password
        If SIDStr = "" Then
            archiveLogon = myArchive.DbCSLogon("administrator", "administrator")
        Else
            archiveLogon = myArchive.DbCSSIDLogon(SIDStr)
        End If


        'Did we manage to log on?
        If archiveLogon = 0 Then
            MsgBox(String.Format(MessageFactory.GetString("ERR_LOGON_ARCHIVE", "Unable to logon to DbArchive server on {0} ({1})"), srvName, darchiveport))
            Me.Close()
            Exit Sub
        End If

        ReloadData()
    End Sub

#Region "DISPLAY LAYOUT"
    'This function reads the display layout of this form from the registry
    Private Sub LoadDisplayLayout()
        Try
            ' The stored value may be the state's name or its number as text, and Enum.Parse
            ' accepts both; if nothing is stored, the default is Maximized.
            Me.WindowState = [Enum].Parse(GetType(FormWindowState), CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "WindowState", Windows.Forms.FormWindowState.Maximized)))
            ' Position and size are restored only for a normal window, because those values are
            ' saved only in that state.
            If Me.WindowState = Windows.Forms.FormWindowState.Normal Then
                Me.Top = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Top", Me.Top))
                Me.Left = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Left", Me.Left))
                Me.Width = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Width", Me.Width))
                Me.Height = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Height", Me.Height))
            End If

            ' A missing value gives -1. Any failure stops the remaining reads, so later columns
            ' keep their designer widths.
            UltraListView1.MainColumn.Width = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "DescWidth", -1))
            UltraListView1.SubItemColumns.Item("Table Name").Width = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "SrcTableWidth", -1))
            UltraListView1.SubItemColumns.Item("Field Name").Width = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "SrcFieldWidth", -1))
            UltraListView1.SubItemColumns.Item("Email Mapping").Width = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "DestTableWidth", -1))
        Catch ex As Exception
            'Don't let errors in reading the registry crash the application - use default values if we catch any error
        End Try
    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Runs at start-up, on Refresh and after a server change; because ReadEmailMappings clears the
    ''' list, any unsaved edits are lost.
    ''' </summary>
    Private Sub ReloadData()

        UltraListView1.Items.Clear()

        'Get the list of tables we have in the archive
        'Get parameters only if we have not loaded the tables
        If Not loadedTables Then
            ' A nonzero result from the document cache load is treated as failure and closes the
            ' form; on success the cache is not loaded again until loadedTables is reset.
            If myArchive.GetDocumentCache = 0 Then
                loadedTables = True
            Else
                MessageBox.Show(MessageFactory.GetString("PE_EMAIL_BAD_DOC_FORMATS"), MessageFactory.GetString("PE_TITLE"))
                Me.Close()
                Exit Sub
            End If
        End If

        'Get number of email mappings
        Dim nmaps As Integer = myArchive.tableCount

        ReadEmailMappings()
        UpdateDisplay()
        UpdateToolBar()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from myMappings in index order, which keeps row Index equal to list
    ''' position. For example, EmailField "SENDER" is shown as the localized string for
    ''' "PLUGIN_EMAIL_SENDER".
    ''' </summary>
    Private Sub UpdateDisplay()
        Dim mapIndex As Integer
        Dim thisItem As Infragistics.Win.UltraWinListView.UltraListViewItem

        UltraListView1.Items.Clear()
        For mapIndex = 0 To myMappings.Count - 1
            Dim thisMapping As EmailMapping = myMappings.Item(mapIndex)
            ' The key puts the list index and a separator before the table name so that every row
            ' gets a distinct key. For example, "Orders" at index 2 gives "2|Orders".
            thisItem = UltraListView1.Items.Add(mapIndex & "|" & thisMapping.TableName)
            thisItem.Value = thisMapping.TableName
            thisItem.SubItems.Item("Field Name").Value = thisMapping.FieldName
            thisItem.SubItems.Item("Email Mapping").Value = MessageFactory.GetString("PLUGIN_EMAIL_" & thisMapping.EmailField)
        Next
    End Sub

    ''' <summary>
    ''' Returns "" if the named table is not found or fno is outside 0 to columnCount - 1. For
    ''' example, with columnCount 3, fno 3 gives "".
    ''' </summary>
    Private Function GetFieldName(ByVal doc As String, ByVal fno As Integer) As String
        'Get the template row matching the required document name
        Dim template As rowFormatStruct = myArchive.FindTable(doc)

        'No match found ?
        If (template Is Nothing) Then Return ""

        'Is the field index out of bounds?
        If fno < 0 Then Return ""
        If fno >= template.columnCount Then Return ""

        'The results were OK, therefore we have found a match
        Return template.columns(fno).name
    End Function

    ''' <summary>
    ''' Several tool keys share one action, for example the toolbar and menu versions of Refresh.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Select Case e.Tool.Key
            Case "ChangeServer", "ChangeArchiveServerMenu", "ServerDetails"
                ChangeServer()
            Case "AddNewMapping"
                AddNewLink()
            Case "Refresh", "RefreshMenu"
                ReloadData()
            Case "Exit"
                Close()
            Case "About", "AboutMenu"
                Dim f As New DbEmailEditorAboutBox
                f.ShowDialog()
                f = Nothing
            Case "DeleteMapping"
                DeleteLink()
            Case "SaveChanges"
                SaveChanges()
            Case "EditMapping"
                ' Passing Nothing is fine because the double-click handler reads only the current
                ' selection, not its event arguments.
                UltraListView1_ItemDoubleClick(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Writes myMappings back into the settings, in list order, replacing whatever was stored
    ''' before.
    ''' </summary>
    Private Sub SaveChanges()
        Dim mapStr As String = String.Empty

        Dim sb As New System.Text.StringBuilder(32000)
        Dim bufsize As Integer = sb.Capacity

        Dim myMap As EmailMapping
        For Each myMap In myMappings
            ' Each value is XML-escaped before it is put into the fragment. For example, a table
            ' named A&B is written as A&amp;B.
            mapStr = mapStr + "<EmailMapping><Table>" + System.Security.SecurityElement.Escape(myMap.TableName) + "</Table><Field>" + System.Security.SecurityElement.Escape(myMap.FieldName) + "</Field><Email>" + System.Security.SecurityElement.Escape(myMap.EmailField) + "</Email></EmailMapping>"
        Next

        ' The current settings are fetched again, not taken from the copy read at load time, so
        ' every other part of the stored XML is written back unchanged. Status 13 triggers the
        ' same single retry as in ReadEmailMappings.
        Dim status As Integer = DbLoginIf.DbCSGetEnvAppXML("Live", "DbArchive", sb, bufsize)
        If status = 13 Then
            sb = New System.Text.StringBuilder(bufsize)
            status = DbLoginIf.DbCSGetEnvAppXML("Live", "DbArchive", sb, bufsize)
        End If

        If status <> 0 Then
            MessageBox.Show(MessageFactory.GetString("PE_ERR_SAVE_MAP", "Unable to save the email mappings"), MessageFactory.GetString("PE_TITLE"))
            Exit Sub
        End If

        doc.LoadXml(sb.ToString)

        'Find the email mapping section
        Dim mappingnode As System.Xml.XmlNode = doc.SelectSingleNode("//EmailMappings")
        ' If there is no EmailMappings section, one is created under the CONFIGURATION element,
        ' and the save is abandoned when that element is also missing.
        If mappingnode Is Nothing Then
            Dim confnode As System.Xml.XmlNode = doc.SelectSingleNode("//CONFIGURATION")

            If confnode Is Nothing Then
                MessageBox.Show("Incorrectly formatted DbLogin settins")
                Exit Sub
            End If
            confnode.AppendChild(doc.CreateNode(System.Xml.XmlNodeType.Element, "", "EmailMappings", ""))

            mappingnode = doc.SelectSingleNode("//EmailMappings")
        End If

        ' Replaces the section's whole content, so an empty myMappings leaves an empty
        ' EmailMappings element.
        mappingnode.InnerXml = mapStr
        status = DbLoginIf.DbCSSetEnvAppXML("Live", "DbArchive", doc.OuterXml)
        If status <> 0 Then
            MessageBox.Show(MessageFactory.GetString("PE_ERR_SAVE_MAP", "Unable to save the email mappings"), MessageFactory.GetString("PE_TITLE"))
        End If

    End Sub

#Region "EDIT LINK"
    ''' <summary>
    ''' Logs off the current session and starts a new archive object, so the document cache must be
    ''' reloaded; loadedTables is cleared for that reason.
    ''' </summary>
    Private Sub ChangeServer()

        Dim myServerForm As New ArchiveServerDetailsForm
        Dim archiveConnected As Boolean 'True if we are connected to the archive server
        Dim archiveLogon As Integer 'Non-zero if we can log on successfully

        myArchive.DbCSLogoff()
        myArchive = New DbArchive
        loadedTables = False

        'Populate the form with currently defined server name and port number
        Dim archivename As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Name", ""))
        Dim darchiveport As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Port", "31417"))

        ' The dialog starts with the stored server; CInt needs the stored port to be numeric text.
        myServerForm.serverName = archivename
        myServerForm.serverPort = CInt(darchiveport)

        'Prompt the user for a different server and port number
        'Keep trying until the user cancels or gets the parameters correct
        archiveConnected = False
        Do
            If myServerForm.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                ' Cancel here closes the whole main form, not just the dialog.
                Me.Close()
                Exit Sub
            End If

            archiveConnected = (myArchive.DbCSConnect(myServerForm.serverName, myServerForm.serverPort) IsNot Nothing)
        Loop Until archiveConnected

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Name", myServerForm.serverName)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Port", myServerForm.serverPort.ToString)

        archivename = myServerForm.serverName
        darchiveport = CStr(myServerForm.serverPort)

        'Log in using the currently defined login name and password
        If SIDStr = "" Then
            archiveLogon = myArchive.DbCSLogon("administrator", "administrator")
        Else
            archiveLogon = myArchive.DbCSSIDLogon(SIDStr)
        End If

        'Did we manage to log on?
        If archiveLogon = 0 Then
            MsgBox(String.Format(MessageFactory.GetString("PE_ERR_LOGON_ARCHIVE", "Unable to logon to DbArchive server on {0} ({1})"), archivename, darchiveport))
            ChangeServer()
            Exit Sub
        End If

        'Reload the data

        ReloadData()
    End Sub

    ''' <summary>
    ''' Needs at least one selected row. The edited mapping replaces the old one at the same index,
    ''' which keeps list order and row indexes lined up.
    ''' </summary>
    Private Sub UltraListView1_ItemDoubleClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs) Handles UltraListView1.ItemDoubleClick
        Dim f As New EmailEditForm

        f.myArchive = myArchive
        f.mapping = myMappings.Item(UltraListView1.SelectedItems(0).Index)

        Dim idx As Integer = UltraListView1.SelectedItems(0).Index

        ' If the dialog is not confirmed with OK, myMappings is not changed.
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Replace the link form
            Dim newMap As EmailMapping = f.mapping
            myMappings.RemoveAt(idx)
            myMappings.Insert(idx, newMap)

            'Refresh the data set
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the double-click handler: the mapping at the selected row's index is edited
    ''' and then put back in the same position.
    ''' </summary>
    Private Sub EditLink()
        Dim f As New EmailEditForm

        f.myArchive = myArchive
        f.mapping = myMappings.Item(UltraListView1.SelectedItems(0).Index)

        Dim idx As Integer = UltraListView1.SelectedItems(0).Index

        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Replace the link form
            Dim newMap As EmailMapping = f.mapping
            myMappings.RemoveAt(idx)
            myMappings.Insert(idx, newMap)

            'Refresh the data set
            UpdateDisplay()
        End If
    End Sub

#End Region


    ''' <summary>
    ''' A confirmed new mapping is appended, so it appears as the last row after the redraw.
    ''' </summary>
    Private Sub AddNewLink()
        Dim f As New EmailAddForm

        f.myArchive = myArchive
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Add the new link to the array of links
            myMappings.Add(f.mapping)

            'Refresh the data set
            UpdateDisplay()
        End If
    End Sub

    Private Sub EmailEditorMainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Localization is set up before the form is registered with UIFactory.
        UIFactory.SetLocalization()
        UIFactory.Instance.AddForm(Me)
    End Sub

    ''' <summary>
    ''' Runs on every close, including the closes triggered by a failed connection or logon.
    ''' </summary>
    Private Sub EmailEditorMainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveDisplayLayout()
    End Sub

    ''' <summary>
    ''' Mirrors LoadDisplayLayout. Errors are ignored, so a failed registry write never blocks
    ''' closing.
    ''' </summary>
    Private Sub SaveDisplayLayout()
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "WindowState", Me.WindowState)
            If Me.WindowState = Windows.Forms.FormWindowState.Normal Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Top", Me.Top)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Left", Me.Left)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Width", Me.Width)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "Height", Me.Height)
            End If

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "DescWidth", UltraListView1.MainColumn.Width)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "SrcFieldWidth", UltraListView1.SubItemColumns("Field Name").Width)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbEmail\MainForm", "DestTableWidth", UltraListView1.SubItemColumns("Email Mapping").Width)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing without a selection; the confirmation box defaults to No, so pressing Enter
    ''' does not delete.
    ''' </summary>
    Private Sub DeleteLink()

        If UltraListView1.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        If MsgBox(String.Format(MessageFactory.GetString("PE_PLUGIN_EMAIL_CONFIRM_DELETE", "Are you sure you wish to delete email mapping {0}?"), UltraListView1.SelectedItems(0).Text), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Relies on the row index matching the position in myMappings, which UpdateDisplay
        ' guarantees.
        Dim idx As Integer = UltraListView1.SelectedItems(0).Index
        myMappings.RemoveAt(idx)

        'Refresh the data set
        UpdateDisplay()

    End Sub

    Private Sub UltraListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraListView1.Click

    End Sub

    ''' <summary>
    ''' Edit and Delete are enabled only when exactly one row is selected, because both act on
    ''' SelectedItems(0).
    ''' </summary>
    Private Sub UpdateToolBar()
        Me.UltraToolbarsManager1.Tools("EditMapping").SharedProps.Enabled = UltraListView1.SelectedItems.Count = 1
        Me.UltraToolbarsManager1.Tools("DeleteMapping").SharedProps.Enabled = UltraListView1.SelectedItems.Count = 1
    End Sub

    Private Sub UltraListView1_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles UltraListView1.ItemSelectionChanged
        UpdateToolBar()
    End Sub
End Class
