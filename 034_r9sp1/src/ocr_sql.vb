' Windows Forms installer step that lets the user pick a SQL Server instance and an authentication
' mode, test a connection, create a named database, and record connection strings for it under
' HKEY_LOCAL_MACHINE. Every visible string is picked by comparing the language form's languagecb
' text with five language names. Load localizes the controls and selects Windows authentication,
' and it can carry SQL credentials over from the install form. The list button fills the instance
' box from SMO, the test button opens a connection and enables the create button, and the create
' button runs CREATE DATABASE, writes the registry values, sets the sqlfinished flag and enables
' Next. Each step runs on the UI thread, so Me.Update is called between steps to repaint the
' status bar.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.Win32

''' <summary>
''' The form keeps no fields of its own apart from the constants. Its state is held in controls:
''' sqlfinished's text marks a completed setup, and the enabled flags of sqlgb, createsql_dbbutton
''' and next_button decide which step the user can take next.
''' </summary>
Public Class ocr_sql

    ''' <summary>
    ''' Request code passed as the fRequest argument of SQLConfigDataSource, which selects the kind
    ''' of data-source operation the ODBC installer performs.
    ''' </summary>
    Private Const ODBC_ADD_DSN As Short = 4 ' Add data source
    ''' <summary>
    ''' Declares the ODBC installer function exported by ODBCCP32.DLL. It takes a parent window
    ''' handle, a request code, a driver name and an attribute string whose pairs are separated by
    ''' null characters, and it returns nonzero on success.
    ''' </summary>
    Private Declare Function SQLConfigDataSource _
    Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, _
    ByVal ByValfRequest As Integer, _
    ByVal lpszDriver As String, _
    ByVal lpszAttributes As String) As Integer

    ''' <summary>
    ''' Zero passed as the parent window handle, which means no owner window is given for any ODBC
    ''' installer dialog.
    ''' </summary>
    Private Const vbAPINull As Integer = 0

    ''' <summary>
    ''' Sets up the form in a fixed order: masks the password and sets the default database name,
    ''' localizes the controls and picks an authentication mode, optionally copies SQL credentials
    ''' from the install form, and finally resets the status text.
    ''' </summary>
    Private Sub ocr_sql_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the default password to hidden characters
        sql_sql_pass.PasswordChar = "*"

        'Set default database name
        ocr_sql_database.Text = "X3OCR_DB"

        'Re-draw the form fields to be visible
        Me.Update()

        ' The language is matched by exact string comparison against the combo text, so a value
        ' such as "english" matches none of the branches.
        If language.languagecb.Text = "English" Then

            ToolStripStatusLabel1.Text = "Awaiting user input ..."

            ' The insertion order defines the meaning of the index everywhere else in the form: 0
            ' is Windows authentication and 1 is SQL Server authentication, whatever the display
            ' language.
            sql_auth_type.Items.Add("Windows Authentication")
            sql_auth_type.Items.Add("SQL Server Authentication")

            ' Moving from no selection to index 0 raises SelectedIndexChanged. That handler
            ' disables and clears the user name and password boxes and writes its own status text,
            ' which the end of Load then overwrites.
            sql_auth_type.SelectedIndex = 0

            Me.Update()

        ElseIf language.languagecb.Text = "Français" Then

            ' The non-English branches also relabel the buttons and field captions, while the
            ' English branch keeps the captions set in the designer.
            createsql_dbbutton.Text = "Créer SQL"
            sqlservercheck.Text = "Liste"
            next_button.Text = "Suivant >"
            testbutton.Text = "Tester"
            ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."

            sql_auth_type.Items.Add("Authentification Windows")
            sql_auth_type.Items.Add("Authentification SQL Server")

            sql_auth_type.SelectedIndex = 0

            sqlservernametb.Text = "Nom du serveur SQL:"
            authtypetb.Text = "Type d'authentification:"
            sqlsqluntb.Text = "Nom d'utilisateur SQL:"
            sqlsqlpwdtb.Text = "Mot de passe SQL:"
            sqledmdbnametb.Text = "Base de données GED:"

            Me.Update()

        ElseIf language.languagecb.Text = "Deutsch" Then

            createsql_dbbutton.Text = "Erstellen SQL-Datenbank"
            sqlservercheck.Text = "Liste"
            next_button.Text = "Nächsten >"
            testbutton.Text = "Versuch"
            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."

            sql_auth_type.Items.Add("Windows-Authentifizierung")
            sql_auth_type.Items.Add("SQL Server-Authentifizierung")

            sql_auth_type.SelectedIndex = 0

            sqlservernametb.Text = "SQL-Servername:"
            authtypetb.Text = "Authentifizierungstyp:"
            sqlsqluntb.Text = "SQL-Benutzername:"
            sqlsqlpwdtb.Text = "SQL-Kennwort:"
            sqledmdbnametb.Text = "EDM-Datenbankname:"

            Me.Update()

        ElseIf language.languagecb.Text = "Español" Then

            createsql_dbbutton.Text = "Crear SQL"
            sqlservercheck.Text = "Lista"
            next_button.Text = "Siguiente >"
            testbutton.Text = "Prueba"
            ToolStripStatusLabel1.Text = "Momento no hay la entrada del usuario ..."

            sql_auth_type.Items.Add("Autenticación de Windows")
            sql_auth_type.Items.Add("Autenticación de SQL Server")

            sql_auth_type.SelectedIndex = 0

            sqlservernametb.Text = "Nombre de SQL Server:"
            authtypetb.Text = "Tipo de autenticación:"
            sqlsqluntb.Text = "Nombre de usuario de SQL:"
            sqlsqlpwdtb.Text = "Contraseña de SQL:"
            sqledmdbnametb.Text = "EDM base de datos:"

            Me.Update()

        ElseIf language.languagecb.Text = "Português" Then

            createsql_dbbutton.Text = "Criar SQL"
            sqlservercheck.Text = "Lista"
            next_button.Text = "Próxima >"
            testbutton.Text = "Teste"
            ToolStripStatusLabel1.Text = "À espera de entrada do usuário ..."

            sql_auth_type.Items.Add("Autenticação do Windows")
            sql_auth_type.Items.Add("Autenticação do SQL Server")

            sql_auth_type.SelectedIndex = 0

            sqlservernametb.Text = "nome do SQL Server"
            authtypetb.Text = "Tipo de autenticação"
            sqlsqluntb.Text = "Nome de usuário SQL:"
            sqlsqlpwdtb.Text = "Senha SQL"
            sqledmdbnametb.Text = "banco de dados EDM"

            Me.Update()

        End If

        'If the user has already run the original DbCapture setup program then remember their SQL settings and replay them here
        Try
            ' The key file path is built from the main form's server location text. For example, a
            ' location of D:\Srv gives D:\Srv\templic\dbcapture.key.
            Dim dbcapturekeypresent As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\dbcapture.key")
            If dbcapturekeypresent = True Then
                ' Only SQL Server authentication is copied across. Windows authentication is
                ' already selected above and needs no user name or password.
                If install.sql_auth_type.SelectedIndex = 1 Then
                    ' The index is set before the text is copied because the change handler
                    ' enables the credential boxes for index 1. The index 1 branch does not clear
                    ' the boxes, so the values copied next are kept.
                    sql_auth_type.SelectedIndex = 1
                    ' The user name and password are read directly from the install form's
                    ' controls, so they reflect whatever that form holds at this moment.
                    sql_sql_user.Text = install.sql_sql_user.Text
                    sql_sql_pass.Text = install.sql_sql_pass.Text
                    Me.Update()
                End If
            End If
        Catch ex As Exception
            ' Ignore, in certain cases the dbcapture.key file doesn't exist which is expected
        End Try

        Me.Update()

        ' The final status text is chosen again here because the handler fired by setting
        ' SelectedIndex has replaced the text set in the language branch.
        Dim readytxt As String

        If language.languagecb.Text = "English" Then
            readytxt = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            readytxt = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            readytxt = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            readytxt = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            readytxt = "Aguardando a entrada do usuário ..."
        End If

        ' For French and Spanish this wording differs from the one set in the language branch, and
        ' this is the text the user sees once the form is shown.
        ToolStripStatusLabel1.Text = readytxt

        Me.Update()
    End Sub

    ''' <summary>
    ''' Fills the instance drop-down with the SQL Servers that SMO can discover. It disables the
    ''' group box while it works and either selects the first result or, when nothing is found,
    ''' warns the user and leaves the box open for manual entry.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sqlservercheck.Click

        ' The check only looks for this fixed framework folder on the C: drive. It does not query
        ' the framework that is actually loaded.
        Dim path1 As String = "C:\WINDOWS\Microsoft.NET\Framework\v3.5"
        Dim netpath As Boolean = My.Computer.FileSystem.DirectoryExists(path1)

        ' When the folder is missing, SMO enumeration is never attempted, and the user has to type
        ' the server name.
        If netpath = False Then

            'If .NET 3.5 is NOT present then let the user know the 'check' facility will not work, therefore return to manual entry of the SQL Server Name
            Dim net35error As String

            If language.languagecb.Text = "English" Then
                net35error = "ERROR: Microsoft.NET 3.5 has not been detected on this server." + vbCr + vbCr + "In order to use the 'Check' facility, Microsoft .NET 3.5 or higher must be present. Please enter the SQLSERVERNAME\INSTANCENAME manually and attempt to create the database."
            ElseIf language.languagecb.Text = "Français" Then
                net35error = "ERREUR: Microsoft.NET 3.5 a pas été détecté sur ce serveur " + vbCr + vbCr + " Afin d'utiliser le 'Vérifier' installation, Microsoft NET 3.5 ou supérieur doit être présent. S'il vous plaît entrez le nom du SQLSERVERNAME\INSTANCENAME manuellement et essayer de créer la base de données."
            ElseIf language.languagecb.Text = "Deutsch" Then
                net35error = "ERROR: Microsoft.NET 3,5 hat auf diesem Server nicht erkannt wurde " + vbCr + vbCr + " Um den 'überprüfen' Anlage, Microsoft verwenden NET 3.5 oder höher vorhanden sein muss... Bitte geben Sie die SQLSERVERNAME\INSTANCENAME manuell und versuchen, die Datenbank zu erstellen."
            ElseIf language.languagecb.Text = "Español" Then
                net35error = "ERROR: Microsoft.NET 3.5 no se ha detectado en este servidor " + vbCr + vbCr + " Para utilizar el 'Comprobar' instalación, Microsoft NET 3.5 o superior debe estar presente. Por favor, introduzca el nombre del SQLSERVERNAME\INSTANCENAME manualmente y tratar de crear la base de datos."
            ElseIf language.languagecb.Text = "Português" Then
                net35error = "ERRO: Microsoft.NET 3.5 não foi detectado neste servidor " + vbCr + vbCr + " Para usar o 'Verificar' instalação, a Microsoft NET 3.5 ou superior deve estar presente... Por favor insira o SQLSERVERNAME\INSTANCENAME manualmente e tentar criar o banco de dados."
            End If

            MsgBox(net35error)

            ' Nothing in this form sets the list button enabled again, so it stays off for the
            ' rest of the form's life.
            sqlservercheck.Enabled = False

            'Replay the form fields to be visible
            Me.Update()

        Else

            ' Any exception from the enumeration or the progress updates goes to the outer catch,
            ' which reports the failure and re-enables the group box.
            Try

                'Disable the Group Box to allow progress bar and status text to display as intended
                sqlgb.Enabled = False

                'Replay the form fields to be visible
                Me.Update()

                'Clear any pre-existing instance information from the drop-down box
                sql_instance_name.Items.Clear()

                Dim gathering As String

                If language.languagecb.Text = "English" Then
                    gathering = "Gathering SQL Information, please wait ..."
                ElseIf language.languagecb.Text = "Français" Then
                    gathering = "Collecte d'informations sur SQL, s'il vous plaît patienter ..."
                ElseIf language.languagecb.Text = "Español" Then
                    gathering = "Reunir información del SQL, por favor espere ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    gathering = "Sammeln SQL Information, bitte warten ..."
                ElseIf language.languagecb.Text = "Português" Then
                    gathering = "Coleta de Informações SQL, por favor aguarde ..."
                End If

                ToolStripStatusLabel1.Text = gathering

                ' The progress values 10, 30, 80 and 100 are fixed steps chosen by the code, not
                ' measured progress. The sleeps block the UI thread, so the form does not respond
                ' to input during them.
                ToolStripToolStripProgressBar1.Value = 10

                'Replay the form fields to be visible
                Me.Update()

                'Pause for 1 second
                System.Threading.Thread.Sleep(1000)

                ToolStripToolStripProgressBar1.Value = 30

                'Replay the form fields to be visible
                Me.Update()

                ' Passing False asks SMO to search the network rather than only the local machine.
                ' The call can take several seconds, and the UI thread blocks until it returns.
                Dim loc_datatable As DataTable = SmoApplication.EnumAvailableSqlServers(False)

                ' Each row's Name value, a server name or a server\instance string, is added as it
                ' is, with no filtering of duplicates.
                For Each dr As DataRow In loc_datatable.Rows
                    sql_instance_name.Items.Add(dr("Name"))
                Next

                ToolStripToolStripProgressBar1.Value = 80

                'Replay the form fields to be visible
                Me.Update()

                'Pause for 0.5 a second
                System.Threading.Thread.Sleep(500)

                ToolStripToolStripProgressBar1.Value = 100

                'Replay the form fields to be visible
                Me.Update()

                'Automatically select the first instance name
                Try
                    ' Selecting index 0 of an empty list throws ArgumentOutOfRangeException. The
                    ' exception is swallowed so that the empty case falls through to the warning
                    ' below.
                    sql_instance_name.SelectedIndex = 0
                Catch ex As Exception
                End Try

                'Change progress bar and status text to ready only if an instance name has been detected and can therefore be replayed
                Try

                    'Enable the Group Box again to allow the user to begin entering entries
                    If sql_instance_name.Text.Trim.Length > 0 Then

                        ' Reached only when an instance name was selected or typed. This branch
                        ' resets the status and progress and reopens the group box.
                        Dim readytxt As String

                        If language.languagecb.Text = "English" Then
                            readytxt = "Awaiting user input ..."
                        ElseIf language.languagecb.Text = "Français" Then
                            readytxt = "Attente de saisies utilisateur ..."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            readytxt = "Warten auf Benutzereingaben ..."
                        ElseIf language.languagecb.Text = "Español" Then
                            readytxt = "Esperando datos introducidos por el usuario ..."
                        ElseIf language.languagecb.Text = "Português" Then
                            readytxt = "Aguardando a entrada do usuário ..."
                        End If

                        ToolStripStatusLabel1.Text = readytxt

                        ToolStripToolStripProgressBar1.Value = 0

                        ' The group box is re-enabled here only on the success path. The no-server
                        ' path below re-enables it separately.
                        sqlgb.Enabled = True

                        Me.Update()

                        ' Exit Try leaves the inner Try and skips the no-server warning.
                        Exit Try

                    End If

                    ' The trimmed text is empty here, which happens when the enumeration returned
                    ' no rows. The user then gets a status-bar warning and a message box.
                    If sql_instance_name.Text.Trim.Length = 0 Then

                        'If no SQL Servers were detected, warn the user via the status bar prompt
                        Dim noserverstxt As String

                        If language.languagecb.Text = "English" Then
                            noserverstxt = "WARNING: No SQL Servers accessible by this server"
                        ElseIf language.languagecb.Text = "Français" Then
                            noserverstxt = "AVERTISSEMENT: Pas de serveurs SQL accessibles par ce serveur"
                        ElseIf language.languagecb.Text = "Español" Then
                            noserverstxt = "ADVERTENCIA: No hay servidores SQL accesibles por este servidor"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            noserverstxt = "WARNUNG: Keine SQL Server zugänglich von diesem Server"
                        ElseIf language.languagecb.Text = "Português" Then
                            noserverstxt = "ATENÇÃO: Não há nenhum servidor SQL acessíveis por este servidor"
                        End If

                        ToolStripStatusLabel1.Text = noserverstxt

                        ' The progress bar goes back to 0 so it does not show 100 next to a
                        ' warning.
                        ToolStripToolStripProgressBar1.Value = 0

                        Me.Update()

                        Dim nosqlwarn As String

                        If language.languagecb.Text = "English" Then
                            nosqlwarn = "WARNING: The installer has been unable to locate any SQL Servers accessible by this machine." + vbCr + vbCr + "If however you are aware of a restriction in it's discovery or are certain it exists, enter its address in the 'SQL Server Name' drop down box and attempt to create the database." + vbCr
                        ElseIf language.languagecb.Text = "Français" Then
                            nosqlwarn = "AVERTISSEMENT: Le programme d'installation n'a pas pu localiser les serveurs SQL accessibles par cette machine " + vbCr + vbCr + " Si, toutefois, vous êtes au courant d'une restriction à sa découverte ou êtes certain qu'il existe, entrez son adresse dans le champ Nom 'Nom du serveur SQL' de liste déroulante et tenter de créer la base de données." + vbCr
                        ElseIf language.languagecb.Text = "Español" Then
                            nosqlwarn = "ADVERTENCIA: El programa de instalación no ha podido localizar ningún servidor SQL accesibles por esta máquina " + vbCr + vbCr + "Sin embargo, si usted sabe de una restricción en su descubrimiento o la certeza de que existe, escriba su dirección en el nombre del 'Nombre de SQL Server' cuadro desplegable y tratar de crear la base de datos." + vbCr
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            nosqlwarn = "WARNUNG: Das Installationsprogramm nicht gelungen ist, alle SQL-Server zugänglich von diesem Gerät finden " + vbCr + vbCr + "Wenn Sie sich jedoch bewusst eine Einschränkung in ihrer Entdeckung oder sind sicher, dass es existiert, geben Sie die Adresse in das 'SQL-Servername' Drop-Down-Box und versuchen, die Datenbank zu erstellen." + vbCr
                        ElseIf language.languagecb.Text = "Português" Then
                            nosqlwarn = "ATENÇÃO: O programa de instalação não conseguiu localizar nenhum servidor SQL acessível por esta máquina " + vbCr + vbCr + "No entanto, se você souber de uma restrição na sua descoberta ou tiver certeza de que ele existe, digite o seu endereço na caixa suspensa 'Nome do SQL Server' e tente criar o banco de dados." + vbCr
                        End If

                        MsgBox(nosqlwarn)

                        ' The group box is reopened even with an empty list so that a server
                        ' address can be typed in manually.
                        sqlgb.Enabled = True

                        Dim readytxt As String

                        If language.languagecb.Text = "English" Then
                            readytxt = "Awaiting user input ..."
                        ElseIf language.languagecb.Text = "Français" Then
                            readytxt = "Attente de saisies utilisateur ..."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            readytxt = "Warten auf Benutzereingaben ..."
                        ElseIf language.languagecb.Text = "Español" Then
                            readytxt = "Esperando datos introducidos por el usuario ..."
                        ElseIf language.languagecb.Text = "Português" Then
                            readytxt = "Aguardando a entrada do usuário ..."
                        End If

                        ToolStripStatusLabel1.Text = readytxt

                        Me.Update()

                    End If

                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' Reached when the enumeration itself throws. The user is told to enter the server
                ' name by hand and the group box is reopened.
                Dim error1 As String

                If language.languagecb.Text = "English" Then
                    error1 = "ERROR: Unable to run the check for SQL Servers. Please enter the Server name manually in the 'SQL Server Name' drop down."
                ElseIf language.languagecb.Text = "Français" Then
                    error1 = "ERREUR: Impossible d'exécuter la vérification pour les serveurs SQL. S'il vous plaît entrez le nom du serveur manuellement la chute de l''Nom du serveur SQL' vers le bas."
                ElseIf language.languagecb.Text = "Español" Then
                    error1 = "ERROR: No se puede ejecutar la comprobación de los servidores SQL. Por favor, introduzca el nombre del servidor de forma manual en el menú 'Nombre de SQL Server' abajo."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    error1 = "ERROR: Kann die Überprüfung von SQL Server ausgeführt werden. Bitte geben Sie den Server-Namen manuell in das 'SQL Server Name' Drop-Down."
                ElseIf language.languagecb.Text = "Português" Then
                    error1 = "ERRO: Não é possível executar a verificação para servidores SQL. Por favor insira o nome do servidor manualmente em queda 'Nom do SQL Server' para baixo."
                End If

                MsgBox(error1)
                sqlgb.Enabled = True
                Me.Update()

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Keeps the credential fields in step with the authentication mode. Index 0 disables and
    ''' empties them, index 1 enables them, and any other index, such as -1 with no selection,
    ''' changes nothing.
    ''' </summary>
    Private Sub sql_auth_type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sql_auth_type.SelectedIndexChanged

        'If the user has selected Windows Authentication
        'disable the appropriate fields and set the status prompt accordingly
        If sql_auth_type.SelectedIndex = 0 Then

            Dim authtypetxt As String

            If language.languagecb.Text = "English" Then
                authtypetxt = "Windows Authentication selected"
            ElseIf language.languagecb.Text = "Français" Then
                authtypetxt = "L'authentification Windows sélectionné"
            ElseIf language.languagecb.Text = "Español" Then
                authtypetxt = "Autenticación de Windows seleccionado"
            ElseIf language.languagecb.Text = "Deutsch" Then
                authtypetxt = "Windows-Authentifizierung ausgewählt"
            ElseIf language.languagecb.Text = "Português" Then
                authtypetxt = "Autenticação do Windows selecionada"
            End If

            ' The caption labels are disabled along with the text boxes so that the whole
            ' credential row appears greyed out.
            sqlsqluntb.Enabled = False
            sqlsqlpwdtb.Enabled = False
            sql_sql_user.Enabled = False
            sql_sql_pass.Enabled = False

            ' Clearing the boxes means that switching from SQL Server to Windows authentication
            ' and back loses the typed user name and password.
            sql_sql_user.Text = ""
            sql_sql_pass.Text = ""

            ToolStripStatusLabel1.Text = authtypetxt
            Me.Update()

            'If the user has SQL Authentication selected, then enable the form fields to accept entries
        ElseIf sql_auth_type.SelectedIndex = 1 Then

            Dim authtypetxt As String

            If language.languagecb.Text = "English" Then
                authtypetxt = "Database Authentication selected"
            ElseIf language.languagecb.Text = "Français" Then
                authtypetxt = "L'authentification de base de données sélectionnée"
            ElseIf language.languagecb.Text = "Español" Then
                authtypetxt = "Autenticación de base de datos seleccionada"
            ElseIf language.languagecb.Text = "Deutsch" Then
                authtypetxt = "Database Authentication ausgewählt"
            ElseIf language.languagecb.Text = "Português" Then
                authtypetxt = "Autenticação de banco de dados selecionado"
            End If

            ' Enabling the boxes does not restore text that an earlier switch to index 0 removed.
            sqlsqluntb.Enabled = True
            sqlsqlpwdtb.Enabled = True
            sql_sql_user.Enabled = True
            sql_sql_pass.Enabled = True

            ToolStripStatusLabel1.Text = authtypetxt
            Me.Update()

        End If

    End Sub

    ''' <summary>
    ''' Creates the database on the chosen server with the chosen authentication. On success it
    ''' writes four registry values, locks the group box, sets sqlfinished to "1" and enables Next.
    ''' Any exception shows an error and reopens the group box so the user can retry.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createsql_dbbutton.Click

        'Disable the Group Box to allow progress bar and status text to display as intended
        sqlgb.Enabled = False
        'Replay the form fields to be visible
        Me.Update()


        'Attempt creating the Database with the user-entry detail

        Try

            Dim createdbaseTxt As String
            Dim built As String
            Dim created As String
            Dim sSQL As String
            Dim cn As SqlConnection
            Dim cmd As SqlCommand
            Dim sqlconstring As String = vbNullString

            ' Both branches do the same work and differ only in how the connection string is
            ' built.
            If sql_auth_type.SelectedIndex = 0 Then

                If language.languagecb.Text = "English" Then
                    createdbaseTxt = "Creating " + ocr_sql_database.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Français" Then
                    createdbaseTxt = "Création " + ocr_sql_database.Text + " Base de données SQL"
                ElseIf language.languagecb.Text = "Español" Then
                    createdbaseTxt = "Creación de " + ocr_sql_database.Text + " Base de datos SQL"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    createdbaseTxt = "Erstellen " + ocr_sql_database.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Português" Then
                    createdbaseTxt = "Criando " + ocr_sql_database.Text + " Banco de Dados SQL"
                End If

                ToolStripStatusLabel1.Text = createdbaseTxt

                ToolStripToolStripProgressBar1.Value = 40

                'Replay the form fields to be visible
                Me.Update()

                System.Threading.Thread.Sleep(1500)

                ' An empty Database value connects to the login's default database.
                ' Trusted_Connection uses the Windows account the installer runs under.
                sqlconstring = "Server=" & sql_instance_name.Text & ";Database=;Trusted_Connection = Yes"

                cn = New SqlConnection(sqlconstring)
                ' The Using block disposes the connection, which also closes it, whether CREATE
                ' DATABASE succeeds or throws.
                Using cn
                    cn.Open()
                    cmd = cn.CreateCommand

                    ' The name is quoted in brackets with each ] doubled so that it stays one
                    ' identifier. For example, a]b becomes [a]]b].
                    sSQL = "CREATE DATABASE [" + ocr_sql_database.Text.Replace("]", "]]") + "]"

                    cmd.CommandText = sSQL
                    cmd.ExecuteNonQuery()
                End Using

            ElseIf sql_auth_type.SelectedIndex = 1 Then

                If language.languagecb.Text = "English" Then
                    createdbaseTxt = "Creating " + ocr_sql_database.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Français" Then
                    createdbaseTxt = "Création " + ocr_sql_database.Text + " Base de données SQL"
                ElseIf language.languagecb.Text = "Español" Then
                    createdbaseTxt = "Creación de " + ocr_sql_database.Text + " Base de datos SQL"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    createdbaseTxt = "Erstellen " + ocr_sql_database.Text + " SQL Database"
                ElseIf language.languagecb.Text = "Português" Then
                    createdbaseTxt = "Criando " + ocr_sql_database.Text + " Banco de Dados SQL"
                End If

                ToolStripStatusLabel1.Text = createdbaseTxt

                ToolStripToolStripProgressBar1.Value = 40

                'Replay the form fields to be visible
                Me.Update()

                System.Threading.Thread.Sleep(1500)

                ' The builder quotes each value as needed, so a password that contains a
                ' semicolon, such as p;w, stays a single Password entry in the connection string.
                sqlconstring = (New SqlConnectionStringBuilder With {.DataSource = sql_instance_name.Text, .UserID = sql_sql_user.Text, .Password = sql_sql_pass.Text}).ConnectionString

                cn = New SqlConnection(sqlconstring)
                Using cn
                    cn.Open()
                    cmd = cn.CreateCommand

                    sSQL = "CREATE DATABASE [" + ocr_sql_database.Text.Replace("]", "]]") + "]"

                    cmd.CommandText = sSQL
                    cmd.ExecuteNonQuery()
                End Using

            End If

            ' The success text is prepared here but shown only after the registry writes below
            ' have completed.
            If language.languagecb.Text = "English" Then
                built = ocr_sql_database.Text & " SQL database created, click Next >"
            ElseIf language.languagecb.Text = "Français" Then
                built = ocr_sql_database.Text & " Base de données SQL créé, cliquez sur Suivant >"
            ElseIf language.languagecb.Text = "Español" Then
                built = ocr_sql_database.Text & " Base de datos de SQL creada, haga clic en Siguiente >"
            ElseIf language.languagecb.Text = "Deutsch" Then
                built = ocr_sql_database.Text & " SQL-Datenbank erstellt, klicken Sie auf Nächsten >"
            ElseIf language.languagecb.Text = "Português" Then
                built = ocr_sql_database.Text & " Banco de dados SQL criado, clique em Próxima >"
            End If

            'While the Database Setup is on the focus, change the Next button to focus
            next_button.Focus()

            'Write the Registry with the SQL Connection strings supplied above
            Try
                ' Writes the same four values under one HKEY_LOCAL_MACHINE key in both modes: a
                ' server-level .NET string, a .NET string with the database, an OLE DB string for
                ' COM callers, and the bare database name. CreateSubKey opens the key if it
                ' already exists.
                If sql_auth_type.SelectedIndex = 1 Then

                    Dim regkey As RegistryKey
                    Dim regSubKey As RegistryKey

                    ' Writing under HKEY_LOCAL_MACHINE normally needs administrative rights.
                    ' Without them, SetValue or CreateSubKey throws, and the catch below passes
                    ' the exception on.
                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    ' The root string has no Database entry, so a connection made with it lands in
                    ' the login's default database.
                    regSubKey.SetValue(".NETConnectionRoot", "Server=" & sql_instance_name.Text & ";User ID=" & sql_sql_user.Text & ";Password=" & sql_sql_pass.Text & "")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    regSubKey.SetValue(".NETConnectionToDatabase", "Server=" & sql_instance_name.Text & ";Database=" & ocr_sql_database.Text & ";User ID=" & sql_sql_user.Text & ";Password=" & sql_sql_pass.Text & "")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    ' Provider=SQLOLEDB makes this string usable by OLE DB/ADO consumers rather
                    ' than SqlClient.
                    regSubKey.SetValue("COMConnectionToDatabase", "Provider=SQLOLEDB;Data Source=" & sql_instance_name.Text & ";Database=" & ocr_sql_database.Text & ";User ID=" & sql_sql_user.Text & ";Password=" & sql_sql_pass.Text & "")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    regSubKey.SetValue("DatabaseName", ocr_sql_database.Text)

                ElseIf sql_auth_type.SelectedIndex = 0 Then

                    Dim regkey As RegistryKey
                    Dim regSubKey As RegistryKey

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    ' Integrated Security=SSPI is the Windows-authentication setting that both
                    ' SqlClient and the OLE DB provider accept, and it matches the trusted
                    ' connection used to create the database.
                    regSubKey.SetValue(".NETConnectionRoot", "Server=" & sql_instance_name.Text & ";Integrated Security=SSPI")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    regSubKey.SetValue(".NETConnectionToDatabase", "Server=" & sql_instance_name.Text & ";Database=" & ocr_sql_database.Text & ";Integrated Security=SSPI")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    regSubKey.SetValue("COMConnectionToDatabase", "Provider=SQLOLEDB;Data Source=" & sql_instance_name.Text & ";Database=" & ocr_sql_database.Text & ";Integrated Security=SSPI")

                    regkey = Registry.LocalMachine
                    regSubKey = regkey.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Database")
                    regSubKey.SetValue("DatabaseName", ocr_sql_database.Text)

                End If
            Catch ex As Exception
                ' Rethrowing sends a registry failure to the outer catch. It is then reported in
                ' the same way as a failed CREATE DATABASE, and setup is not marked finished.
                Throw
            End Try

            ToolStripStatusLabel1.Text = built
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()

            ' The group box stays disabled after success so that the server, mode and name cannot
            ' be changed from what was just written to the registry.
            sqlgb.Enabled = False
            Me.Update()

            If language.languagecb.Text = "English" Then
                created = "SQL Setup - Completed"
            ElseIf language.languagecb.Text = "Français" Then
                created = "D'installation de SQL - Complété"
            ElseIf language.languagecb.Text = "Español" Then
                created = "Instalación de SQL - Completo"
            ElseIf language.languagecb.Text = "Deutsch" Then
                created = "SQL-Setup - Abgeschlossene"
            ElseIf language.languagecb.Text = "Português" Then
                created = "SQL Setup - Concluído"
            End If

            ' The group box caption is replaced with the completion text as a visible sign that
            ' this step is done.
            sqlgb.Text = created
            Me.Update()

            ' FormClosing reads this flag. Any non-empty value lets the form close without the
            ' unfinished-setup prompt.
            sqlfinished.Text = "1"
            Me.Update()

            ' In this form the Next button is enabled only here, after the database and the
            ' registry values are both in place.
            next_button.Enabled = True

        Catch ex As Exception

            Dim well As String
            Dim dbasetext As String
            Dim errormessage As String

            ' Any failure from opening the connection, from CREATE DATABASE or from writing the
            ' registry ends here. Setup is not marked finished and the group box is re-enabled so
            ' the details can be corrected and retried.
            If language.languagecb.Text = "English" Then
                dbasetext = "ERROR: Failed to create " + ocr_sql_database.Text + " SQL database"
                errormessage = "ERROR: An attempt to create the SQL database " + ocr_sql_database.Text + " has failed." + vbCr + vbCr + "Please ensure you have entered the details correctly and try again." + vbCr
                well = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                dbasetext = "ERREUR: Impossible de créer " + ocr_sql_database.Text + " base de données SQL"
                errormessage = "ERREUR: Une tentative pour créer la base de données SQL " + ocr_sql_database.Text + " a échoué." + vbCr + vbCr + "S'il vous plaît vous assurer que vous avez entré les informations correctement et essayez à nouveau." + vbCr
                well = "En attente de l'entrée d'utilisateur ..."
            ElseIf language.languagecb.Text = "Español" Then
                dbasetext = "ERROR: No se pudo crear " + ocr_sql_database.Text + " base de datos SQL"
                errormessage = "ERROR:. Un intento de crear la base de datos SQL " + ocr_sql_database.Text + " ha fracasado." + vbCr + vbCr + "Por favor, asegúrese de haber introducido los datos correctamente y vuelve a intentarlo." + vbCr
                well = "Momento no hay la entrada del usuario ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                dbasetext = "ERROR: Failed to " + ocr_sql_database.Text + " SQL-Datenbank erstellen"
                errormessage = "ERROR: Ein Versuch, die SQL-Datenbank zu erstellen " + ocr_sql_database.Text + " ist fehlgeschlagen." + vbCr + vbCr + "Bitte vergewissern Sie sich die Details korrekt eingegeben und versuchen Sie es erneut." + vbCr
                well = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Português" Then
                dbasetext = "ERRO: Falha ao criar " + ocr_sql_database.Text + "banco de dados SQL"
                errormessage = "ERRO: Uma tentativa de criar o banco de dados SQL " + ocr_sql_database.Text + " falhou." + vbCr + vbCr + "Por favor, certifique-se de ter introduzido os detalhes corretamente e tente novamente." + vbCr
                well = "Aguardando a entrada do usuário ..."
            End If

            ' The failure text stays in the status bar while the modal message box is open. After
            ' the box is dismissed, it is replaced by the ready text and the progress bar is
            ' reset.
            ToolStripStatusLabel1.Text = dbasetext

            Me.Update()

            MsgBox(errormessage)

            ToolStripStatusLabel1.Text = well
            ToolStripToolStripProgressBar1.Value = 0
            Me.Update()

            sqlgb.Enabled = True
            Me.Update()
        End Try

    End Sub

    ''' <summary>
    ''' Prompts before closing only while setup is unfinished. Once sqlfinished holds a value, the
    ''' form closes silently, which is what happens when the user clicks Next.
    ''' </summary>
    Private Sub dbasql_alternativeb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim exitTitle As String
        Dim exitTxt As String
        Dim shortTxt As String

        ' An empty sqlfinished means the create step has not succeeded during this form's life.
        If sqlfinished.Text = "" Then

            If language.languagecb.Text = "English" Then
                shortTxt = "You have not completed the SQL setup."
                exitTxt = "If you close this window before completing the Database Setup, the PIA module will fail to initialise. Allow the installation to complete and when finished, consult the FAQ document for details." + vbCr
                exitTitle = "Are you sure you want to do exit?"
            ElseIf language.languagecb.Text = "Français" Then
                shortTxt = "Vous n'avez pas terminé l'installation de SQL."
                exitTxt = "Si vous fermez cette fenêtre avant de terminer la configuration, le module PIA ne parviendra pas à initialiser. Pour terminer l'installation consultez le document FAQ pour plus de détails." + vbCr
                exitTitle = "Etes-vous sûr que vous voulez faire sortir?"
            ElseIf language.languagecb.Text = "Español" Then
                shortTxt = "No ha completado la configuración de SQL."
                exitTxt = "Si cierra esta ventana antes de completar la configuración, el módulo PIA no podrá inicializar. Para completar la instalación consulte el documento de preguntas frecuentes para obtener más información." + vbCr
                exitTitle = "¿Seguro que quieres hacer la salida?"
            ElseIf language.languagecb.Text = "Deutsch" Then
                shortTxt = "Sie haben nicht das SQL Setup abgeschlossen ist."
                exitTxt = "Wenn Sie dieses Fenster schließen, bevor Sie die Datenbank-Setup wird die PIA-Modul nicht zu initialisieren. Lassen Sie die Installation abgeschlossen ist und wenn Sie fertig sind, finden Sie in der FAQ-Dokument für weitere Details." + vbCr
                exitTitle = "Sind Sie sicher, dass Sie Ausgang zu tun?"
            ElseIf language.languagecb.Text = "Português" Then
                shortTxt = "Você não completou a instalação do SQL."
                exitTxt = "Se você fechar esta janela antes de completar a configuração de banco de dados, o módulo PIA irá falhar para inicializar. Permitir que a instalação seja concluída e, quando terminar, consulte o documento de FAQ para mais detalhes." + vbCr
                exitTitle = "Tem certeza de que quer fazer de saída?"
            End If

            ' The dialog combines the short and long texts in its body and shows exitTitle in the
            ' caption, with Yes and No buttons.
            Dim response As MsgBoxResult = MsgBox(shortTxt + vbCr + vbCr + exitTxt + vbCr, MsgBoxStyle.Question + MsgBoxStyle.YesNo, exitTitle)
            If response = MsgBoxResult.Yes Then
                ' Yes disposes the form from within the closing event. No closing is cancelled in
                ' this case.
                Me.Dispose()
            ElseIf response = MsgBoxResult.No Then
                ' No cancels the close and leaves the form open in its current state.
                e.Cancel = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Closes the form, which raises FormClosing and therefore the unfinished-setup prompt.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks that the chosen server accepts a login with the current settings. It locks the inputs
    ''' while the check runs, enables the create button only when the connection opens, and then
    ''' re-enables the inputs.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles testbutton.Click

        'Update the form to display as the threads progresses
        Me.Update()

        'Disable all form fields while the connection test runs
        sql_instance_name.Enabled = False
        ' The create and list buttons are disabled along with the inputs so that neither can run
        ' while the test is in progress.
        sql_auth_type.Enabled = False
        sql_sql_user.Enabled = False
        sql_sql_pass.Enabled = False
        ocr_sql_database.Enabled = False
        createsql_dbbutton.Enabled = False
        sqlservercheck.Enabled = False
        testbutton.Enabled = False

        'Update the form to display as the threads progresses
        Me.Update()

        Try

            ' The index picks the connection style, as in the create handler, so a test and the
            ' create step that follows use the same kind of login.
            If sql_auth_type.SelectedIndex = 0 Then

                Dim testsconnectiontxt As String

                If language.languagecb.Text = "English" Then
                    testsconnectiontxt = "Checking Database Setup ..."
                ElseIf language.languagecb.Text = "Français" Then
                    testsconnectiontxt = "Vérification de l'installation de base de données ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    testsconnectiontxt = "Überprüfen Datenbank Setup ..."
                ElseIf language.languagecb.Text = "Español" Then
                    testsconnectiontxt = "Comprobación de configuración de base de datos ..."
                ElseIf language.languagecb.Text = "Português" Then
                    testsconnectiontxt = "Verificação de configuração de banco de dados ..."
                End If
                ToolStripStatusLabel1.Text = testsconnectiontxt

                'Update the form to display as the threads progresses
                Me.Update()

                ' This sleep only keeps the status text visible before the connection attempt. The
                ' UI thread does nothing else during it.
                System.Threading.Thread.Sleep(1500)

                Dim sqlconstring As String = vbNullString

                ' The string has no Database entry, so the test proves only that the server is
                ' reachable and the Windows login is accepted. It does not check the database
                ' name.
                sqlconstring = "Server=" & sql_instance_name.Text & ";Trusted_Connection = Yes"

                Dim testcnconnect = New SqlConnection(sqlconstring)

                ' If the server cannot be reached or the login is refused, Open throws and control
                ' goes to the catch, which leaves the create button disabled.
                testcnconnect.Open()

                Dim testsqlcean As String

                If language.languagecb.Text = "English" Then
                    testsqlcean = "Test successful, click 'Create SQL Database'"
                ElseIf language.languagecb.Text = "Français" Then
                    testsqlcean = "Test réussi, cliquez sur 'Créer SQL'"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    testsqlcean = "Test erfolgreich, klicken Sie auf 'Erstellen SQL-Datenbank'"
                ElseIf language.languagecb.Text = "Español" Then
                    testsqlcean = "Pon a prueba con éxito, haga clic en 'Crear SQL'"
                ElseIf language.languagecb.Text = "Português" Then
                    testsqlcean = "Teste bem sucedido, clique em 'Criar SQL'"
                End If
                ToolStripStatusLabel1.Text = testsqlcean

                'Update the form to display as the threads progresses
                Me.Update()

                ' The connection is closed explicitly because it is not wrapped in a Using block.
                testcnconnect.Close()

                ' A successful test is what enables the create button in this form.
                createsql_dbbutton.Enabled = True
                Me.Update()
                ' Exit Try skips the SQL Server authentication branch, and control continues to
                ' the re-enabling code after End Try.
                Exit Try

            ElseIf sql_auth_type.SelectedIndex = 1 Then

                Dim testsconnectiontxt As String

                If language.languagecb.Text = "English" Then
                    testsconnectiontxt = "Checking Database Setup ..."
                ElseIf language.languagecb.Text = "Français" Then
                    testsconnectiontxt = "Vérification de l'installation de base de données ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    testsconnectiontxt = "Überprüfen Datenbank Setup ..."
                ElseIf language.languagecb.Text = "Español" Then
                    testsconnectiontxt = "Comprobación de configuración de base de datos ..."
                ElseIf language.languagecb.Text = "Português" Then
                    testsconnectiontxt = "Verificação de configuração de banco de dados ..."
                End If

                ToolStripStatusLabel1.Text = testsconnectiontxt

                'Update the form to display as the threads progresses
                Me.Update()

                System.Threading.Thread.Sleep(1500)

                Dim sqlconstring As String = vbNullString

                ' The connection string is built with the same builder settings that the create
                ' handler uses for this mode, so a test that passes matches the login used for
                ' creation.
                sqlconstring = (New SqlConnectionStringBuilder With {.DataSource = sql_instance_name.Text, .UserID = sql_sql_user.Text, .Password = sql_sql_pass.Text}).ConnectionString

                Dim testcnconnect = New SqlConnection(sqlconstring)

                testcnconnect.Open()

                Dim testsqlcean As String

                If language.languagecb.Text = "English" Then
                    testsqlcean = "Test successful, click 'Create SQL Database'"
                ElseIf language.languagecb.Text = "Français" Then
                    testsqlcean = "Test réussi, cliquez sur 'Créer SQL'"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    testsqlcean = "Test erfolgreich, klicken 'Erstellen SQL-Datenbank'"
                ElseIf language.languagecb.Text = "Español" Then
                    testsqlcean = "Pon a prueba con éxito, haga clic en 'Crear SQL'"
                ElseIf language.languagecb.Text = "Português" Then
                    testsqlcean = "Teste bem sucedido, clique em 'Criar SQL'"
                End If
                ToolStripStatusLabel1.Text = testsqlcean

                'Update the form to display as the threads progresses
                Me.Update()

                testcnconnect.Close()

                ' The create button stays enabled only after a test that succeeded.
                createsql_dbbutton.Enabled = True
                Me.Update()

            End If

        Catch ex As Exception

            ' A failed test changes only the status text. No message box is shown, and the create
            ' button keeps the disabled state set at the start.
            Dim sqlfailedtxt As String

            If language.languagecb.Text = "English" Then
                sqlfailedtxt = "Database Setup test failed, please try again."
            ElseIf language.languagecb.Text = "Français" Then
                sqlfailedtxt = "Test de configuration de base de données a échoué, veuillez réessayer."
            ElseIf language.languagecb.Text = "Deutsch" Then
                sqlfailedtxt = "Datenbank-Setup ist fehlgeschlagen, bitte versuchen Sie es erneut."
            ElseIf language.languagecb.Text = "Español" Then
                sqlfailedtxt = "Prueba de configuración de base de datos ha fallado, por favor intente de nuevo."
            ElseIf language.languagecb.Text = "Português" Then
                sqlfailedtxt = "Teste de configuração de banco de dados falhou, por favor tente novamente."
            End If

            ToolStripStatusLabel1.Text = sqlfailedtxt

            'Update the form to display as the threads progresses
            Me.Update()
        End Try

        'Update the form to display as the threads progresses
        Me.Update()

        'Re-enable all form fields
        sql_instance_name.Enabled = True
        ' Only these controls are re-enabled. The create button keeps whatever state the test set,
        ' and the list button is left disabled.
        sql_auth_type.Enabled = True
        testbutton.Enabled = True
        ocr_sql_database.Enabled = True

        ' The credential boxes are re-enabled only for SQL Server authentication, which matches
        ' what the change handler does for index 0.
        If sql_auth_type.SelectedIndex = 0 Then
        Else
            sql_sql_user.Enabled = True
            sql_sql_pass.Enabled = True
        End If

        'Update the form to display as the threads progresses
        Me.Update()

    End Sub

    ''' <summary>
    ''' The button is enabled only after a successful create, which has set sqlfinished, so this
    ''' Close passes through FormClosing without a prompt.
    ''' </summary>
    Private Sub next_button_Click(sender As System.Object, e As System.EventArgs) Handles next_button.Click
        Me.Close()
    End Sub

End Class
