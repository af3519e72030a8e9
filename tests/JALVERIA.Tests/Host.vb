Imports System.Reflection
Imports System.Text
Imports Infragistics.Win.UltraWinToolbars
Imports JALVERIA
Imports SyriRia

Namespace JALVERIA.Tests

    ''' <summary>
    ''' Test host: seeds the sign-in store with the DbArchive settings, opens the e-mail mappings editor
    ''' with the administrator's SID as the console does, runs one job on it and prints what it saw as
    ''' "name=value" lines. Message boxes are printed as "box=text" and closed.
    ''' </summary>
    Public Module Host

        ''' <summary>
        ''' Steps waiting for their form, in the order the forms are expected to appear; each pairs
        ''' a form class name with the action to run on it, and Drive removes one only when the top
        ''' visible form has that name.
        ''' </summary>
        Private ReadOnly steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        ''' <summary>
        ''' Forms already handled; Drive runs on every idle tick, so without this list it would run
        ''' a step again or print a message box twice while that form stays open.
        ''' </summary>
        Private ReadOnly acted As New List(Of Form)

        <STAThread()> _
        Public Function Main(ByVal args() As String) As Integer
            ' Seeds one mapping, LETTER.SENDER sent as SENDER; the returned SID is given to the
            ' editor below.
            Dim sid As String = Seed("<EmailMapping><Table>LETTER</Table><Field>SENDER</Field><Email>SENDER</Email></EmailMapping>")
            ' An error the forms do not catch ends the job instead of waiting on its dialog.
            AddHandler Application.ThreadException, Sub(sender, e)
                                                        Print("error", e.Exception.ToString)
                                                        Environment.Exit(1)
                                                    End Sub
            ' Registered before the job queues its steps and before ShowDialog, so Drive also runs
            ' on the idle ticks of the modal loops of the editor and its dialogs.
            AddHandler Application.Idle, AddressOf Drive
            ' args(0) names a public Sub of this module; it only queues steps, which do not run
            ' until the editor is shown below and the message loop goes idle.
            GetType(Host).GetMethod(args(0)).Invoke(Nothing, Nothing)
            Dim editor As New EmailEditorMainForm
            editor.SIDStr = sid
            ' Blocks until a step clicks the Exit tool; the job then ends with 0, while an
            ' uncaught form error ends it with 1.
            editor.ShowDialog()
            Return 0
        End Function

        ''' <summary>Adds LETTER.RECIPIENT as RECIPIENT, changes the first mapping to SUBJECT, saves and reloads.</summary>
        Public Sub AddEditSave()
            Expect("EmailEditorMainForm", Sub(f)
                                          Print("listed", Rows(f))
                                          ' The click handler is invoked directly, so the add
                                          ' dialog it opens is handled by the next queued step,
                                          ' from Drive, while this action is still running.
                                          Tool(f, "AddNewMapping")
                                          Dim list As Infragistics.Win.UltraWinListView.UltraListView = Field(Of Infragistics.Win.UltraWinListView.UltraListView)(f, "UltraListView1")
                                          ' Selects the first listed mapping, LETTER.SENDER, so
                                          ' that EditMapping opens the edit dialog on it.
                                          list.SelectedItems.Add(list.Items(0))
                                          Tool(f, "EditMapping")
                                          Tool(f, "SaveChanges")
                                          ' Reads the settings back from the sign-in store, not
                                          ' from the editor, to print what SaveChanges actually
                                          ' wrote.
                                          Dim xml As New StringBuilder(32000)
                                          DbLoginIf.DbCSGetEnvAppXML("Live", "DbArchive", xml, xml.Capacity)
                                          Print("stored", xml.ToString)
                                          ' Printing after Refresh shows the mappings as read back
                                          ' from the store rather than as held before saving.
                                          Tool(f, "Refresh")
                                          Print("reloaded", Rows(f))
                                          Tool(f, "Exit")
                                      End Sub)
            Expect("EmailAddForm", Sub(f)
                                   Pick(f, "SrcTableCombo", "LETTER")
                                   Pick(f, "DestFieldCombo", "RECIPIENT")
                                   Pick(f, "EmailCombo", "RECIPIENT")
                                   Field(Of Button)(f, "OkUltraButton").PerformClick()
                               End Sub)
            Expect("EmailEditForm", Sub(f)
                                    Pick(f, "EmailMapping", "SUBJECT")
                                    Field(Of Button)(f, "OK").PerformClick()
                                End Sub)
        End Sub

        ''' <summary>Saves a mapping whose field name holds an ampersand and reloads it.</summary>
        Public Sub SaveAmpersand()
            ' Runs before Main creates the editor, so the editor loads these settings in place of
            ' the seeded ones; the field name is stored escaped as &amp; and must come back as P&L
            ' after saving and reloading.
            DbLoginIf.DbCSSetEnvAppXML("Live", "DbArchive", "<DbArchive><CONFIGURATION><EmailMappings><EmailMapping><Table>LETTER</Table><Field>P&amp;L</Field><Email>SUBJECT</Email></EmailMapping></EmailMappings></CONFIGURATION></DbArchive>")
            Expect("EmailEditorMainForm", Sub(f)
                                          Tool(f, "SaveChanges")
                                          Tool(f, "Refresh")
                                          Print("reloaded", Rows(f))
                                          Tool(f, "Exit")
                                      End Sub)
        End Sub

        ''' <summary>Prints the fields that the add dialog offers for LETTER, then cancels.</summary>
        Public Sub Offers()
            Expect("EmailEditorMainForm", Sub(f)
                                          Tool(f, "AddNewMapping")
                                          ' Only reached after AddNewMapping returns, that is,
                                          ' after the add dialog's step has cancelled it.
                                          Tool(f, "Exit")
                                      End Sub)
            Expect("EmailAddForm", Sub(f)
                                   Pick(f, "SrcTableCombo", "LETTER")
                                   Dim offered As New List(Of String)
                                   ' The destination-field combo is filled for the table picked
                                   ' above; each item's data value is collected, not its display
                                   ' text.
                                   For Each item As Infragistics.Win.ValueListItem In Field(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(f, "DestFieldCombo").Items
                                       offered.Add(CStr(item.DataValue))
                                   Next
                                   Print("offered", String.Join(" ", offered.ToArray))
                                   Field(Of Button)(f, "CancelUltraButton").PerformClick()
                               End Sub)
        End Sub

        ''' <summary>
        ''' Seeds the DbArchive settings of Live with these mappings and the archive server in the
        ''' registry; gives the administrator's SID (the console's session).
        ''' </summary>
        Private Function Seed(ByVal mappings As String) As String
            ' Starts the sign-in interface, connects to the server on localhost, port 32000, and
            ' logs on as admin, so the settings writes and GetSIDStr below run in that session.
            DbLoginIf.StartIF()
            DbLoginIf.ConnectToDbLoginServer("localhost", "32000")
            DbLoginIf.DbCSInternalLogon("admin", "admin")
            DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive")
            DbLoginIf.DbCSSetEnvAppXML("Live", "DbArchive", "<DbArchive><CONFIGURATION><EmailMappings>" & mappings & "</EmailMappings></CONFIGURATION></DbArchive>")
            ' The archive server's name and port, 31417, are written as strings under the
            ' console's key of the current user.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Name", "localhost")
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbConsole\Server", "Port", "31417")
            Dim sid As New StringBuilder(256)
            ' Fills a 256-character buffer with the SID of the admin session opened above.
            DbLoginIf.GetSIDStr(sid, sid.Capacity)
            Return sid.ToString
        End Function

        ''' <summary>
        ''' Only queues the step; nothing runs until Drive finds the top form of that class.
        ''' </summary>
        Private Sub Expect(ByVal formType As String, ByVal act As Action(Of Form))
            steps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(formType, act))
        End Sub

        Private Sub Print(ByVal name As String, ByVal value As Object)
            ' Every printed line holds "=", which is how the test runner tells these lines apart
            ' from other output; a Nothing value prints as "name=".
            Console.WriteLine(name & "=" & CStr(value))
        End Sub

        ''' <summary>
        ''' Walks up from the owner's class through its base classes, because an instance lookup on
        ''' one type does not return private fields declared on its base types; the "_" name is
        ''' tried before the plain one at each level.
        ''' </summary>
        Private Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
            Dim ty As Type = owner.GetType
            Do Until ty Is Nothing
                ' Controls declared WithEvents are held in a field named "_" & name.
                Dim f As FieldInfo = If(ty.GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance), ty.GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance))
                If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
                ty = ty.BaseType
            Loop
            ' Reached only when no class in the chain declares either name.
            Throw New MissingFieldException(owner.GetType.Name, name)
        End Function

        ''' <summary>Clicks the tool with this key as the editor's toolbars manager does.</summary>
        Private Sub Tool(ByVal f As Form, ByVal key As String)
            Dim tools As UltraToolbarsManager = Field(Of UltraToolbarsManager)(f, "UltraToolbarsManager1")
            ' Calls the form's private ToolClick handler with the tool looked up by key, instead
            ' of raising the toolbar's event; the handler runs synchronously on this thread.
            f.GetType.GetMethod("UltraToolbarsManager1_ToolClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {tools, New ToolClickEventArgs(tools.Tools(key), Nothing)})
        End Sub

        ''' <summary>Selects the item of a combo whose value is this.</summary>
        Private Sub Pick(ByVal f As Form, ByVal combo As String, ByVal value As String)
            Dim c As Infragistics.Win.UltraWinEditors.UltraComboEditor = Field(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(f, combo)
            ' Looks the item up by its data value, not its text, and selects it by its index.
            c.SelectedIndex = c.Items.IndexOf(c.Items.FindByValue(value))
        End Sub

        ''' <summary>The editor's list as "table.field:email" entries.</summary>
        Private Function Rows(ByVal f As Form) As String
            Dim list As New List(Of String)
            ' Reads the editor's shared myMappings list rather than the list view, giving entries
            ' such as LETTER.SENDER:SENDER joined by spaces.
            For Each m As EmailMapping In EmailEditorMainForm.myMappings
                list.Add(m.TableName & "." & m.FieldName & ":" & m.EmailField)
            Next
            Return String.Join(" ", list.ToArray)
        End Function

        Private Sub Drive(ByVal sender As Object, ByVal e As EventArgs)
            Dim top As Form = Nothing
            ' The last visible form in OpenForms is taken as the top one.
            For Each f As Form In Application.OpenForms
                If f.Visible Then top = f
            Next
            ' Skips the form that was already handled, so a step or a message box is not repeated
            ' while it stays open.
            If top Is Nothing OrElse acted.Contains(top) Then Return
            ' Message boxes, known by their class name, are printed and closed wherever they
            ' appear; they use up no step.
            If top.GetType.Name = "MessageBoxForm" Then
                acted.Add(top)
                Print("box", Field(Of String)(top, "msgbox_text"))
                top.Close()
                Return
            End If
            ' A visible form that is not the one the next step expects is left alone until a later
            ' idle tick.
            If steps.Count = 0 OrElse steps.Peek.Key <> top.GetType.Name Then Return
            acted.Add(top)
            ' The step is dequeued before its action runs, so dialogs that the action opens are
            ' matched against the following step.
            steps.Dequeue.Value.Invoke(top)
        End Sub
    End Module
End Namespace
