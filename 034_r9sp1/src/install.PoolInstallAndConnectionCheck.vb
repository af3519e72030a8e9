' Runs the setup wizard's pool, database-test and navigation steps, and keeps the install buttons
' in step with what the user types. Text boxes pass their TextChanged events to shared
' INSTALLBUTTON... routines, which re-check whether a tab's install button can be enabled. The
' pool install step needs c:\temp\servers.txt to exist. It then fills placeholder tokens in the
' Process .soap files and in dbpdf\V1_SETTINGS.def with the entered pool values, and appends a
' WSP= line to servers.txt. The database test opens and closes a SQL Server or Oracle connection
' depending on dbtype, and enables the database install button only if that open succeeds. Each
' status text is chosen by comparing language.languagecb.Text with five language names, and
' Me.Update() is called after changes so the form repaints while long steps block the UI thread.
Imports System.IO
Imports System.IO.Path
Imports System.Security.AccessControl
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports System.Data.OracleClient

Partial Public Class install
    Inherits System.Windows.Forms.Form

    Private Sub mailnextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailnextbutton.Click
        ' The fax tab is offered only when SolviFen.exe is present under templic. Otherwise the
        ' wizard skips straight to PIASettings.
        Dim fFound As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\SolviFen.exe")

        If fFound = True Then
            subtabcontrol.SelectedTab = FaxSettings
        Else
            subtabcontrol.SelectedTab = PIASettings
        End If

        Dim readymessage As String

        ' Resets the progress bar and puts the idle prompt back in the status bar, so the next tab
        ' opens with no leftover progress from the step just finished.
        ToolStripToolStripProgressBar1.Value = 0

        ' The language is matched by exact comparison with the combo box's display text. For
        ' example, "Deutsch" selects the German prompt, and the same five-way choice is repeated
        ' for every status message in this class.
        If language.languagecb.Text = "English" Then
            readymessage = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            readymessage = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            readymessage = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            readymessage = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            readymessage = "Aguardando a entrada do usuário ..."
        End If

        ToolStripStatusLabel1.Text = readymessage

        ' Forces an immediate repaint so the new tab and status text show before the handler
        ' returns.
        Me.Update()

    End Sub

    ''' <summary>
    ''' Each server-settings field calls INSTALLBUTTONSERVERSETTINGS on every edit, so the server
    ''' install button's state always follows the current contents of these boxes.
    ''' </summary>
    Private Sub solutionsxmltb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles solutionsxmltb.TextChanged
        INSTALLBUTTONSERVERSETTINGS()
    End Sub

    Private Sub x3printservername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x3printservername.TextChanged
        INSTALLBUTTONSERVERSETTINGS()
    End Sub

    Private Sub x3printserverport_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x3printserverport.TextChanged
        INSTALLBUTTONSERVERSETTINGS()
    End Sub

    Private Sub x3webservername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x3webservername.TextChanged
        INSTALLBUTTONSERVERSETTINGS()
    End Sub

    Private Sub x3webserverport_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x3webserverport.TextChanged
        INSTALLBUTTONSERVERSETTINGS()
    End Sub

    ''' <summary>
    ''' Next button of the pool tab. The Database tab is offered only when templic\dbarchive.key
    ''' exists under the server location; without that file the wizard goes straight on to
    ''' MailSettings.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolnextbutton.Click

        Dim fFound As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\dbarchive.key")

        If fFound = True Then
            subtabcontrol.SelectedTab = Database
        Else
            subtabcontrol.SelectedTab = MailSettings
        End If

        Dim readymessage As String

        ToolStripToolStripProgressBar1.Value = 0

        If language.languagecb.Text = "English" Then
            readymessage = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            readymessage = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            readymessage = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            readymessage = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            readymessage = "Aguardando a entrada do usuário ..."
        End If

        ToolStripStatusLabel1.Text = readymessage

        Me.Update()

    End Sub

    ''' <summary>
    ''' Writes the pool alias, user, password and language into the installed files and records the
    ''' alias in servers.txt. It runs only after the earlier setup step has created servers.txt.
    ''' </summary>
    Private Sub poolinstallbutton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolinstallbutton.Click

        ' Re-checks the pool button state against the current field values before anything is
        ' tested or written.
        INSTALLBUTTONFOLDERSETTINGS()

        ' servers.txt is where this step records the pool alias. If the file is absent, nothing is
        ' changed, and the user is warned and sent back to run setup first.
        Dim fFound As Boolean = My.Computer.FileSystem.FileExists("c:/temp/servers.txt")

        If fFound = False Then

            Dim missingsetup As String

            If language.languagecb.Text = "English" Then
                missingsetup = "ERROR: c:\temp\servers.txt (required for the patching process) has not been found. Please run the Setup process before setting to the pool information."
            ElseIf language.languagecb.Text = "Français" Then
                missingsetup = "ERREUR: c:\temp\servers.txt (requis pour le processus de correction) n'a pas été trouvé. S'il vous plaît lancer le processus d'installation avant de mettre les informations de la piscine."
            ElseIf language.languagecb.Text = "Deutsch" Then
                missingsetup = "ERROR: c:\temp\servers.txt (erforderlich für den Patch-Prozess) wurde nicht gefunden. Bitte führen Sie den Setup-Prozess, bevor Sie in den Pool Informationen."
            ElseIf language.languagecb.Text = "Español" Then
                missingsetup = "ERROR: c:\temp\servers.txt (necesario para el proceso de actualización), no se ha encontrado. Por favor, ejecute el proceso de instalación antes de que la información de la piscina."
            ElseIf language.languagecb.Text = "Português" Then
                missingsetup = "ERROR: c:\temp\servers.txt (necessário para o processo de correção) não foi encontrado. Por favor, execute o processo de instalação antes de definir a informação piscina."
            End If

            ' The message is shown as a critical modal box, so the tab switch below happens only
            ' after the user dismisses it.
            MsgBox(missingsetup & vbCr, MsgBoxStyle.Critical, Nothing)

            ' Returns the user to ServerSettings, where the setup step that creates servers.txt is
            ' run.
            subtabcontrol.SelectedTab = ServerSettings

            Dim readymessage As String

            ToolStripToolStripProgressBar1.Value = 0

            If language.languagecb.Text = "English" Then
                readymessage = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                readymessage = "Attente de saisies utilisateur ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                readymessage = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Español" Then
                readymessage = "Esperando datos introducidos por el usuario ..."
            ElseIf language.languagecb.Text = "Português" Then
                readymessage = "Aguardando a entrada do usuário ..."
            End If

            ToolStripStatusLabel1.Text = readymessage

            Me.Update()
        Else

            ' Locks the pool inputs and buttons so the values cannot change while files are being
            ' rewritten. This method re-enables only Next and Close at the end, so the alias,
            ' user, password and language boxes stay disabled afterwards.
            poolinstallbutton.Enabled = False
            poolclosebutton.Enabled = False
            poolaliascb.Enabled = False
            poolaliasname.Enabled = False
            langcbbox.Enabled = False
            poolaliasuser.Enabled = False
            poolaliaspass.Enabled = False

            Me.Update()

            ToolStripStatusLabel1.Text = installingmessage.Text
            Me.Update()

            ' These pauses do no work; they only pace the progress bar through 10 and then 40 so
            ' the user can see it move.
            System.Threading.Thread.Sleep(1000)
            ToolStripToolStripProgressBar1.Value = 10
            Me.Update()

            System.Threading.Thread.Sleep(1000)
            ToolStripToolStripProgressBar1.Value = 40
            Me.Update()

            ' Tries to adjust permissions on the Process folder. Any exception is discarded so
            ' that the token replacement below still runs.
            Try
                PermissionsAllFilesInFolder(main.serverlocation.Text + "\Process")
            Catch ex As Exception
            End Try

            Dim fileName2 As String
            ' Each .soap file is read and rewritten four times, once per token, so a file holding
            ' [POOLLANG], [POOLUSER], [POOLPASS] and [POOLALIAS] ends with the language, user,
            ' password and alias text in their places. Unlike the dbpdf steps, this loop is not
            ' inside a Try, so an I/O exception here leaves the handler before servers.txt is
            ' written.
            For Each fileName2 In Directory.GetFiles((main.serverlocation.Text + "\Process\").Replace("\", DirectorySeparatorChar), "*.soap")
                File.WriteAllText(fileName2, File.ReadAllText(fileName2).Replace("[POOLLANG]", langcbbox.Text))
                File.WriteAllText(fileName2, File.ReadAllText(fileName2).Replace("[POOLUSER]", poolaliasuser.Text))
                File.WriteAllText(fileName2, File.ReadAllText(fileName2).Replace("[POOLPASS]", poolaliaspass.Text))
                File.WriteAllText(fileName2, File.ReadAllText(fileName2).Replace("[POOLALIAS]", poolaliasname.Text))
            Next

            Try
                ' Permission changes on dbpdf get the same treatment as those on Process: failures
                ' are discarded.
                PermissionsAllFilesInFolder(main.serverlocation.Text + "\dbpdf")
            Catch ex As Exception
            End Try

            Try
                ' Replaces every WSDEMOPRM in V1_SETTINGS.def with the pool alias. If the file is
                ' missing or cannot be written, the exception is discarded and the install
                ' continues.
                Dim fileName As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                File.WriteAllText(fileName, File.ReadAllText(fileName).Replace("WSDEMOPRM", poolaliasname.Text))
            Catch ex As Exception
            End Try

            ' Further pauses only pace the progress bar to 60; no file work happens during them.
            System.Threading.Thread.Sleep(800)

            ToolStripToolStripProgressBar1.Value = 60
            Me.Update()

            System.Threading.Thread.Sleep(500)

            Me.Update()

            ' The single-element message array holds one line. For example, an alias of ABC gives
            ' "WSP=ABC".
            Dim path As String = "c:\temp\servers.txt"
            Dim message As String() = New String(0) {}
            message(0) = "WSP=" + poolaliasname.Text
            ' The True argument opens servers.txt for appending, so existing lines are kept and
            ' each successful run adds another WSP= line.
            Dim writer As New StreamWriter(path, True)

            ' The loop condition allows exactly one pass, for index 0, which writes the array's
            ' only element.
            Dim kounter As Integer = 0
            While kounter <= 0
                writer.WriteLine(message(kounter))
                kounter += 1
            End While
            ' Closing flushes the buffered line to disk and releases the file for later steps that
            ' read it.
            writer.Close()

            Dim nextpanel As String

            If language.languagecb.Text = "English" Then
                nextpanel = "Operation complete. Click Next > to continue"
            ElseIf language.languagecb.Text = "Français" Then
                nextpanel = "Opération terminée. Cliquez sur Suivant > pour continuer"
            ElseIf language.languagecb.Text = "Deutsch" Then
                nextpanel = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"
            ElseIf language.languagecb.Text = "Español" Then
                nextpanel = "Operación completada. Haga clic en Siguiente > para continuar"
            ElseIf language.languagecb.Text = "Português" Then
                nextpanel = "Operação completa. Clique em Próximo > para continuar"
            End If

            ' On completion, Next gets focus and, with Close, becomes the only enabled control on
            ' the tab; the install button stays disabled so the files are not rewritten a second
            ' time.
            poolnextbutton.Focus()
            ToolStripStatusLabel1.Text = nextpanel
            ToolStripToolStripProgressBar1.Value = 100
            poolnextbutton.Enabled = True
            poolclosebutton.Enabled = True
            poolinstallbutton.Enabled = False
            Me.Update()

        End If

    End Sub

    ''' <summary>
    ''' Edits to the alias and user boxes re-run INSTALLBUTTONFOLDERSETTINGS so the pool install
    ''' button tracks them.
    ''' </summary>
    Private Sub poolaliasname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliasname.TextChanged
        INSTALLBUTTONFOLDERSETTINGS()
    End Sub

    Private Sub poolaliasuser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliasuser.TextChanged
        INSTALLBUTTONFOLDERSETTINGS()
    End Sub

    ''' <summary>
    ''' Each mail field calls INSTALLBUTTONEMAILSETTINGS on every edit, so the mail install button
    ''' follows the four mail boxes.
    ''' </summary>
    Private Sub mailserver_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailserver.TextChanged
        INSTALLBUTTONEMAILSETTINGS()
    End Sub

    Private Sub mailserverport_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailserverport.TextChanged
        INSTALLBUTTONEMAILSETTINGS()
    End Sub

    Private Sub mailserveradminaddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailserveradminaddress.TextChanged
        INSTALLBUTTONEMAILSETTINGS()
    End Sub

    Private Sub mailserverreplyaddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailserverreplyaddress.TextChanged
        INSTALLBUTTONEMAILSETTINGS()
    End Sub

    ''' <summary>
    ''' Hides the wizard while the About dialog is shown modally, then shows the wizard again once
    ''' the dialog closes.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Me.Visible = False
        about.ShowDialog()
        Me.Visible = True
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fax server and host phone edits re-check the fax install button through
    ''' INSTALLBUTTONFAXSETTINGS.
    ''' </summary>
    Private Sub faxserver_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles faxserver.TextChanged
        INSTALLBUTTONFAXSETTINGS()
    End Sub

    Private Sub hostphone_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hostphone.TextChanged
        INSTALLBUTTONFAXSETTINGS()
    End Sub

    ''' <summary>
    ''' Reads the install folder from the X3Install value under a current-user registry key and
    ''' opens its Documentation subfolder. CreateSubKey opens the key, or creates it if it does not
    ''' exist, so key is not Nothing; any failure, including an absent value, is discarded, and the
    ''' menu item then does nothing.
    ''' </summary>
    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        Try
            Dim value As String
            Dim reg As RegistryKey
            reg = Registry.CurrentUser
            Dim key As RegistryKey
            key = reg.CreateSubKey("Software\ElviRa\X3Integration")
            value = key.GetValue("X3Install")
            key.Close()
            System.Diagnostics.Process.Start(value & "\Documentation")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the installation log in Notepad, passing the log path under the server location
    ''' through Quote as the argument. If Notepad cannot be started, the exception is discarded.
    ''' </summary>
    Private Sub InstallationLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstallationLogToolStripMenuItem.Click
        Try
            Process.Start("notepad.exe", Quote(main.serverlocation.Text + "\logs\x3installation.log"))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Database fields re-check the database install button through INSTALLBUTTONDBSETTINGS on
    ''' every edit.
    ''' </summary>
    Private Sub sql_sql_user_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sql_sql_user.TextChanged
        INSTALLBUTTONDBSETTINGS()
    End Sub

    ''' <summary>
    ''' Tries to open a connection with the entered database settings and enables
    ''' database_installbutton only if the open succeeds. Every outcome ends by unlocking the inputs
    ''' again.
    ''' </summary>
    Private Sub database_testconnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles database_testconnection.Click
        ' TESTSQLBUTTON runs before the inputs are locked below.
        TESTSQLBUTTON()

        Me.Update()

        ' Locks every database input and button during the test so the values cannot change while
        ' a connection attempt is blocking the form.
        dbcheckbutton.Enabled = False
        sql_instance_name.Enabled = False
        sql_auth_type.Enabled = False
        sql_sql_user.Enabled = False
        sql_sql_pass.Enabled = False
        databasename.Enabled = False
        database_testconnection.Enabled = False
        database_closebutton.Enabled = False

        Me.Update()

        ' dbtype index 0 runs the SQL Server test and index 1 runs the Oracle test. Any other
        ' index skips both and falls through to re-enabling the controls, leaving the install
        ' button as it was.
        If dbtype.SelectedIndex = 0 Then

            '***********************************
            ' SQL SERVER DB TEST
            '***********************************

            Try

                ' Authentication index 0 uses Windows integrated security with only the instance
                ' name. Any other index logs in with the user and password boxes.
                If sql_auth_type.SelectedIndex = 0 Then

                    Dim readymessage As String

                    If language.languagecb.Text = "English" Then
                        readymessage = "Checking Database Setup ..."
                    ElseIf language.languagecb.Text = "Français" Then
                        readymessage = "Vérification de l'installation de base de données ..."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        readymessage = "Überprüfen Datenbank Setup ..."
                    ElseIf language.languagecb.Text = "Español" Then
                        readymessage = "Comprobación de configuración de base de datos ..."
                    ElseIf language.languagecb.Text = "Português" Then
                        readymessage = "Verificação de configuração de banco de dados ..."
                    End If

                    ToolStripStatusLabel1.Text = readymessage
                    Me.Update()

                    ' Waits 1.5 seconds so the "checking" message is visible before the connection
                    ' attempt.
                    System.Threading.Thread.Sleep(1500)

                    ' For example, an instance of SRV\SQL gives "Server=SRV\SQL;Trusted_Connection
                    ' = Yes". If Open fails, it throws, and control passes to the Catch below
                    ' without enabling install.
                    Dim connString As String = "Server=" + sql_instance_name.Text + ";Trusted_Connection = Yes"
                    Dim myConnection As SqlConnection
                    myConnection = New SqlConnection(connString)
                    myConnection.Open()

                    Dim winmessage As String

                    If language.languagecb.Text = "English" Then
                        winmessage = "Database Setup test successful, click Install to continue."
                    ElseIf language.languagecb.Text = "Français" Then
                        winmessage = "Test de configuration avec succès, cliquez sur Installer."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        winmessage = "Datenbank-Setup Test erfolgreich, klicken Installieren."
                    ElseIf language.languagecb.Text = "Español" Then
                        winmessage = "Prueba de configuración correctamente, haga clic Instalar."
                    ElseIf language.languagecb.Text = "Português" Then
                        winmessage = "Teste de configuração bem-sucedida, clique em Instalar."
                    End If

                    ToolStripStatusLabel1.Text = winmessage
                    Me.Update()

                    myConnection.Close()
                    database_installbutton.Enabled = True
                    ' A blank or whitespace-only database name is filled with the X3EDM_DB default
                    ' after a successful test; a name the user entered is kept.
                    If databasename.Text.Trim.Length <= 0 Then
                        databasename.Text = "X3EDM_DB"
                    End If
                    Me.Update()
                Else
                    Dim readymessage As String
                    If language.languagecb.Text = "English" Then
                        readymessage = "Checking Database Setup ..."
                    ElseIf language.languagecb.Text = "Français" Then
                        readymessage = "Vérification de l'installation de base de données ..."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        readymessage = "Überprüfen Datenbank Setup ..."
                    ElseIf language.languagecb.Text = "Español" Then
                        readymessage = "Comprobación de configuración de base de datos ..."
                    ElseIf language.languagecb.Text = "Português" Then
                        readymessage = "Verificação de configuração de banco de dados ..."
                    End If

                    ToolStripStatusLabel1.Text = readymessage
                    Me.Update()

                    System.Threading.Thread.Sleep(1500)

                    ' The builder sets each value as its own keyword, so a password containing ;
                    ' or = cannot break the connection string the way plain concatenation would.
                    Dim connBuilder As New SqlConnectionStringBuilder()
                    connBuilder.DataSource = sql_instance_name.Text
                    connBuilder.UserID = sql_sql_user.Text
                    connBuilder.Password = sql_sql_pass.Text
                    Dim connString As String = connBuilder.ConnectionString
                    Dim myConnection As SqlConnection
                    myConnection = New SqlConnection(connString)
                    myConnection.Open()

                    Dim sqlmessage As String

                    If language.languagecb.Text = "English" Then
                        sqlmessage = "Database Setup test successful, click Install to continue."
                    ElseIf language.languagecb.Text = "Français" Then
                        sqlmessage = "Test de configuration de base de données avec succès, cliquez sur Installer pour continuer."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        sqlmessage = "Datenbank-Setup Test erfolgreich, klicken Sie auf Installieren, um fortzufahren."
                    ElseIf language.languagecb.Text = "Español" Then
                        sqlmessage = "Prueba de configuración de base de datos correctamente, haga clic en Instalar para continuar."
                    ElseIf language.languagecb.Text = "Português" Then
                        sqlmessage = "Teste de configuração de banco de dados bem-sucedida, clique em Instalar para continuar."
                    End If

                    ToolStripStatusLabel1.Text = sqlmessage
                    Me.Update()

                    myConnection.Close()

                    database_installbutton.Enabled = True
                    ' Applies the same blank-name default as the integrated-security branch.
                    If databasename.Text.Trim.Length <= 0 Then
                        databasename.Text = "X3EDM_DB"
                    End If

                    Me.Update()
                End If
            Catch myerror As Exception
                ' Any exception from either authentication branch lands here. Disabling the
                ' install button makes install available only after a successful open.
                Dim readymessage As String

                If language.languagecb.Text = "English" Then
                    readymessage = "Database Setup test failed, please try again."
                ElseIf language.languagecb.Text = "Français" Then
                    readymessage = "Test de configuration de base de données a échoué, veuillez réessayer."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    readymessage = "Datenbank-Setup ist fehlgeschlagen, bitte versuchen Sie es erneut."
                ElseIf language.languagecb.Text = "Español" Then
                    readymessage = "Prueba de configuración de base de datos ha fallado, por favor intente de nuevo."
                ElseIf language.languagecb.Text = "Português" Then
                    readymessage = "Teste de configuração de banco de dados falhou, por favor tente novamente."
                End If

                ToolStripStatusLabel1.Text = readymessage
                database_installbutton.Enabled = False
                Me.Update()
            End Try

        ElseIf dbtype.SelectedIndex = 1 Then

            '********************
            ' ORACLE DB TEST
            '********************

            Try
                Dim readymessage As String

                If language.languagecb.Text = "English" Then
                    readymessage = "Checking Database Setup ..."
                ElseIf language.languagecb.Text = "Français" Then
                    readymessage = "Vérification de l'installation de base de données ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    readymessage = "Überprüfen Datenbank Setup ..."
                ElseIf language.languagecb.Text = "Español" Then
                    readymessage = "Comprobación de configuración de base de datos ..."
                ElseIf language.languagecb.Text = "Português" Then
                    readymessage = "Verificação de configuração de banco de dados ..."
                End If

                ToolStripStatusLabel1.Text = readymessage
                Me.Update()

                System.Threading.Thread.Sleep(1500)

                ' For Oracle, the database name box is the DataSource, and sql_instance_name is
                ' not used. The user and password come from the same boxes as the SQL login.
                Dim myConnString As String = (New OracleConnectionStringBuilder With {.DataSource = databasename.Text, .UserID = sql_sql_user.Text, .Password = sql_sql_pass.Text}).ConnectionString
                ' OracleConnection_X3 is a form-level connection reused on every test, so it is
                ' closed again after a successful open to allow the next test to set a new
                ' connection string.
                With OracleConnection_X3
                    .ConnectionString = myConnString
                    .Open()
                End With

                Dim oramessage As String

                If language.languagecb.Text = "English" Then
                    oramessage = "Database Setup test successful, click Install to continue."
                ElseIf language.languagecb.Text = "Français" Then
                    oramessage = "Test de configuration de base de données avec succès, cliquez sur Installer pour continuer."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    oramessage = "Datenbank-Setup Test erfolgreich, klicken Sie auf Installieren, um fortzufahren."
                ElseIf language.languagecb.Text = "Español" Then
                    oramessage = "Prueba de configuración de base de datos correctamente, haga clic en Instalar para continuar."
                ElseIf language.languagecb.Text = "Português" Then
                    oramessage = "Teste de configuração de banco de dados bem-sucedida, clique em Instalar para continuar."
                End If

                ToolStripStatusLabel1.Text = oramessage
                Me.Update()


                ' The blank-name default is not applied on this path, because databasename itself
                ' is the Oracle data source.
                OracleConnection_X3.Close()
                database_installbutton.Enabled = True
                Me.Update()
            Catch myerror As Exception
                ' An Oracle connection or login failure disables install, as on the SQL Server
                ' path.
                Dim readymessage As String

                If language.languagecb.Text = "English" Then
                    readymessage = "Database Setup test failed, please try again."
                ElseIf language.languagecb.Text = "Français" Then
                    readymessage = "Test de configuration de base de données a échoué, veuillez réessayer."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    readymessage = "Datenbank-Setup ist fehlgeschlagen, bitte versuchen Sie es erneut."
                ElseIf language.languagecb.Text = "Español" Then
                    readymessage = "Prueba de configuración de base de datos ha fallado, por favor intente de nuevo."
                ElseIf language.languagecb.Text = "Português" Then
                    readymessage = "Teste de configuração de banco de dados falhou, por favor tente novamente."
                End If

                ToolStripStatusLabel1.Text = readymessage
                database_installbutton.Enabled = False
                Me.Update()
            End Try

        End If

        ' Unlocks the controls after every outcome, including failed tests and unknown dbtype
        ' values.
        Me.Update()
        dbcheckbutton.Enabled = True
        sql_instance_name.Enabled = True
        sql_auth_type.Enabled = True

        ' With SQL Server integrated security the user and password boxes stay disabled, because
        ' that connection string does not use them.
        If sql_auth_type.SelectedIndex = 0 AndAlso dbtype.SelectedIndex <> 1 Then
        Else
            ' With Oracle, the user and password boxes are always re-enabled, whatever
            ' sql_auth_type shows, because the Oracle connection string always uses them.
            sql_sql_user.Enabled = True
            sql_sql_pass.Enabled = True
        End If

        databasename.Enabled = True
        database_testconnection.Enabled = True
        database_closebutton.Enabled = True
        Me.Update()

    End Sub

    ''' <summary>
    ''' The Oracle info-message event is handled but ignored.
    ''' </summary>
    Private Sub OracleConnection1_InfoMessage(ByVal sender As Object, ByVal e As System.Data.OracleClient.OracleInfoMessageEventArgs) Handles OracleConnection_X3.InfoMessage

    End Sub

    Private Sub database_closebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles database_closebutton.Click
        Me.Close()
    End Sub

    Private Sub sql_sql_pass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sql_sql_pass.TextChanged
        INSTALLBUTTONDBSETTINGS()
    End Sub

    Private Sub databasename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles databasename.TextChanged
        INSTALLBUTTONDBSETTINGS()
    End Sub

    ''' <summary>
    ''' Edits to the application server box re-check the client install button through
    ''' CLIENTBUTTONINSTALL.
    ''' </summary>
    Private Sub appsserver_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles appsserver.TextChanged
        CLIENTBUTTONINSTALL()
    End Sub

    ''' <summary>
    ''' Creates a new advanced-mail form on each click and shows it modally, with the wizard hidden
    ''' until it closes.
    ''' </summary>
    Private Sub mailAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailAdvanced.Click
        Me.Visible = False
        Dim advancedform As New mail_advanced()
        advancedform.ShowDialog()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Starts Task Manager so the user can inspect running processes; this call has no Try, so a
    ''' start failure is not caught here.
    ''' </summary>
    Private Sub procexp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles procexp.Click
        Process.Start("taskmgr.exe")
    End Sub

    ''' <summary>
    ''' Opens a web page in Internet Explorer; any failure to start the browser is discarded.
    ''' </summary>
    Private Sub OSPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OSPToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start("iexplore.exe", "https://oursageplace.com/home")
        Catch ex As Exception
        End Try
    End Sub


    Private Sub procexpclients_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles procexpclients.Click
        Process.Start("taskmgr.exe")
    End Sub

    ''' <summary>
    ''' OCR server and import folder edits re-check the OCR install button through OCRBUTTONINSTALL.
    ''' </summary>
    Private Sub ocrappsservertb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ocrappsservertb.TextChanged
        OCRBUTTONINSTALL()
    End Sub

    Private Sub importfolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importfolder.TextChanged
        OCRBUTTONINSTALL()
    End Sub

    ''' <summary>
    ''' Closing the form from the pool tab leaves whatever files the pool install has already
    ''' changed as they are.
    ''' </summary>
    Private Sub poolclosebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolclosebutton.Click
        Me.Close()
    End Sub

End Class
