' Runs the database step of an installer wizard when its install button is clicked, in one handler
' on the UI thread. It locks the step's inputs, then picks a path by database type. For the first
' type it creates a SQL Server database and an ODBC DSN. Both types then copy the archive server
' files, write dbarchive.ini, register the write, query and cache-cleaning services, and fill
' placeholders in .def and .bat files under main.serverlocation.Text. If the database cannot be
' created, the inputs are restored and the handler returns early. Any exception in the later main
' Try shows a localized message, removes the services and DbArchive folder, and re-enables the
' inputs for another attempt.
Partial Public Class install
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every phase runs inside this one call. The Thread.Sleep pauses and Me.Update calls give the
    ''' status strip time to show each message, because the form handles no other messages until the
    ''' handler returns.
    ''' </summary>
    Private Sub database_installbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles database_installbutton.Click
        ' Called before any control is locked or read here, so whatever it sets up is in place for
        ' every step below.
        Call INSTALLBUTTONDBSETTINGS()
        ' These message strings start as Nothing. errormessage keeps that value unless a catch
        ' stores an exception text, and the later empty-string test relies on that.
        Dim creatingmessage As String
        Dim errormessage As String
        Dim errortitle As String
        Dim rollbackmessage As String
        Dim awaitingmessage As String
        ' The status label first shows the text held by the installingmessage control. The same
        ' text is shown again once the database stage is over.
        ToolStripStatusLabel1.Text = installingmessage.Text
        Me.Update()
        ' Every input and button of the step is disabled before the long run starts, so the form
        ' shows the settings as locked. Which of them come back depends on the path that ends the
        ' run.
        database_testconnection.Enabled = False
        database_installbutton.Enabled = False
        database_nextbutton.Enabled = False
        database_closebutton.Enabled = False
        dbcheckbutton.Enabled = False
        sql_instance_name.Enabled = False
        sql_auth_type.Enabled = False
        sql_sql_user.Enabled = False
        sql_sql_pass.Enabled = False
        databasename.Enabled = False
        database_testconnection.Enabled = False
        dbtype.Enabled = False
        dbtypebutton.Enabled = False
        ' Update repaints the invalidated areas at once and Refresh forces a full redraw, so the
        ' disabled state is visible before the blocking work begins.
        Me.Update()
        Me.Refresh()
        ' Index 0 creates a SQL Server database and a DSN before the file setup. Index 1 creates
        ' nothing on a server and goes on to the file setup that installs the Oracle service
        ' executables.
        If dbtype.SelectedIndex = 0 Then
            ' Index 0 connects with Windows integrated security under the installer's own account.
            ' Index 1 uses the user name and password typed into the form.
            If sql_auth_type.SelectedIndex = 0 Then
                ' Each localized text in this handler is picked by matching the exact text of the
                ' combo on the language form, so a language not listed in a given chain leaves
                ' that message unset.
                If language.languagecb.Text = "English" Then
                    creatingmessage = "Creating " + databasename.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Français" Then
                    creatingmessage = "Création " + databasename.Text + " Base de données SQL"
                ElseIf language.languagecb.Text = "Español" Then
                    creatingmessage = "Creación de " + databasename.Text + " Base de datos SQL"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    creatingmessage = "Erstellen " + databasename.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Português" Then
                    creatingmessage = "Criando " + databasename.Text + " Banco de Dados SQL"
                End If
                ToolStripStatusLabel1.Text = creatingmessage
                ' The bar goes to 10 on the integrated path and to 20 on the login path, so the
                ' path taken can be told from the progress value alone.
                ToolStripToolStripProgressBar1.Value = 10
                Me.Update()
                ' The pause keeps the creating message on screen before the blocking connection
                ' attempt.
                System.Threading.Thread.Sleep(1500)
                Try
                    ' Database is left empty, so the connection opens on the login's default
                    ' database, where CREATE DATABASE can run. The instance name is used exactly
                    ' as typed.
                    Dim conStr As String = "Server=" + sql_instance_name.Text + ";Database=;Trusted_Connection = Yes"
                    ' The Using block closes the connection as soon as the statement has run,
                    ' before the form state is copied onward.
                    Using connection As New System.Data.SqlClient.SqlConnection(conStr)
                    connection.Open()
                    Dim command As SqlClient.SqlCommand = connection.CreateCommand()
                    ' The name is wrapped in square brackets with every ] doubled, so a name such
                    ' as my]db becomes CREATE DATABASE [my]]db] and stays a single identifier.
                    Dim dbName As String = "CREATE DATABASE [" + databasename.Text.Replace("]", "]]") + "]"
                    command.CommandText = dbName
                    command.ExecuteNonQuery()
                    End Using
                    ' The instance name is passed on to the ocr_sql form. A failure there is
                    ' swallowed so it cannot be taken for a database creation error.
                    Try
                        ocr_sql.sql_instance_name.Text = sql_instance_name.Text
                    Catch ex As Exception

                    End Try
                Catch ex As SqlClient.SqlException When ex.Number = 1801
                    ' The database already exists, as after a rollback, and is used as it is.
                Catch ex As Exception
                    ' Only the message is kept here. The test after both branches decides whether
                    ' to stop, so a failure here skips the DSN and all file work.
                    errormessage = ex.Message
                End Try
            End If
            ' A separate If rather than ElseIf, but the two indexes exclude each other, so at most
            ' one of the two creation blocks runs.
            If sql_auth_type.SelectedIndex = 1 Then
                If language.languagecb.Text = "English" Then
                    creatingmessage = "Creating " + databasename.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Français" Then
                    creatingmessage = "Création " + databasename.Text + " Base de données SQL"
                ElseIf language.languagecb.Text = "Español" Then
                    creatingmessage = "Creación de " + databasename.Text + " Base de datos SQL"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    creatingmessage = "Erstellen " + databasename.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Português" Then
                    creatingmessage = "Criando " + databasename.Text + " Banco de Dados SQL"
                End If
                ToolStripStatusLabel1.Text = creatingmessage
                ToolStripToolStripProgressBar1.Value = 20
                Me.Update()
                System.Threading.Thread.Sleep(1500)
                Try
                    ' The builder escapes each value, so a password containing a semicolon or a
                    ' quote stays inside its own key. No initial catalog is set, so the login's
                    ' default database is used, as on the integrated path.
                    Dim conStr As String = (New SqlClient.SqlConnectionStringBuilder With {.DataSource = sql_instance_name.Text, .UserID = sql_sql_user.Text, .Password = sql_sql_pass.Text}).ConnectionString
                    Using connection As New System.Data.SqlClient.SqlConnection(conStr)
                    connection.Open()
                    Dim command As SqlClient.SqlCommand = connection.CreateCommand()
                    Dim dbName As String = "CREATE DATABASE [" + databasename.Text.Replace("]", "]]") + "]"
                    command.CommandText = dbName
                    command.ExecuteNonQuery()
                    End Using
                    ' Instance, user and password are all copied to the ocr_sql form. A failure on
                    ' any of the three is swallowed.
                    Try
                        ocr_sql.sql_instance_name.Text = sql_instance_name.Text
                        ocr_sql.sql_sql_user.Text = sql_sql_user.Text
                        ocr_sql.sql_sql_pass.Text = sql_sql_pass.Text
                    Catch ex As Exception

                    End Try
                Catch ex As SqlClient.SqlException When ex.Number = 1801
                Catch ex As Exception
                    ' An existing database passes the filter above with errormessage left empty,
                    ' the same as on the integrated path.
                    errormessage = ex.Message
                End Try
            End If
            ' The database could not be created: nothing is installed for it, the error is shown
            ' and the inputs come back as after a rollback.
            If errormessage <> "" Then
                ' A VB string comparison treats Nothing as equal to "", so this block runs only
                ' when a catch stored a message. After a success or an existing database the run
                ' goes on.
                ToolStripStatusLabel1.Text = errormessage
                ToolStripToolStripProgressBar1.Value = 0
                Me.Update()
                MsgBox(errormessage)
                ' The inputs re-enabled here are the same ones the rollback at the end re-enables,
                ' so the user can correct the server, credentials or name and try again.
                sql_sql_user.Enabled = True
                sql_sql_pass.Enabled = True
                sql_auth_type.Enabled = True
                databasename.Enabled = True
                database_closebutton.Enabled = True
                sql_instance_name.Enabled = True
                database_testconnection.Enabled = True
                dbcheckbutton.Enabled = True
                Me.Update()
                ' Leaving here happens before any registry, file or service change, so there is
                ' nothing to undo.
                Exit Sub
            End If
            ' A short pause before the DSN registration, while the status text still shows the
            ' creating message.
            System.Threading.Thread.Sleep(1500)
            ' Driver name passed to SQLConfigDataSource together with the attribute string built
            ' below.
            Dim driver As String = "SQL Server"
            ' Each key=value pair ends with Chr(0). For server SRV1 and database EDM, the string
            ' starts SERVER=SRV1 and a NUL, then the description, DSN name, DATABASE=EDM and the
            ' trusted flag, each followed by its own NUL.
            Dim cString As String = "SERVER=" + sql_instance_name.Text + Chr(0)
            cString = cString + "DESCRIPTION=X3EDM DSN Connection" + Chr(0)
            ' This fixed DSN name is the one that the odbcconnectionname line of dbarchive.ini
            ' names further down. That is how the archive server finds the database.
            cString = cString + "DSN=X3EDM_DSN_CONNECTION" + Chr(0)
            cString = cString + "DATABASE=" + databasename.Text + Chr(0)
            ' No user or password goes into the DSN. On the login path they are written into
            ' dbarchive.ini as odbcusername and odbcpassword instead.
            If sql_auth_type.SelectedIndex = 0 Then
                cString = cString + "TRUSTED_CONNECTION=Yes" + Chr(0)
            Else
                cString = cString + "TRUSTED_CONNECTION=No" + Chr(0)
            End If
            ' A nonzero return is taken as success. Zero leads to the localized failure message in
            ' the Else branch.
            Dim rc As Integer = SQLConfigDataSource(0, 4, driver, cString)
            If Not rc = 0 Then
                Me.Update()
                databasename.Text = databasename.Text
                ' On success the database name stays locked, since the DSN just registered refers
                ' to it.
                databasename.Enabled = False
            Else
                ' On failure the error and an awaiting message are shown, but the handler does not
                ' return. The file, registry and service setup below still runs against the
                ' database already created.
                If language.languagecb.Text = "English" Then
                    errortitle = "ERROR: Failed to create DSN."
                    errormessage = "ERROR: An attempt to create the DSN " + databasename.Text + " has failed." + vbCr + vbCr + "Please ensure you have entered the details correctly and try again." + vbCr
                    awaitingmessage = "Awaiting user input ..."
                ElseIf language.languagecb.Text = "Français" Then
                    errortitle = "ERREUR: Impossible de créer le DSN."
                    errormessage = "ERREUR: Une tentative pour créer le DSN " + databasename.Text + " a échoué." + vbCr + vbCr + "S'il vous plaît vous assurer que vous avez entré les détails correctement et essayez à nouveau." + vbCr
                    awaitingmessage = "Attente entrée de l'utilisateur ..."
                ElseIf language.languagecb.Text = "Español" Then
                    errortitle = "ERROR: No se pudo crear DSN"
                    errormessage = "ERROR: Error al intentar crear el DSN " + databasename.Text + "ha fracasado" + vbCr + vbCr + "Por favor, asegúrese de haber introducido los datos correctamente y vuelve a intentarlo." + vbCr
                    awaitingmessage = "Momento no hay la entrada del usuario ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    errortitle = "ERROR: Failed to DSN zu erstellen."
                    errormessage = "ERROR: Ein Versuch, den DSN erstellen" + databasename.Text + "ist fehlgeschlagen." + vbCr + vbCr + "Bitte vergewissern Sie sich die Details korrekt eingegeben haben und versuchen Sie es erneut." + vbCr
                    awaitingmessage = "Warten auf Benutzereingaben ..."
                ElseIf language.languagecb.Text = "Português" Then
                    errortitle = "ERRO: Falha ao criar DSN"
                    errormessage = "ERRO: Uma tentativa de criar o DSN" + databasename.Text + "falhou." + vbCr + vbCr + "Por favor, certifique-se de ter inserido os detalhes corretamente e tente novamente." + vbCr
                    awaitingmessage = "Aguardando a entrada do usuário ..."
                End If
                ToolStripStatusLabel1.Text = errortitle
                ' The bar jumps to 100 while the failure title and message box are shown. It drops
                ' to 0 once the user closes the box.
                ToolStripToolStripProgressBar1.Value = 100
                Me.Update()
                MsgBox(errormessage)
                ToolStripStatusLabel1.Text = awaitingmessage
                ToolStripToolStripProgressBar1.Value = 0
                Me.Update()
            End If
        ElseIf dbtype.SelectedIndex = 1 Then
            ' No database or DSN is made on this path. The bar moves to 20 and the run goes on to
            ' the shared file setup.
            ToolStripToolStripProgressBar1.Value = 20
            Me.Update()
            System.Threading.Thread.Sleep(1500)
        End If
        ' From here on both database types follow the same sequence. Only the service names,
        ' executables and ini keys differ.
        ToolStripStatusLabel1.Text = installingmessage.Text
        Me.Update()
        Dim regKeyCU As Microsoft.Win32.RegistryKey
        Dim newKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the current-user key, creating it if absent, so newKey is never
        ' Nothing. The install source folder read from it is the root for every copy from the
        ' install media below.
        regKeyCU = Microsoft.Win32.Registry.CurrentUser
        newKey = regKeyCU.CreateSubKey("Software\ElviRa\X3Integration")
        Dim ocrinstallsourcelocation As String = CType(newKey.GetValue("X3Install"), String)
        Try
            ' The server tree from the media is copied into DbArchive under the server location,
            ' overwriting files already there. A failed copy is swallowed here.
            My.Computer.FileSystem.CopyDirectory(ocrinstallsourcelocation + "\DbArchive\Server", main.serverlocation.Text + "\DbArchive", True)
        Catch ex As Exception
        End Try
        ' Service keys are created under LocalMachine with only a description value. This needs
        ' write access to that hive, and a failure loses only the description.
        If dbtype.SelectedIndex = 0 Then
            Try
                Dim sgkLM As Microsoft.Win32.RegistryKey
                Dim sgkNew As Microsoft.Win32.RegistryKey
                sgkLM = Microsoft.Win32.Registry.LocalMachine
                sgkNew = sgkLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSArchiveServerSQL")
                sgkNew.SetValue("description", "Provides write access to the EDM file repository")
            Catch ex As Exception
            End Try
            ' Same key layout for the read service, whose executable is the copied Read variant
            ' installed further down.
            Try
                Dim sgkLM As Microsoft.Win32.RegistryKey
                Dim sgkNew As Microsoft.Win32.RegistryKey
                sgkLM = Microsoft.Win32.Registry.LocalMachine
                sgkNew = sgkLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSArchiveServerSQLRead")
                sgkNew.SetValue("description", "Provides read access to the EDM file repository")
            Catch ex As Exception
            End Try
        ElseIf dbtype.SelectedIndex = 1 Then
            ' The Oracle services get the same two descriptions under their own key names.
            Try
                Dim sgkLM As Microsoft.Win32.RegistryKey
                Dim sgkNew As Microsoft.Win32.RegistryKey
                sgkLM = Microsoft.Win32.Registry.LocalMachine
                sgkNew = sgkLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSArchiveServerOracle")
                sgkNew.SetValue("description", "Provides write access to the EDM file repository")
            Catch ex As Exception
            End Try
            Try
                Dim sgkLM As Microsoft.Win32.RegistryKey
                Dim sgkNew As Microsoft.Win32.RegistryKey
                sgkLM = Microsoft.Win32.Registry.LocalMachine
                sgkNew = sgkLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSArchiveServerOracleRead")
                sgkNew.SetValue("description", "Provides read access to the EDM file repository")
            Catch ex As Exception
            End Try
        End If
        Try
            Dim strfilesdef As String
            ' Each .def file from the media's Defs folder is copied into the DbArchive root,
            ' replacing any copy the server tree brought along. These are the files whose
            ' placeholders are filled in later.
            For Each strfilesdef In System.IO.Directory.GetFiles(ocrinstallsourcelocation + "\DbArchive\Defs", "*.def")
                If System.IO.File.Exists(strfilesdef) = True Then
                    Dim Filenamedef As String = String.Empty
                    Filenamedef = System.IO.Path.GetFileName(strfilesdef)
                    Dim NewLocation As String = String.Empty
                    NewLocation = main.serverlocation.Text + "\DbArchive\" + Filenamedef
                    System.IO.File.Copy(strfilesdef, NewLocation, True)
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' Runs after all copies, so PermissionsAllFilesInFolder receives the folder holding
            ' the files just placed there.
            PermissionsAllFilesInFolder(main.serverlocation.Text + "\DbArchive")
        Catch ex As Exception
        End Try
        Try
            ' Any dbarchive.ini brought over from the media is removed before the generated one is
            ' written. A missing file only raises an exception, which is swallowed.
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\dbarchive.ini")
        Catch ex As Exception
        End Try
        ' Progress moves to 30 with a short pause before the ini file is written.
        ToolStripToolStripProgressBar1.Value = 30
        Me.Update()
        System.Threading.Thread.Sleep(500)
        ' There are four ini layouts, one per database type and authentication type. The
        ' integrated ones have 13 lines and the login ones 15, because a VB array declared as
        ' Lines(12) holds indexes 0 to 12.
        If dbtype.SelectedIndex = 0 Then
            If sql_auth_type.SelectedIndex = 0 Then
                Dim ArchiveIniLoc As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
                Dim Lines(12) As String
                Lines(0) = "[SETTINGS]"
                ' Directory and executable values pass through Quote. The fax and mail folder
                ' values keep a trailing backslash.
                Lines(1) = "HOMEDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(2) = "SVIEWDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(3) = "DBFORM=" + Quote(main.serverlocation.Text + "\DbArchive\bin\dbform.exe")
                Lines(4) = "FLATTENBLOBS=1"
                ' The login server entry is this machine's name, with port 32000 written as a
                ' fixed value.
                Lines(5) = "DbLoginServerName=" + System.Environment.MachineName
                Lines(6) = "DbLoginServerPort=32000"
                Lines(7) = "FAXDIR=" + Quote(main.serverlocation.Text + "\SolviFen\")
                Lines(8) = "FAXCMD=" + Quote(main.serverlocation.Text + "\SolviFen\dbsvtifffax.exe")
                Lines(9) = "EMAILDIR=" + Quote(main.serverlocation.Text + "\DbMail\")
                Lines(10) = "EMAILCMD=" + Quote(main.serverlocation.Text + "\DbMail\dbsvtiffmail.exe")
                ' Points the archive server at the DSN registered above. No database or server key
                ' is written here, because the DSN holds them.
                Lines(11) = "odbcconnectionname=X3EDM_DSN_CONNECTION"
                Lines(12) = "debug=1"
                ' New StreamWriter(path) creates or overwrites the file and writes UTF-8. Close
                ' flushes the lines, so the file is complete before the service install below
                ' reads it.
                Dim FileAppend1 As New System.IO.StreamWriter(ArchiveIniLoc)
                For index As Integer = 0 To Lines.Length - 1 Step 1
                    FileAppend1.WriteLine(Lines(index))
                Next
                FileAppend1.Close()
            ElseIf sql_auth_type.SelectedIndex = 1 Then
                Dim ArchiveIniLoc As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
                Dim Lines(14) As String
                Lines(0) = "[SETTINGS]"
                Lines(1) = "HOMEDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(2) = "SVIEWDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(3) = "DBFORM=" + Quote(main.serverlocation.Text + "\DbArchive\bin\dbform.exe")
                Lines(4) = "FLATTENBLOBS=1"
                Lines(5) = "DbLoginServerName=" + System.Environment.MachineName
                Lines(6) = "DbLoginServerPort=32000"
                Lines(7) = "FAXDIR=" + Quote(main.serverlocation.Text + "\SolviFen\")
                Lines(8) = "FAXCMD=" + Quote(main.serverlocation.Text + "\SolviFen\dbsvtifffax.exe")
                Lines(9) = "EMAILDIR=" + Quote(main.serverlocation.Text + "\DbMail\")
                Lines(10) = "EMAILCMD=" + Quote(main.serverlocation.Text + "\DbMail\dbsvtiffmail.exe")
                Lines(11) = "odbcconnectionname=X3EDM_DSN_CONNECTION"
                ' The login path adds the typed SQL user and password as odbcusername and
                ' odbcpassword, in place of the credentials the DSN does not hold.
                Lines(12) = "odbcusername=" + Quote(sql_sql_user.Text)
                Lines(13) = "odbcpassword=" + Quote(sql_sql_pass.Text)
                Lines(14) = "debug=1"
                Dim FileAppend1 As New System.IO.StreamWriter(ArchiveIniLoc)
                For index As Integer = 0 To Lines.Length - 1 Step 1
                    FileAppend1.WriteLine(Lines(index))
                Next
                FileAppend1.Close()
            End If
            ' The -install arguments are built from the service display name, a port@any value and
            ' the ini path. The write service uses 31417, which the log later records as the write
            ' port.
            Dim dbwritesvcname As String = "DbArchive: Write"
            Dim dbwritedirname As String = main.serverlocation.Text + "\DbArchive"
            Dim dbwriteinifile As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
            Dim dbwritepermission As String = "31417@any"
            Dim myProcessStartInfo1 As New ProcessStartInfo
            myProcessStartInfo1.FileName = Quote(Quote(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerSQL.exe"))
            ' With server location C:\App the arguments read -install "DbArchive: Write"
            ' "31417@any" "C:\App\DbArchive\dbarchive.ini". Each part is in double quotes, so
            ' spaces stay inside one argument.
            myProcessStartInfo1.Arguments = "-install " + Chr(34) + dbwritesvcname + Chr(34) + " " + Chr(34) + dbwritepermission + Chr(34) + " " + Chr(34) + dbwriteinifile + Chr(34) + ""
            myProcessStartInfo1.WindowStyle = ProcessWindowStyle.Hidden
            ' The -install process is waited on, so the sc calls that follow reach a service whose
            ' registration is complete. Any error they raise is swallowed.
            Process.Start(myProcessStartInfo1).WaitForExit()
            Try
                ' The read service runs from its own copy of the SQL executable. The copy
                ' overwrites any older Read file and is made after the write install has finished.
                My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerSQL.exe", main.serverlocation.Text + "\DbArchive\DbCSArchiveServerSQLRead.exe", True)
            Catch ex As Exception
            End Try
            Dim dbQUERYsvcname As String = "DbArchive: Query"
            Dim dbQUERYdirname As String = main.serverlocation.Text + "\DbArchive"
            Dim dbQUERYinifile As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
            ' The query service uses 31418, which the log records as the read port. Everything
            ' else mirrors the write install.
            Dim dbQUERYpermission As String = "31418@any"
            Dim myProcessStartInfo2 As New ProcessStartInfo
            myProcessStartInfo2.FileName = Quote(Quote(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerSQLRead.exe"))
            myProcessStartInfo2.Arguments = "-install " + Chr(34) + dbQUERYsvcname + Chr(34) + " " + Chr(34) + dbQUERYpermission + Chr(34) + " " + Chr(34) + dbQUERYinifile + Chr(34) + ""
            myProcessStartInfo2.WindowStyle = ProcessWindowStyle.Hidden
            ' Waited on like the write install, so the sc calls below find both services
            ' registered.
            Process.Start(myProcessStartInfo2).WaitForExit()
            Try
                ' Both deletes share one Try, so if _TABLES.dat is missing, the exception skips
                ' the _tables.ini delete as well.
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_TABLES.dat")
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_tables.ini")
            Catch ex As Exception
            End Try
            Try
                ' sc failure sets the recovery actions. The service restarts after 60000 ms on the
                ' first and on the second failure, takes no action on the third, and the failure
                ' count resets after 120 seconds. Shell waits for sc to finish.
                Shell("sc Failure DbCSArchiveServerSQL actions= restart/60000/restart/60000// reset= 120", AppWinStyle.Hide, True)
            Catch ex As Exception
            End Try
            Try
                Shell("sc Failure DbCSArchiveServerSQLRead actions= restart/60000/restart/60000// reset= 120", AppWinStyle.Hide, True)
            Catch ex As Exception
            End Try
            Try
                ' Sets delayed automatic start. Shell does not wait here, so both config calls may
                ' still be running when the handler moves on.
                Shell("sc config DbCSArchiveServerSQL start= delayed-auto", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception
            End Try
            Try
                Shell("sc config DbCSArchiveServerSQLRead start= delayed-auto", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception
            End Try
        ElseIf dbtype.SelectedIndex = 1 Then
            ' The Oracle branch chooses between its two ini layouts with the same authentication
            ' combo as the SQL branch.
            If sql_auth_type.SelectedIndex = 0 Then
                Dim ArchiveIniLoc As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
                Dim Lines(12) As String
                Lines(0) = "[SETTINGS]"
                Lines(1) = "HOMEDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(2) = "SVIEWDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(3) = "DBFORM=" + Quote(main.serverlocation.Text + "\DbArchive\bin\dbform.exe")
                Lines(4) = "FLATTENBLOBS=1"
                Lines(5) = "DbLoginServerName=" + System.Environment.MachineName
                Lines(6) = "DbLoginServerPort=32000"
                Lines(7) = "FAXDIR=" + Quote(main.serverlocation.Text + "\SolviFen\")
                Lines(8) = "FAXCMD=" + Quote(main.serverlocation.Text + "\SolviFen\dbsvtifffax.exe")
                Lines(9) = "EMAILDIR=" + Quote(main.serverlocation.Text + "\DbMail\")
                Lines(10) = "EMAILCMD=" + Quote(main.serverlocation.Text + "\DbMail\dbsvtiffmail.exe")
                ' The integrated layout names a fixed database, while the login layout below takes
                ' the database name typed into the form.
                Lines(11) = "oracledbname=X3EDM_DB"
                Lines(12) = "debug=1"
                Dim FileAppend1 As New System.IO.StreamWriter(ArchiveIniLoc)
                For index As Integer = 0 To Lines.Length - 1 Step 1
                    FileAppend1.WriteLine(Lines(index))
                Next
                FileAppend1.Close()
            ElseIf sql_auth_type.SelectedIndex = 1 Then
                Dim ArchiveIniLoc As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
                Dim Lines(14) As String
                Lines(0) = "[SETTINGS]"
                Lines(1) = "HOMEDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(2) = "SVIEWDIR=" + Quote(main.serverlocation.Text + "\DbArchive")
                Lines(3) = "DBFORM=" + Quote(main.serverlocation.Text + "\DbArchive\bin\dbform.exe")
                Lines(4) = "FLATTENBLOBS=1"
                Lines(5) = "DbLoginServerName=" + System.Environment.MachineName
                Lines(6) = "DbLoginServerPort=32000"
                Lines(7) = "FAXDIR=" + Quote(main.serverlocation.Text + "\SolviFen\")
                Lines(8) = "FAXCMD=" + Quote(main.serverlocation.Text + "\SolviFen\dbsvtifffax.exe")
                Lines(9) = "EMAILDIR=" + Quote(main.serverlocation.Text + "\DbMail\")
                Lines(10) = "EMAILCMD=" + Quote(main.serverlocation.Text + "\DbMail\dbsvtiffmail.exe")
                ' For Oracle, the typed database name and credentials go under oracle-prefixed
                ' keys instead of the ODBC ones.
                Lines(11) = "oracledbname=" + Quote(databasename.Text)
                Lines(12) = "oracleusername=" + Quote(sql_sql_user.Text)
                Lines(13) = "oraclepassword=" + Quote(sql_sql_pass.Text)
                Lines(14) = "debug=1"
                Dim FileAppend1 As New System.IO.StreamWriter(ArchiveIniLoc)
                For index As Integer = 0 To Lines.Length - 1 Step 1
                    FileAppend1.WriteLine(Lines(index))
                Next
                FileAppend1.Close()
            End If
            ' Any existing DbCSArchiveServerOracle.exe is removed first, because RenameFile throws
            ' when the target name already exists.
            Dim DbCSArchiveServerOracleExists As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle.exe")
            If DbCSArchiveServerOracleExists = True Then
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle.exe")
            End If
            ' Any architecture text containing 64, for example x64, picks the 64-bit executable.
            ' Either way the chosen file takes the common name in DbArchive and the other variant
            ' is deleted.
            If architec.Text.Contains("64") Then
                My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle64.exe", "DbCSArchiveServerOracle.exe")
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle32.exe")
            Else
                My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle32.exe", "DbCSArchiveServerOracle.exe")
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle64.exe")
            End If
            Dim dbwritesvcname As String = "DbArchive: Write"
            Dim dbwritedirname As String = main.serverlocation.Text + "\DbArchive"
            Dim dbwriteinifile As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
            Dim dbwritepermission As String = "31417@any"
            Dim myProcessStartInfo1 As New ProcessStartInfo
            myProcessStartInfo1.FileName = Quote(Quote(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle.exe"))
            myProcessStartInfo1.Arguments = "-install " + Chr(34) + dbwritesvcname + Chr(34) + " " + Chr(34) + dbwritepermission + Chr(34) + " " + Chr(34) + dbwriteinifile + Chr(34) + ""
            myProcessStartInfo1.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(myProcessStartInfo1)
            Try
                ' The read service again runs from a copy of the Oracle executable, taken under
                ' its new common name.
                My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracle.exe", main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracleRead.exe", True)
            Catch ex As Exception
            End Try
            Dim dbQUERYsvcname As String = "DbArchive: Query"
            Dim dbQUERYdirname As String = main.serverlocation.Text + "\DbArchive"
            Dim dbQUERYinifile As String = main.serverlocation.Text + "\DbArchive\dbarchive.ini"
            ' Same port and ini file as the SQL query service. Only the executable differs.
            Dim dbQUERYpermission As String = "31418@any"
            Dim myProcessStartInfo2 As New ProcessStartInfo
            myProcessStartInfo2.FileName = Quote(Quote(main.serverlocation.Text + "\DbArchive\DbCSArchiveServerOracleRead.exe"))
            myProcessStartInfo2.Arguments = "-install " + Chr(34) + dbQUERYsvcname + Chr(34) + " " + Chr(34) + dbQUERYpermission + Chr(34) + " " + Chr(34) + dbQUERYinifile + Chr(34) + ""
            myProcessStartInfo2.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(myProcessStartInfo2)
            Try
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_TABLES.dat")
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_tables.ini")
            Catch ex As Exception
            End Try
            Try
                ' Same recovery and delayed-start settings as the SQL services, applied to the
                ' Oracle service names.
                Shell("sc Failure DbCSArchiveServerOracle actions= restart/60000/restart/60000// reset= 120", AppWinStyle.Hide, True)
            Catch ex As Exception
            End Try
            Try
                Shell("sc Failure DbCSArchiveServerOracleRead actions= restart/60000/restart/60000// reset= 120", AppWinStyle.Hide, True)
            Catch ex As Exception
            End Try
            Try
                Shell("sc config DbCSArchiveServerOracle start= delayed-auto", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception
            End Try
            Try
                Shell("sc config DbCSArchiveServerOracleRead start= delayed-auto", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception
            End Try
        End If
        ' English keeps the tables.ini shipped in the server tree. Each other listed language
        ' deletes it and copies the translated tables.ini from the media's Translations folder.
        If language.languagecb.Text = "English" Then
        ElseIf language.languagecb.Text = "Français" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\FRENCH\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        ElseIf language.languagecb.Text = "Deutsch" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\GERMAN\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        ElseIf language.languagecb.Text = "Español" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\SPANISH\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        ElseIf language.languagecb.Text = "Italiano" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\ITALIAN\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        ElseIf language.languagecb.Text = "Português" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\PORTUGUESE\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        ElseIf language.languagecb.Text = "Polski" Then
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\tables.ini")
            My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\Translations\POLISH\tables.ini", main.serverlocation.Text + "\DbArchive\tables.ini")
        End If
        Try
            ' The license key is copied from the templic folder when present. Whether that key
            ' file exists later decides which V1_SETTINGS.def is filled in.
            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\templic\dbarchive.key", main.serverlocation.Text + "\DbArchive\dbarchive.key", True)
        Catch ex As Exception
        End Try
        Try
            ' tables.ini is moved out of the way before the debug run below. It is renamed back
            ' from tables.ini.temp once the debug process has been killed.
            My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\DbArchive\tables.ini", "tables.ini.temp")
        Catch ex As Exception
        End Try
        Try
            ' Starts the login service and waits for net to finish. An error only leaves the
            ' service as it was.
            Shell("net start DbLoginServer", AppWinStyle.Hide, True)
        Catch ex As Exception
        End Try
        ' Progress moves to 35, followed by a four-second pause before the debug run.
        ToolStripToolStripProgressBar1.Value = 35
        Me.Update()
        System.Threading.Thread.Sleep(4000)
        If dbtype.SelectedIndex = 0 Then
            Try
                ' The batch file changes to the DbArchive folder and starts the server executable
                ' with -debug on the write port and dbarchive.ini. With server location C:\App,
                ' its lines are cd\, then cd /d "C:\App\DbArchive\", then the executable line.
                Dim sBatchLoc As String = main.serverlocation.Text + "\initdba.bat"
                Dim Lnes(2) As String
                Dim Computers As String = System.Environment.MachineName
                Lnes(0) = "cd\"
                Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                Lnes(2) = "DbCSArchiveServerSQL.exe -debug 31417@any dbarchive.ini"
                Dim InitBatchWriteLoc As New System.IO.StreamWriter(sBatchLoc)
                For index As Integer = 0 To Lnes.Length - 1 Step 1
                    InitBatchWriteLoc.WriteLine(Lnes(index))
                Next
                InitBatchWriteLoc.Close()
                ' Shell does not wait, so the debug server keeps running in the background. It is
                ' stopped by process name after the logon call below.
                Shell("cmd /c " & Quote(main.serverlocation.Text + "\initdba.bat"), AppWinStyle.Hide, False)
            Catch ex As Exception
            End Try
        ElseIf dbtype.SelectedIndex = 1 Then
            Try
                Dim sBatchLoc As String = main.serverlocation.Text + "\initdba.bat"
                Dim Lnes(2) As String
                Dim Computers As String = System.Environment.MachineName
                Lnes(0) = "cd\"
                Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                Lnes(2) = "DbCSArchiveServerOracle.exe -debug 31417@any dbarchive.ini"
                Dim InitBatchWriteLoc As New System.IO.StreamWriter(sBatchLoc)
                For index As Integer = 0 To Lnes.Length - 1 Step 1
                    InitBatchWriteLoc.WriteLine(Lnes(index))
                Next
                InitBatchWriteLoc.Close()
                Shell("cmd /c " & Quote(main.serverlocation.Text + "\initdba.bat"), AppWinStyle.Hide, False)
            Catch ex As Exception
            End Try
        End If
        ' Five seconds for the debug server to come up before ArchiveLogon is called.
        System.Threading.Thread.Sleep(5000)
        ' From here to the end of the success path, any uncaught exception jumps to the rollback
        ' catch, which removes the services and the DbArchive folder.
        Try
            ' Called with the machine name, the write port as text and an empty third argument,
            ' while the debug server started above is running.
            ArchiveLogon(System.Environment.MachineName, "31417", "")
            System.Threading.Thread.Sleep(8000)
            If dbtype.SelectedIndex = 0 Then
                ' Every process with the SQL write executable's name is killed. The Read copy has
                ' a different process name and is not matched. If a listed process exits before
                ' Kill, Kill throws and the run goes to the rollback.
                Dim myProcesses As Process() = Process.GetProcessesByName("DbCSArchiveServerSQL")
                Dim myProcess As Process
                For Each myProcess In myProcesses
                    myProcess.Kill()
                Next
                System.Threading.Thread.Sleep(2000)
            ElseIf dbtype.SelectedIndex = 1 Then
                Dim myProcesses As Process() = Process.GetProcessesByName("DbCSArchiveServerOracle")
                Dim myProcess As Process
                For Each myProcess In myProcesses
                    myProcess.Kill()
                Next
                System.Threading.Thread.Sleep(2000)
            End If
            Try
                ' The batch file is removed now that the debug run is over. A failed delete is
                ' ignored.
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\initdba.bat")
            Catch ex As Exception
            End Try
            Try
                ' Windows file names are not case-sensitive, so this deletes the same _TABLES file
                ' removed before the service installs, plus _tables.ini, whatever copies exist
                ' after the debug run.
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_TABLES.DAT")
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbArchive\_tables.ini")
            Catch ex As Exception
            End Try
            Try
                ' Restores tables.ini under its own name now that the debug process is gone.
                My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\DbArchive\tables.ini.temp", "tables.ini")
            Catch ex As Exception
            End Try
            If dbtype.SelectedIndex = 0 Then
                Try
                    ' Service names are matched without regard to case, so the lowercase names
                    ' reach the installed services. WaitForStatus throws if Running is not reached
                    ' within 10 seconds, and the catch then skips starting the read service too.
                    Dim sc As New System.ServiceProcess.ServiceController
                    sc.ServiceName = "dbcsarchiveserversql"
                    Dim timeSpan As New TimeSpan(0, 0, 10)
                    sc.Start()
                    sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan)
                    ' 40 is set only once the write service is running.
                    ToolStripToolStripProgressBar1.Value = 40
                    Me.Update()
                    Dim sc1 As New System.ServiceProcess.ServiceController
                    sc1.ServiceName = "dbcsarchiveserversqlread"
                    Dim timeSpan1 As New TimeSpan(0, 0, 10)
                    sc1.Start()
                    sc1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan1)
                Catch ex As Exception
                End Try
            ElseIf dbtype.SelectedIndex = 1 Then
                Try
                    Dim sc2 As New System.ServiceProcess.ServiceController
                    sc2.ServiceName = "dbcsarchiveserveroracle"
                    Dim timeSpan2 As New TimeSpan(0, 0, 10)
                    sc2.Start()
                    sc2.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan2)
                    ToolStripToolStripProgressBar1.Value = 40
                    Me.Update()
                    Dim sc3 As New System.ServiceProcess.ServiceController
                    sc3.ServiceName = "dbcsarchiveserveroracleread"
                    Dim timeSpan3 As New TimeSpan(0, 0, 10)
                    sc3.Start()
                    sc3.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan3)
                Catch ex As Exception
                End Try
                ' The Oracle services are also started through net start, read first and then
                ' write. When a service is already running, net fails and Shell returns without
                ' raising.
                Try
                    Shell("net start dbcsarchiveserveroracleread", AppWinStyle.Hide, True)
                Catch ex As Exception
                End Try
                Try
                    Shell("net start dbcsarchiveserveroracle", AppWinStyle.Hide, True)
                Catch ex As Exception
                End Try
            End If
            ' The key file's presence selects the branch. With it, the DbArchive copy of
            ' V1_SETTINGS.def is adjusted. Without it, a fresh copy is placed in dbpdf and
            ' adjusted there, and the Process .def paths are redirected to dbpdf.
            Dim out As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\dbarchive.key")
            If out = True Then
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                    ' String.Replace is ordinal and case-sensitive and replaces every occurrence,
                    ' including inside longer tokens, so EDDX would become EDMX.
                    System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("EDD", "EDM"))
                Catch ex As Exception
                End Try
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                    ' The marker gets an upper-case language word. A language not listed here
                    ' leaves [LANGMARKER] in the file.
                    If language.languagecb.Text = "English" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "ENGLISH"))
                    ElseIf language.languagecb.Text = "Français" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "FRENCH"))
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "GERMAN"))
                    ElseIf language.languagecb.Text = "Español" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "SPANISH"))
                    ElseIf language.languagecb.Text = "Português" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "PORTUGUESE"))
                    End If
                Catch ex As Exception
                End Try
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                    ' WSDEMOPRM is replaced by the pool alias typed into the form.
                    System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("WSDEMOPRM", poolaliasname.Text))
                Catch ex As Exception
                End Try
                Try
                    ' In every .bat in dbpdf, the fixed lowercase install path literal is replaced
                    ' by the chosen server location. An upper-case spelling of that path would not
                    ' match.
                    Dim fls As String() = System.IO.Directory.GetFiles(main.serverlocation.Text + "\dbpdf\", "*.bat")
                    Dim file As String
                    For Each file In fls
                        System.IO.File.WriteAllText(file, System.IO.File.ReadAllText(file).Replace("c:\elvira", main.serverlocation.Text))
                    Next
                Catch ex As Exception
                End Try
                ' The English name of the current region decides the currency text. Only United
                ' States replaces EUR by US, and every EUR in the file is replaced.
                Dim RegionName As String = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                If RegionName = "United States" Then
                    Try
                        Dim filenamewsvarmap As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("EUR", "US"))
                    Catch ex As Exception
                    End Try
                End If
            Else
                Try
                    ' CopyFile without overwrite throws if dbpdf already has the file. That
                    ' exception is swallowed, and the existing file is edited instead.
                    My.Computer.FileSystem.CopyFile(ocrinstallsourcelocation + "\DbArchive\Defs\V1_SETTINGS.def", main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def")
                Catch ex As Exception
                End Try
                Try
                    ' Permissions are applied to dbpdf after the copy, so the new settings file is
                    ' included.
                    PermissionsAllFilesInFolder(main.serverlocation.Text + "\dbpdf")
                Catch ex As Exception
                End Try
                Dim RegionName As String = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                If RegionName = "United States" Then
                    Try
                        Dim filenamewsvarmap As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("EUR", "US"))
                    Catch ex As Exception
                    End Try
                End If
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                    ' Here the replacement runs the other way, EDM to EDD, on the file copied from
                    ' the media.
                    System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("EDM", "EDD"))
                Catch ex As Exception
                End Try
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                    If language.languagecb.Text = "English" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "ENGLISH"))
                    ElseIf language.languagecb.Text = "Français" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "FRENCH"))
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "GERMAN"))
                    ElseIf language.languagecb.Text = "Español" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "SPANISH"))
                    ElseIf language.languagecb.Text = "Português" Then
                        System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("[LANGMARKER]", "PORTUGUESE"))
                    End If
                Catch ex As Exception
                End Try
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                    System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("WSDEMOPRM", poolaliasname.Text))
                Catch ex As Exception
                End Try
                Try
                    Dim fls As String() = System.IO.Directory.GetFiles(main.serverlocation.Text + "\dbpdf\", "*.bat")
                    Dim file As String
                    For Each file In fls
                        System.IO.File.WriteAllText(file, System.IO.File.ReadAllText(file).Replace("c:\elvira", main.serverlocation.Text))
                    Next
                Catch ex As Exception
                End Try
                Try
                    ' In a VB string a backslash is not an escape, so the pattern is two
                    ' backslashes followed by DBARCHIVE. It matches paths already written with
                    ' doubled backslashes.
                    Dim fls As String() = System.IO.Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.def")
                    Dim file As String
                    For Each file In fls
                        System.IO.File.WriteAllText(file, System.IO.File.ReadAllText(file).Replace("\\DBARCHIVE", "\\dbpdf"))
                    Next
                Catch ex As Exception
                End Try
                Try
                    Dim filenamewsvarmap As String = main.serverlocation.Text + "\dbpdf\DBPDF.def"
                    ' DBPDF.def gets the same DbArchive-to-dbpdf redirect as the Process .def
                    ' files.
                    System.IO.File.WriteAllText(filenamewsvarmap, System.IO.File.ReadAllText(filenamewsvarmap).Replace("\\DBARCHIVE", "\\dbpdf"))
                Catch ex As Exception
                End Try
            End If
            Dim filenamewsvarlocal As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
            ' This part is outside any inner Try, so a missing V1_SETTINGS.def, DBPDF.def or
            ' Process folder throws into the rollback catch. The DbArchive V1_SETTINGS.def was
            ' copied there with the other .def files.
            System.IO.File.WriteAllText(filenamewsvarlocal, System.IO.File.ReadAllText(filenamewsvarlocal).Replace("[APPSERVER]", System.Environment.MachineName))
            ' Backslashes in the path are doubled, so C:\App is written as C:\\App in the file.
            System.IO.File.WriteAllText(filenamewsvarlocal, System.IO.File.ReadAllText(filenamewsvarlocal).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
            ' Every .def in DbArchive gets the same path. V1_SETTINGS.def, already filled, is
            ' rewritten unchanged.
            For Each filenamewsvar In System.IO.Directory.GetFiles(main.serverlocation.Text + "\DbArchive\", "*.def")
                System.IO.File.WriteAllText(filenamewsvar, System.IO.File.ReadAllText(filenamewsvar).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
            Next
            Dim filenamewsvarcustoms As String = main.serverlocation.Text + "\dbpdf\DBPDF.def"
            System.IO.File.WriteAllText(filenamewsvarcustoms, System.IO.File.ReadAllText(filenamewsvarcustoms).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
            ' [LOCATION] becomes DBARCHIVE only after the dbpdf redirects above have run, so the
            ' text it produces is not changed to dbpdf by them.
            System.IO.File.WriteAllText(filenamewsvarcustoms, System.IO.File.ReadAllText(filenamewsvarcustoms).Replace("[LOCATION]", "DBARCHIVE"))
            For Each filenamewsproc In System.IO.Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.def")
                System.IO.File.WriteAllText(filenamewsproc, System.IO.File.ReadAllText(filenamewsproc).Replace("[LOCATION]", "DBARCHIVE"))
            Next
            System.Threading.Thread.Sleep(1000)
            ' After a one-second pause, each Process .def also gets the doubled-backslash path.
            For Each filenamewsproc In System.IO.Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.def")
                System.IO.File.WriteAllText(filenamewsproc, System.IO.File.ReadAllText(filenamewsproc).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
            Next
            Try
                ' Empty cclean.txt files are written into the three cache folders named in
                ' cacheclean.ini below. A missing folder makes the write fail, and the failure is
                ' ignored.
                My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\DbArchive\cache\cclean.txt", String.Empty, False)
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\temp\cclean.txt", String.Empty, False)
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\Process\EDMAPACHE\htdocs\v1images\cclean.txt", String.Empty, False)
            Catch ex As Exception
            End Try
            Try
                ' Six lines. Unlike dbarchive.ini, the paths are not quoted and each ends with a
                ' backslash. The poll time and maximum age are fixed values.
                Dim CacheClstrs(5) As String
                CacheClstrs(0) = "[SETTINGS]"
                CacheClstrs(1) = "HOMEDIR=" + main.serverlocation.Text + "\DbArchive\"
                CacheClstrs(2) = "CACHEDIR2=" + main.serverlocation.Text + "\temp\"
                CacheClstrs(3) = "CACHEDIR3=" + main.serverlocation.Text + "\Process\EDMAPACHE\htdocs\v1images\"
                CacheClstrs(4) = "CACHEPOLLTIME=60"
                CacheClstrs(5) = "CACHEMAXAGE=7200"
                Dim CacheCLSIni1 As New System.IO.StreamWriter(main.serverlocation.Text + "\DbArchive\cacheclean.ini")
                For index As Integer = 0 To CacheClstrs.Length - 1 Step 1
                    CacheCLSIni1.WriteLine(CacheClstrs(index))
                Next
                CacheCLSIni1.Close()
            Catch ex As Exception
            End Try
            System.Threading.Thread.Sleep(500)
            Try
                Dim sBatchLoc As String = main.serverlocation.Text + "\installcc.bat"
                Dim Lnes(2) As String
                Dim Computers As String = System.Environment.MachineName
                Lnes(0) = "cd\"
                Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                ' With server location C:\App, the install line reads CacheClean.exe -install
                ' "DbArchive: Cache Cleaner", followed by the cacheclean.ini path passed through
                ' Quote.
                Lnes(2) = "CacheClean.exe -install " + Chr(34) + "DbArchive: Cache Cleaner" + Chr(34) + " " + Quote(main.serverlocation.Text + "\DbArchive\cacheclean.ini")
                Dim CatchCleanBatchWriteLoc As New System.IO.StreamWriter(sBatchLoc)
                For index As Integer = 0 To Lnes.Length - 1 Step 1
                    CatchCleanBatchWriteLoc.WriteLine(Lnes(index))
                Next
                CatchCleanBatchWriteLoc.Close()
                Shell("cmd /c " & Quote(main.serverlocation.Text + "\installcc.bat"), AppWinStyle.Hide, True)
            Catch ex As Exception
            End Try
            ' The install batch file is waited on, so the service is registered before the
            ' description is set and the service is started. The batch file is deleted only after
            ' the start attempt.
            System.Threading.Thread.Sleep(500)
            Try
                Dim sgkLM As Microsoft.Win32.RegistryKey
                Dim sgkNew As Microsoft.Win32.RegistryKey
                sgkLM = Microsoft.Win32.Registry.LocalMachine
                ' Registry key names are not case-sensitive, so the lower-case services segment
                ' reaches the same Services key used for the archive services.
                sgkNew = sgkLM.CreateSubKey("SYSTEM\CurrentControlSet\services\CacheClean")
                sgkNew.SetValue("description", "Periodically polling pre designated cache areas and clearing them of files")
            Catch ex As Exception
            End Try
            Try
                ' Started with the same 10-second wait. A timeout or a missing service is
                ' swallowed, so the install still goes on to report success.
                Dim sc4 As New System.ServiceProcess.ServiceController
                sc4.ServiceName = "CacheClean"
                Dim timeSpan4 As New TimeSpan(0, 0, 10)
                sc4.Start()
                sc4.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan4)
            Catch ex As Exception
            End Try
            Try
                ' The install batch file is removed after the start attempt. A failed delete is
                ' ignored.
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\installcc.bat")
            Catch ex As Exception
            End Try
            Try
                ' Assigning a Date to a String converts it with the current culture. Today's time
                ' is midnight, so only the date part appears.
                Dim servertime As String = DateTime.Today
                ' 19 lines, indexes 0 to 18. The web and print server values are the form's
                ' current text, written before the solution XML below may update them. The log
                ' file is overwritten on each run.
                Dim LineTL(18) As String
                LineTL(0) = "##############################################"
                LineTL(1) = "Server Log " + servertime
                LineTL(2) = "##############################################"
                LineTL(3) = ""
                LineTL(4) = "Server Component Location: " + main.serverlocation.Text
                LineTL(5) = "Client Component Location: " + main.clientlocation.Text
                LineTL(6) = ""
                LineTL(7) = "DbArchive Server: " + System.Environment.MachineName
                LineTL(8) = "DbArchive Write Port: 31417"
                LineTL(9) = "DbArchive Read Port: 31418"
                LineTL(10) = ""
                LineTL(11) = "Mail Server: " + mailserver.Text
                LineTL(12) = "Mail Server Admin: " + mailserveradminaddress.Text
                LineTL(13) = ""
                LineTL(14) = "Sage ERP X3 Web Server: " + x3webservername.Text + " on port " + x3webserverport.Text
                LineTL(15) = "Sage ERP X3 Print Server: " + x3printservername.Text + " on port " + x3printserverport.Text
                LineTL(16) = ""
                LineTL(17) = "DbWebQ httpd.conf: " + main.serverlocation.Text + "\Process\EDMAPACHE\conf\httpd.conf"
                LineTL(18) = "DbWebQ Port: 31491"
                Dim ocrLog1 As New System.IO.StreamWriter(main.serverlocation.Text + "\logs\x3installation.log")
                For index As Integer = 0 To LineTL.Length - 1 Step 1
                    ocrLog1.WriteLine(LineTL(index))
                Next
                ocrLog1.Close()
            Catch ex As Exception
            End Try
            ' Reopens the same current-user key. A missing SOLUTIONXML value leaves the server
            ' fields and servers.txt untouched.
            regKeyCU = Microsoft.Win32.Registry.CurrentUser
            newKey = regKeyCU.CreateSubKey("Software\ElviRa\X3Integration")
            Dim SolutionsPathTest As String = CType(newKey.GetValue("SOLUTIONXML"), String)
            If SolutionsPathTest Is Nothing Then
            Else
                Try
                    regKeyCU = Microsoft.Win32.Registry.CurrentUser
                    newKey = regKeyCU.CreateSubKey("Software\ElviRa\X3Integration")
                    solutionsxmltb.Text = CType(newKey.GetValue("SOLUTIONXML"), String)
                    Dim doc As New Xml.XmlDocument
                    ' With no resolver, Load does not fetch external DTDs or entities that the
                    ' file refers to.
                    doc.XmlResolver = Nothing
                    doc.Load(solutionsxmltb.Text)
                    Dim NewList As Xml.XmlNodeList = doc.GetElementsByTagName("component.web.servername")
                    Dim element As Xml.XmlElement
                    For Each element In NewList
                        ' For each tag the last matching element wins. No match leaves the field
                        ' as it was.
                        x3webservername.Text = element.InnerText
                    Next
                    Dim NewList1 As Xml.XmlNodeList = doc.GetElementsByTagName("web.http.port")
                    Dim element1 As Xml.XmlElement
                    For Each element1 In NewList1
                        x3webserverport.Text = element1.InnerText
                    Next
                    Dim NewListPRT As Xml.XmlNodeList = doc.GetElementsByTagName("component.report.servername")
                    Dim elementprt As Xml.XmlElement
                    For Each elementprt In NewListPRT
                        x3printservername.Text = elementprt.InnerText
                    Next
                    Dim NewList1PRT As Xml.XmlNodeList = doc.GetElementsByTagName("report.service.printport")
                    Dim element1prt As Xml.XmlElement
                    For Each element1prt In NewList1PRT
                        x3printserverport.Text = element1prt.InnerText
                    Next
                    ' Empty print server settings fall back to this machine and port 1890.
                    If x3printservername.Text = "" Then
                        x3printservername.Text = System.Environment.MachineName
                    End If
                    If x3printserverport.Text = "" Then
                        x3printserverport.Text = "1890"
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The fixed c:\temp\servers.txt is deleted first. If c:\temp does not exist,
                    ' the StreamWriter below throws and the file is not written.
                    My.Computer.FileSystem.DeleteFile("c:\temp\servers.txt")
                Catch ex As Exception
                End Try
                Try
                    regKeyCU = Microsoft.Win32.Registry.CurrentUser
                    newKey = regKeyCU.CreateSubKey("Software\ElviRa\X3Integration")
                    ' A missing POOLALIASNAME value reads as Nothing, and concatenation turns it
                    ' into an empty WSP= line.
                    Dim POOLALIASUNIQUE As String = CType(newKey.GetValue("POOLALIASNAME"), String)
                    Dim sBatchLoc As String = "c:\temp\servers.txt"
                    Dim Lnes(5) As String
                    ' Server and port are joined with a colon, so web server web1 on port 80 gives
                    ' WEB=web1:80. DBQ uses 31491, the same port the last log line records.
                    Lnes(0) = "WEB=" + x3webservername.Text + ":" + x3webserverport.Text
                    Lnes(1) = "DBQ=" + System.Environment.MachineName + ":31491"
                    Lnes(2) = "ARC=" + System.Environment.MachineName
                    Lnes(3) = "PRT=" + x3printservername.Text + ":" + x3printserverport.Text
                    Lnes(4) = "PTH=" + main.serverlocation.Text
                    Lnes(5) = "WSP=" + POOLALIASUNIQUE
                    Dim InitBatchWriteLoc As New System.IO.StreamWriter(sBatchLoc)
                    For index As Integer = 0 To Lnes.Length - 1 Step 1
                        InitBatchWriteLoc.WriteLine(Lnes(index))
                    Next
                    InitBatchWriteLoc.Close()
                Catch ex As Exception
                End Try
            End If
            ToolStripToolStripProgressBar1.Value = 80
            Me.Update()
            System.Threading.Thread.Sleep(1500)
            Dim nStep4Msg As String
            ' With only one tab page this is the last step, so Next stays off and only Close is
            ' offered. Otherwise Next and Close are enabled for the following page.
            If subtabcontrol.TabPages.Count = 1 Then
                If language.languagecb.Text = "English" Then
                    nStep4Msg = "Operation complete."
                ElseIf language.languagecb.Text = "Français" Then
                    nStep4Msg = "Opération terminée."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    nStep4Msg = "Vorgang abzuschließen."
                ElseIf language.languagecb.Text = "Español" Then
                    nStep4Msg = "Operación completada."
                ElseIf language.languagecb.Text = "Português" Then
                    nStep4Msg = "Operação completa."
                End If
                database_nextbutton.Enabled = False
                database_closebutton.Enabled = True
                Me.Update()
            Else
                If language.languagecb.Text = "English" Then
                    nStep4Msg = "Operation complete. Click Next > to continue"
                ElseIf language.languagecb.Text = "Français" Then
                    nStep4Msg = "Opération terminée. Cliquez sur Suivant > pour continuer"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    nStep4Msg = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"
                ElseIf language.languagecb.Text = "Español" Then
                    nStep4Msg = "Operación completada. Haga clic en Siguiente > para continuar"
                ElseIf language.languagecb.Text = "Português" Then
                    nStep4Msg = "Operação completa. Clique em Próximo > para continuar"
                End If
                database_nextbutton.Focus()
                database_nextbutton.Enabled = True
                database_closebutton.Enabled = True
                Me.Update()
            End If
            ' The final message and the value 100 are set only when the whole success path ran
            ' without reaching the catch.
            ToolStripStatusLabel1.Text = nStep4Msg
            ToolStripToolStripProgressBar1.Value = 100
        Catch exinstall As Exception
            ' Reached from any exception thrown inside the main Try. The message tells the user
            ' that a rollback follows.
            If language.languagecb.Text = "English" Then
                errormessage = "ERROR: The database initialisation has failed, please try again." + vbCr + vbCr + "Check the user credentials provided have sufficient privileges to create / administer a database." + vbCr + vbCr + "The system will now be rolled back to allow another attempt." + vbCr
            ElseIf language.languagecb.Text = "Français" Then
                errormessage = "ERREUR: L'initialisation de base de données a échoué, veuillez réessayer." + vbCr + vbCr + "Vérifiez les informations d'identification fournies ont des privilèges suffisants pour créer / administrer une base de données." + vbCr + vbCr + "Le système va maintenant être annulée pour permettre une nouvelle tentative." + vbCr
            ElseIf language.languagecb.Text = "Deutsch" Then
                errormessage = "FEHLER: Die Datenbank-Initialisierung ist fehlgeschlagen, bitte versuchen Sie es erneut." + vbCr + vbCr + "Überprüfen Sie die Anmeldeinformationen bereitgestellt über ausreichende Berechtigungen zum Erstellen / Verwalten einer Datenbank." + vbCr + vbCr + "Das System wird nun rückgängig gemacht werden, um einen weiteren Versuch zu ermöglichen." + vbCr
            ElseIf language.languagecb.Text = "Español" Then
                errormessage = "ERROR: La inicialización de base de datos ha fallado, por favor intente de nuevo." + vbCr + vbCr + "Compruebe las credenciales proporcionadas tienen privilegios suficientes para crear / administrar una base de datos." + vbCr + vbCr + "El sistema ahora se ampliará hacia atrás para permitir otro intento." + vbCr
            ElseIf language.languagecb.Text = "Português" Then
                errormessage = "ERRO: A inicialização do banco de dados falhou, por favor tente novamente." + vbCr + vbCr + "Verifique as credenciais fornecidas tem privilégios suficientes para criar / administrar um banco de dados." + vbCr + vbCr + "O sistema será agora revertida para permitir uma nova tentativa." + vbCr
            End If
            MsgBox(errormessage + vbCr)
            System.Threading.Thread.Sleep(500)
            If language.languagecb.Text = "English" Then
                rollbackmessage = "Rolling back ..."
            ElseIf language.languagecb.Text = "Français" Then
                rollbackmessage = "Faire reculer ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                rollbackmessage = "Wegrollen sichern ..."
            ElseIf language.languagecb.Text = "Español" Then
                rollbackmessage = "Revertir ..."
            ElseIf language.languagecb.Text = "Português" Then
                rollbackmessage = "Rolando para trás ..."
            End If
            ToolStripStatusLabel1.Text = rollbackmessage
            Me.Update()
            Me.Refresh()
            ToolStripToolStripProgressBar1.Value = 0
            Me.Update()
            ' The typed credentials are cleared, and the inputs stay disabled while services and
            ' files are removed. They are re-enabled once the rollback is done.
            sql_sql_user.Text = ""
            sql_sql_pass.Text = ""
            sql_sql_user.Enabled = False
            sql_sql_pass.Enabled = False
            sql_auth_type.Enabled = False
            databasename.Enabled = False
            database_installbutton.Enabled = False
            database_nextbutton.Enabled = False
            Me.Update()
            System.Threading.Thread.Sleep(2000)
            Try
                ' The cache cleaner service is removed through a batch file that runs
                ' CacheClean.exe -remove from the DbArchive folder. Shell does not wait for it.
                Dim sBatchLoc As String = main.serverlocation.Text + "\uninstallcc.bat"
                Dim Lnes(2) As String
                Dim Computers As String = System.Environment.MachineName
                Lnes(0) = "cd\"
                Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                Lnes(2) = "CacheClean.exe -remove"
                Dim CatchCleanBatchWriteLoc As New System.IO.StreamWriter(sBatchLoc)
                For index As Integer = 0 To Lnes.Length - 1 Step 1
                    CatchCleanBatchWriteLoc.WriteLine(Lnes(index))
                Next
                CatchCleanBatchWriteLoc.Close()
                Shell("cmd /c " & Quote(main.serverlocation.Text + "\uninstallcc.bat"), AppWinStyle.Hide, False)
            Catch ex As Exception
            End Try
            Try
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\uninstallcc.bat")
            Catch ex As Exception
            End Try
            Try
                ' initdba.bat can remain if the exception came before its own delete.
                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\initdba.bat")
            Catch ex As Exception
            End Try
            Try
                ' The write and read services are removed one after the other through their own
                ' batch files. There is a two-second pause after each, since Shell does not wait.
                If dbtype.SelectedIndex = 0 Then
                    Dim removeSQLW As String = main.serverlocation.Text + "\removesqlwrite.bat"
                    Dim Lnes(2) As String
                    Lnes(0) = "cd\"
                    Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                    Lnes(2) = "DbCSArchiveServerSQL.exe -remove"
                    Dim removeSQLW1 As New System.IO.StreamWriter(removeSQLW)
                    For index As Integer = 0 To Lnes.Length - 1 Step 1
                        removeSQLW1.WriteLine(Lnes(index))
                    Next
                    removeSQLW1.Close()
                    Shell("cmd /c " & Quote(main.serverlocation.Text + "\removesqlwrite.bat"), AppWinStyle.Hide, False)
                    System.Threading.Thread.Sleep(2000)
                    Dim removeSQLR As String = main.serverlocation.Text + "\removesqlread.bat"
                    Dim Lnes1(2) As String
                    Lnes1(0) = "cd\"
                    Lnes1(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                    Lnes1(2) = "DbCSArchiveServerSQLRead.exe -remove"
                    Dim removeSQLR1 As New System.IO.StreamWriter(removeSQLR)
                    For index1 As Integer = 0 To Lnes1.Length - 1 Step 1
                        removeSQLR1.WriteLine(Lnes1(index1))
                    Next
                    removeSQLR1.Close()
                    Shell("cmd /c " & Quote(main.serverlocation.Text + "\removesqlread.bat"), AppWinStyle.Hide, False)
                    System.Threading.Thread.Sleep(2000)
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\removesqlwrite.bat")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\removesqlread.bat")
                    Catch ex As Exception
                    End Try
                ElseIf dbtype.SelectedIndex = 1 Then
                    ' The Oracle services are removed the same way, through batch files that call
                    ' their executables with -remove.
                    Dim WSDBARORA As String = main.serverlocation.Text + "\removeorawrite.bat"
                    Dim Lnes(2) As String
                    Lnes(0) = "cd\"
                    Lnes(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                    Lnes(2) = "DbCSArchiveServerOracle.exe -remove"
                    Dim WSDBARORA1 As New System.IO.StreamWriter(WSDBARORA)
                    For index As Integer = 0 To Lnes.Length - 1 Step 1
                        WSDBARORA1.WriteLine(Lnes(index))
                    Next
                    WSDBARORA1.Close()
                    Shell("cmd /c " & Quote(main.serverlocation.Text + "\removeorawrite.bat"), AppWinStyle.Hide, False)
                    System.Threading.Thread.Sleep(2000)
                    Dim RSDBARORA As String = main.serverlocation.Text + "\removeoraread.bat"
                    Dim Lnes1(2) As String
                    Lnes1(0) = "cd\"
                    Lnes1(1) = "cd /d " + Quote(main.serverlocation.Text + "\DbArchive\")
                    Lnes1(2) = "DbCSArchiveServerOracleRead.exe -remove"
                    Dim RSDBARORA1 As New System.IO.StreamWriter(RSDBARORA)
                    For index1 As Integer = 0 To Lnes1.Length - 1 Step 1
                        RSDBARORA1.WriteLine(Lnes1(index1))
                    Next
                    RSDBARORA1.Close()
                    Shell("cmd /c " & Quote(main.serverlocation.Text + "\removeoraread.bat"), AppWinStyle.Hide, False)
                    System.Threading.Thread.Sleep(2000)
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\removeorawrite.bat")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\removeoraread.bat")
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            ' A last pause before the whole DbArchive folder is deleted.
            System.Threading.Thread.Sleep(2000)
            Try
                ' Deletes DbArchive with all its contents, including dbarchive.ini and the copied
                ' executables. The database and the DSN created earlier remain, which is why a
                ' retry can meet an existing database.
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text + "\DbArchive", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try

            ' The same inputs as after a failed database creation are re-enabled.
            sql_sql_user.Enabled = True
            sql_sql_pass.Enabled = True
            sql_auth_type.Enabled = True
            databasename.Enabled = True
            database_closebutton.Enabled = True
            sql_instance_name.Enabled = True
            database_testconnection.Enabled = True
            dbcheckbutton.Enabled = True
            Me.Update()
            Me.Refresh()
            ' The awaiting text here covers seven languages, including Italiano and Polski, which
            ' the earlier message chains do not list.
            If language.languagecb.Text = "English" Then
                awaitingmessage = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                awaitingmessage = "Attente de saisies utilisateur ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                awaitingmessage = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Español" Then
                awaitingmessage = "Esperando datos introducidos por el usuario ..."
            ElseIf language.languagecb.Text = "Italiano" Then
                awaitingmessage = "In attesa di input da parte dell'utente ..."
            ElseIf language.languagecb.Text = "Português" Then
                awaitingmessage = "Aguardando a entrada do usuário ..."
            ElseIf language.languagecb.Text = "Polski" Then
                awaitingmessage = "Czekamy na dane wprowadzone przez użytkownika ..."
            End If

            ToolStripStatusLabel1.Text = awaitingmessage
            Me.Update()
        End Try
    End Sub

End Class
