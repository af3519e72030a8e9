' Handles the database page of an installer form. A discovery button lists SQL Server instances on
' the network in the instance combo box. A database-type button prepares the page either for
' manual entry or for a server name read from a solution XML file. An authentication handler turns
' the SQL login fields on or off, and two next buttons move the sub-tab control forward. Each
' status text is picked from five hard-coded languages by comparing the language form's combo box
' text, written to the status strip label, and followed by Me.Update so it paints while the UI
' thread is busy.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Xml
Imports System.ServiceProcess
Imports SkinSoft.VisualStyler

Partial Public Class install
    Inherits System.Windows.Forms.Form

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbcheckbutton.Click
        ' Discovery runs only when this fixed .NET 3.5 folder exists. Otherwise the user is only
        ' told to type the instance name, and no control changes state.
        Dim frameworkexists As Boolean = My.Computer.FileSystem.DirectoryExists("C:\WINDOWS\Microsoft.NET\Framework\v3.5")
        Dim errormessage As String
        Dim processingmessage As String
        ' The DataTable and row hold the SMO enumeration result, and each row's "Name" column
        ' becomes one combo box item.
        Dim TBL As DataTable
        Dim sql_instance_name_line As System.Data.DataRow
        Dim waiting_on_user As String
        Dim alldone As String
        Dim alldonever2 As String
        Dim alldonever3 As String
        If frameworkexists = False Then
            ' The language is matched against exact display strings, so the combo text must read
            ' exactly "English", "Français", "Deutsch", "Español" or "Português" for a message to
            ' be chosen.
            If language.languagecb.Text = "English" Then
                errormessage = "ERROR: Microsoft.NET 3.5 has not been detected on this server." & Chr(13) & Chr(13) & "In order to use the 'Check' facility, Microsoft .NET 3.5 or higher must be present. Please enter the SQLSERVERNAME\INSTANCENAME manually and attempt to create the database."
            ElseIf language.languagecb.Text = "Français" Then
                errormessage = "ERREUR: Microsoft.NET 3.5 a pas été détecté sur ce serveur." & Chr(13) & Chr(13) & "Afin d'utiliser le 'Vérifier' installation, Microsoft NET 3.5 ou supérieur doit être présent. S'il vous plaît entrez le nom du SQLSERVERNAME\INSTANCENAME manuellement et essayer de créer la base de données."
            ElseIf language.languagecb.Text = "Deutsch" Then
                errormessage = "ERROR: Microsoft.NET 3,5 hat auf diesem Server nicht erkannt wurde." & Chr(13) & Chr(13) & "Um den 'überprüfen' Anlage, Microsoft verwenden NET 3.5 oder höher vorhanden sein muss... Bitte geben Sie die SQLSERVERNAME\INSTANCENAME manuell und versuchen, die Datenbank zu erstellen."
            ElseIf language.languagecb.Text = "Español" Then
                errormessage = "ERROR: Microsoft.NET 3.5 no se ha detectado en este servidor." & Chr(13) & Chr(13) & "Para utilizar el 'Comprobar' instalación, Microsoft NET 3.5 o superior debe estar presente. Por favor, introduzca el nombre del SQLSERVERNAME\INSTANCENAME manualmente y tratar de crear la base de datos."
            ElseIf language.languagecb.Text = "Português" Then
                errormessage = "ERRO: Microsoft.NET 3.5 não foi detectado neste servidor." & Chr(13) & Chr(13) & "Para usar o 'verificar' instalação, a Microsoft NET 3.5 ou superior deve estar presente... Por favor insira o SQLSERVERNAME\INSTANCENAME manualmente e tentar criar o banco de dados."
            End If
            MsgBox(errormessage)
            Me.Update()
        Else
            ' An exception anywhere in this block, mainly from the SMO enumeration, goes to the
            ' outer Catch. That Catch shows a localized error and unlocks the manual entry fields.
            Try
                Me.Update()
                ' Every input on the page is locked before the blocking enumeration, so instance,
                ' credentials and database type can't change mid-check. Only some controls are
                ' unlocked again, and which ones depends on the outcome path below.
                dbcheckbutton.Enabled = False
                sql_instance_name.Enabled = False
                sql_auth_type.Enabled = False
                sql_sql_user.Enabled = False
                sql_sql_pass.Enabled = False
                databasename.Enabled = False
                database_testconnection.Enabled = False
                database_closebutton.Enabled = False
                dbtypebutton.Enabled = False
                dbtype.Enabled = False
                Me.Update()
                ' Old results are cleared so a repeated check does not add duplicate server names.
                sql_instance_name.Items.Clear()
                If language.languagecb.Text = "English" Then
                    processingmessage = "Gathering SQL Information, please wait ..."
                ElseIf language.languagecb.Text = "Français" Then
                    processingmessage = "Collecte d'informations sur SQL, s'il vous plaît patienter ..."
                ElseIf language.languagecb.Text = "Español" Then
                    processingmessage = "Reunir información del SQL, por favor espere ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    processingmessage = "Sammeln SQL Information, bitte warten ..."
                ElseIf language.languagecb.Text = "Português" Then
                    processingmessage = "Coleta de Informações SQL, por favor aguarde ..."
                End If
                ToolStripStatusLabel1.Text = processingmessage
                ' The progress values 10, 30, 80 and 100 are fixed steps around sleeps, not
                ' measured progress. Each Me.Update forces a repaint because no messages are
                ' pumped during this handler.
                ToolStripToolStripProgressBar1.Value = 10
                Me.Update()
                System.Threading.Thread.Sleep(1000)
                ToolStripToolStripProgressBar1.Value = 30
                Me.Update()
                ' Passing False asks SMO for instances visible on the network, not only local
                ' ones. Each returned row's "Name" (server or server\instance) is added in the
                ' order SMO returns it.
                TBL = Microsoft.SqlServer.Management.Smo.SmoApplication.EnumAvailableSqlServers(False)
                For Each sql_instance_name_line In TBL.Rows
                    sql_instance_name.Items.Add(sql_instance_name_line.Item("Name"))
                Next
                ToolStripToolStripProgressBar1.Value = 80
                Me.Update()
                System.Threading.Thread.Sleep(500)
                ToolStripToolStripProgressBar1.Value = 100
                Me.Update()
                Try
                    ' Setting index 0 throws when the list is empty, and the empty Catch swallows
                    ' it. The combo text then stays blank, which is what the next test uses to
                    ' detect that nothing was found.
                    sql_instance_name.SelectedIndex = 0
                Catch ex As Exception
                End Try
                Try
                    ' The combo text is tested instead of the item count. With one or more items,
                    ' index 0 is selected, so the text is non-empty and the success path runs.
                    If sql_instance_name.Text.Trim.Length > 0 Then
                        If language.languagecb.Text = "English" Then
                            waiting_on_user = "Awaiting user input ..."
                        ElseIf language.languagecb.Text = "Français" Then
                            waiting_on_user = "En attente de saisie de l'utilisateur ..."
                        ElseIf language.languagecb.Text = "Español" Then
                            waiting_on_user = "En espera de la entrada del usuario ..."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            waiting_on_user = "Warten auf Benutzereingaben ..."
                        ElseIf language.languagecb.Text = "Português" Then
                            waiting_on_user = "Aguardando a entrada do usuário ..."
                        End If
                        ToolStripStatusLabel1.Text = waiting_on_user
                        ToolStripToolStripProgressBar1.Value = 0
                        Me.Update()
                        ' The discovery button stays disabled after a successful check. Only the
                        ' database-type button with type 0 turns it back on.
                        dbcheckbutton.Enabled = False
                        sql_instance_name.Enabled = True
                        sql_auth_type.Enabled = True
                        sql_sql_user.Enabled = True
                        sql_sql_pass.Enabled = True
                        databasename.Enabled = True
                        database_testconnection.Enabled = True
                        database_closebutton.Enabled = True
                        dbtypebutton.Enabled = True
                        dbtype.Enabled = True
                        Me.Update()
                        Try
                            ' Selecting index 0 again keeps the first discovered server shown
                            ' after the controls are re-enabled.
                            sql_instance_name.SelectedIndex = 0
                        Catch ex As Exception
                        End Try
                        Me.Update()
                    ElseIf sql_instance_name.Text.Trim.Length = 0 Then
                        If language.languagecb.Text = "English" Then
                            alldone = "WARNING: No SQL Servers accessible by this server"
                        ElseIf language.languagecb.Text = "Français" Then
                            alldone = "AVERTISSEMENT: Pas de serveurs SQL accessibles par ce serveur"
                        ElseIf language.languagecb.Text = "Español" Then
                            alldone = "ADVERTENCIA: No hay servidores SQL accesibles por este servidor"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            alldone = "WARNUNG: Keine SQL Server zugänglich von diesem Server"
                        ElseIf language.languagecb.Text = "Português" Then
                            alldone = "ATENÇÃO: Não há nenhum servidor SQL acessíveis por este servidor"
                        End If
                        ToolStripStatusLabel1.Text = alldone
                        ToolStripToolStripProgressBar1.Value = 0
                        Me.Update()
                        If language.languagecb.Text = "English" Then
                            alldonever2 = "WARNING: The installer has been unable to locate any SQL Servers accessible by this machine." & Chr(13) & Chr(13) & "If however you are aware of a restriction in it's discovery or are certain it exists, enter its address in the 'SQL Server Name' drop down box and attempt to create the database." & Chr(13)
                        ElseIf language.languagecb.Text = "Français" Then
                            alldonever2 = "AVERTISSEMENT: Le programme d'installation n'a pas pu localiser les serveurs SQL accessibles par cette machine " & Chr(13) & Chr(13) & " Si, toutefois, vous êtes au courant d'une restriction à sa découverte ou êtes certain qu'il existe, entrez son adresse dans le champ Nom 'Nom du serveur SQL' de liste déroulante et tenter de créer la base de données." & Chr(13)
                        ElseIf language.languagecb.Text = "Español" Then
                            alldonever2 = "ADVERTENCIA: El programa de instalación no ha podido localizar ningún servidor SQL accesibles por esta máquina " & Chr(13) & Chr(13) & "Sin embargo, si usted sabe de una restricción en su descubrimiento o la certeza de que existe, escriba su dirección en el nombre del 'Nombre de SQL Server' cuadro desplegable y tratar de crear la base de datos." & Chr(13)
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            alldonever2 = "WARNUNG: Das Installationsprogramm nicht gelungen ist, alle SQL-Server zugänglich von diesem Gerät finden " & Chr(13) & Chr(13) & "Wenn Sie sich jedoch bewusst eine Einschränkung in ihrer Entdeckung oder sind sicher, dass es existiert, geben Sie die Adresse in das 'SQL-Servername' Drop-Down-Box und versuchen, die Datenbank zu erstellen." & Chr(13)
                        ElseIf language.languagecb.Text = "Português" Then
                            alldonever2 = "ATENÇÃO: O programa de instalação não conseguiu localizar nenhum servidor SQL acessível por esta máquina " & Chr(13) & Chr(13) & "No entanto, se você souber de uma restrição na sua descoberta ou tiver certeza de que ele existe, digite o seu endereço na caixa suspensa 'Nome do SQL Server' e tente criar o banco de dados." & Chr(13)
                        End If
                        MsgBox(alldonever2)
                        ' The SQL group box is enabled so its fields can be used for manual entry
                        ' after the empty result.
                        sqlgb.Enabled = True
                        If language.languagecb.Text = "English" Then
                            alldonever3 = "Awaiting user input ..."
                        ElseIf language.languagecb.Text = "Français" Then
                            alldonever3 = "En attente de saisie de l'utilisateur ..."
                        ElseIf language.languagecb.Text = "Español" Then
                            alldonever3 = "En espera de la entrada del usuario ..."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            alldonever3 = "Warten auf Benutzereingaben ..."
                        ElseIf language.languagecb.Text = "Português" Then
                            alldonever3 = "Aguardando a entrada do usuário ..."
                        End If
                        ToolStripStatusLabel1.Text = alldonever3
                        Me.Update()
                        ' Unlike the success path, this path leaves the close button, type button,
                        ' type list and discovery button disabled. Only the fields needed to type
                        ' a server and credentials come back.
                        sql_instance_name.Enabled = True
                        sql_auth_type.Enabled = True
                        sql_sql_user.Enabled = True
                        sql_sql_pass.Enabled = True
                        databasename.Enabled = True
                        database_testconnection.Enabled = True
                        Me.Update()
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' This Catch runs when enumeration or anything before the inner Try fails. The
                ' progress bar and status label keep whatever values they had reached.
                Dim sqlcheckerror As String
                If language.languagecb.Text = "English" Then
                    sqlcheckerror = "ERROR: Unable to run the check for SQL Servers. Please enter the Server name manually in the 'SQL Server Name' drop down."
                ElseIf language.languagecb.Text = "Français" Then
                    sqlcheckerror = "ERREUR: Impossible d'exécuter la vérification pour les serveurs SQL. S'il vous plaît entrez le nom du serveur manuellement la chute de l''Nom du serveur SQL' vers le bas."
                ElseIf language.languagecb.Text = "Español" Then
                    sqlcheckerror = "ERROR: No se puede ejecutar la comprobación de los servidores SQL. Por favor, introduzca el nombre del servidor de forma manual en el menú 'Nombre de SQL Server' abajo."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    sqlcheckerror = "ERROR: Kann die Überprüfung von SQL Server ausgeführt werden. Bitte geben Sie den Server-Namen manuell in das 'SQL Server Name' Drop-Down."
                ElseIf language.languagecb.Text = "Português" Then
                    sqlcheckerror = "ERRO: Não é possível executar a verificação para servidores SQL. Por favor insira o nome do servidor manualmente em queda 'Nom do SQL Server' para baixo."
                End If
                MsgBox(sqlcheckerror)
                Me.Update()
                ' The same subset of fields as the empty-result path is unlocked, so the close and
                ' type controls stay disabled here too.
                sql_instance_name.Enabled = True
                sql_auth_type.Enabled = True
                sql_sql_user.Enabled = True
                sql_sql_pass.Enabled = True
                databasename.Enabled = True
                database_testconnection.Enabled = True
                Me.Update()
            End Try
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbtypebutton.Click
        ' The database step needs servers.txt from the server settings step. When the file is
        ' absent, the user is sent back to the ServerSettings tab.
        Dim serverstxtexists As Boolean = My.Computer.FileSystem.FileExists("c:/temp/servers.txt")
        Dim errormessage As String
        Dim waiting_on_user As String
        Dim dbtext As String
        If serverstxtexists = False Then
            If language.languagecb.Text = "English" Then
                errormessage = "ERROR: c:\temp\servers.txt (required for the patching process) has not been found. Please run the Setup process and configure the Folder pool information before configuring the database."
            ElseIf language.languagecb.Text = "Français" Then
                errormessage = "ERREUR: c:\temp\servers.txt (requis pour le processus de correction) n'a pas été trouvé. S'il vous plaît lancer le processus d'installation et configurer les informations de la piscine du dossier avant de configurer la base de données."
            ElseIf language.languagecb.Text = "Deutsch" Then
                errormessage = "ERROR: c:\temp\servers.txt (erforderlich für den Patch-Prozess) wurde nicht gefunden. Bitte führen Sie den Setup-Prozess und konfigurieren Sie den Ordner Pool Informationen vor der Konfiguration der Datenbank."
            ElseIf language.languagecb.Text = "Español" Then
                errormessage = "ERROR: c:\temp\servers.txt (necesario para el proceso de actualización), no se ha encontrado. Por favor, ejecute el proceso de instalación y configuración de la información de la agrupación de carpetas antes de configurar la base de datos."
            ElseIf language.languagecb.Text = "Português" Then
                errormessage = "ERROR: c:\temp\servers.txt (necessário para o processo de correção) não foi encontrado. Por favor, execute o processo de instalação e configure as informações do conjunto de pastas antes de configurar o banco de dados."
            End If
            ' MsgBoxStyle.Critical shows the error icon. A carriage return is appended after the
            ' localized text.
            MsgBox(errormessage & Chr(13), MsgBoxStyle.Critical)
            ' The user is moved back to server settings so the pool information can be completed
            ' before returning here.
            subtabcontrol.SelectedTab = ServerSettings
            ToolStripToolStripProgressBar1.Value = 0
            If language.languagecb.Text = "English" Then
                waiting_on_user = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                waiting_on_user = "Attente de saisies utilisateur ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                waiting_on_user = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Español" Then
                waiting_on_user = "Esperando datos introducidos por el usuario ..."
            ElseIf language.languagecb.Text = "Português" Then
                waiting_on_user = "Aguardando a entrada do usuário ..."
            End If
            ToolStripStatusLabel1.Text = waiting_on_user
            Me.Update()
        ElseIf serverstxtexists = True Then
            ' Type index 0 is manual SQL Server entry. It shows and enables discovery and
            ' connection testing, and clears any instance text left from type 1.
            If dbtype.SelectedIndex = 0 Then
                dbcheckbutton.Visible = True
                dbcheckbutton.Enabled = True
                databasename.Enabled = True
                database_testconnection.Visible = True
                sql_auth_type.Enabled = True
                sql_instance_name.Enabled = True
                sql_instance_name.Text = ""
                dbcheckbutton.Visible = True
                database_testconnection.Visible = True
                Me.Update()
            ElseIf dbtype.SelectedIndex = 1 Then
                ' The solution file path is read from the registry only when the text box is still
                ' empty, so a path the user typed wins.
                If String.IsNullOrEmpty(solutionsxmltb.Text) Then
                    Dim registryhive As RegistryKey = Registry.CurrentUser
                    ' CreateSubKey opens the key or creates it under HKEY_CURRENT_USER, so regkey
                    ' is not Nothing. A missing value leaves the text box empty, and the later
                    ' Load fails into the empty Catch.
                    Dim regkey As RegistryKey = registryhive.CreateSubKey("Software\ElviRa\X3Integration")
                    Dim x3integrationlocation As String = CStr(regkey.GetValue("solution.xml"))
                    regkey.Close()
                    solutionsxmltb.Text = x3integrationlocation
                End If
                Try
                    Dim solutionsxmlfile As New System.Xml.XmlDocument()
                    ' If the file can't be loaded or parsed, the empty Catch leaves the instance
                    ' text unchanged and the page is still set up as below.
                    solutionsxmlfile.Load(solutionsxmltb.Text)
                    Dim solutionsxml_database As System.Xml.XmlNodeList = solutionsxmlfile.GetElementsByTagName("component.database.name")
                    ' Each "component.database.name" element overwrites the instance text, so with
                    ' several matches the last one in document order wins.
                    For Each solutionsxml_database_server As XmlElement In solutionsxml_database
                        sql_instance_name.Text = solutionsxml_database_server.InnerText
                    Next
                Catch ex As Exception
                End Try
                databasename.Enabled = True
                sql_instance_name.Enabled = True
                ' Database authentication is forced here. If the index actually changes, the
                ' authentication handler below enables and clears the user and password boxes. The
                ' selector is then locked so Windows authentication can't be chosen for this type.
                sql_auth_type.SelectedIndex = 1
                sql_auth_type.Enabled = False
                databasename.Enabled = True
                sql_auth_type.Enabled = False
                sql_sql_user.Enabled = True
                sql_sql_pass.Enabled = True
                ' Discovery and connection testing are hidden for type 1, so only the server name
                ' read from the XML or typed by the user is used.
                dbcheckbutton.Visible = False
                database_testconnection.Visible = False
                Me.Update()
            End If
            Me.Update()
            ' Both database-type branches end by showing the localized waiting text in the status
            ' label.
            If language.languagecb.Text = "English" Then
                dbtext = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                dbtext = "En attente de saisie de l'utilisateur ..."
            ElseIf language.languagecb.Text = "Español" Then
                dbtext = "En espera de la entrada del usuario ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                dbtext = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Português" Then
                dbtext = "Aguardando a entrada do usuário ..."
            End If
            ToolStripStatusLabel1.Text = dbtext
            Me.Update()
        End If
    End Sub

    Private Sub serversettings_nextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serversettings_nextbutton.Click
        ' From server settings the flow goes straight to the folder settings tab. The progress bar
        ' is reset and the localized waiting text is shown.
        subtabcontrol.SelectedTab = FolderSettings
        ToolStripToolStripProgressBar1.Value = 0
        Dim waiting_on_user As String
        If language.languagecb.Text = "English" Then
            waiting_on_user = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            waiting_on_user = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            waiting_on_user = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            waiting_on_user = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            waiting_on_user = "Aguardando a entrada do usuário ..."
        End If
        ToolStripStatusLabel1.Text = waiting_on_user
        Me.Update()
    End Sub

    Private Sub sql_auth_type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sql_auth_type.SelectedIndexChanged
        ' Index 0 is Windows authentication: the login fields are cleared and locked. Index 1
        ' unlocks them but also clears them, so switching type always discards typed credentials.
        ' Index -1 changes nothing.
        If sql_auth_type.SelectedIndex = 0 Then
            Dim winauthtext As String
            If language.languagecb.Text = "English" Then
                winauthtext = "Windows Authentication selected"
            ElseIf language.languagecb.Text = "Français" Then
                winauthtext = "L'authentification Windows sélectionné"
            ElseIf language.languagecb.Text = "Español" Then
                winauthtext = "Autenticación de Windows seleccionado"
            ElseIf language.languagecb.Text = "Deutsch" Then
                winauthtext = "Windows-Authentifizierung ausgewählt"
            ElseIf language.languagecb.Text = "Português" Then
                winauthtext = "Autenticação do Windows selecionada"
            End If
            sql_sql_user.Enabled = False
            sql_sql_pass.Enabled = False
            sql_sql_user.Text = ""
            sql_sql_pass.Text = ""
            ToolStripStatusLabel1.Text = winauthtext
            Me.Update()
        ElseIf sql_auth_type.SelectedIndex = 1 Then
            Dim dbauthtext As String
            If language.languagecb.Text = "English" Then
                dbauthtext = "Database Authentication selected"
            ElseIf language.languagecb.Text = "Français" Then
                dbauthtext = "L'authentification de base de données sélectionnée"
            ElseIf language.languagecb.Text = "Español" Then
                dbauthtext = "Autenticación de base de datos seleccionada"
            ElseIf language.languagecb.Text = "Deutsch" Then
                dbauthtext = "Database Authentication ausgewählt"
            ElseIf language.languagecb.Text = "Português" Then
                dbauthtext = "Autenticação de banco de dados selecionado"
            End If
            sql_sql_user.Enabled = True
            sql_sql_pass.Enabled = True
            sql_sql_user.Text = ""
            sql_sql_pass.Text = ""
            ToolStripStatusLabel1.Text = dbauthtext
            Me.Update()
        End If
    End Sub

    Private Sub database_nextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles database_nextbutton.Click
        ' Both paths are the server location typed on the main form plus a fixed suffix. For
        ' example, "D:\srv" gives "D:\srv\DbMail" and "D:\srv\templic\DbMail.key".
        Dim DbMailExists As Boolean = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbMail")
        Dim DbMailKeyExists As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\templic\DbMail.key")
        ' Not binds tighter than And, so this reads as (folder absent) And (key present).
        ' MailSettings is chosen only in that one combination. For example, folder present plus
        ' key present falls through to the fax test.
        If Not DbMailExists And DbMailKeyExists Then
            subtabcontrol.SelectedTab = MailSettings
        Else
            Dim SolviFenExists As Boolean = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\SolviFen")
            ' The fax test looks for SolviFen.exe under templic, unlike the mail test, which looks
            ' for a .key file.
            Dim SolviFenKeyExists As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\templic\SolviFen.exe")
            ' Same rule as mail: FaxSettings only when the SolviFen folder is absent and the templic
            ' file is present. Otherwise PIASettings.
            If Not SolviFenExists And SolviFenKeyExists Then
                subtabcontrol.SelectedTab = FaxSettings
            Else
                subtabcontrol.SelectedTab = PIASettings
            End If
        End If
        ' Whichever tab was picked, the progress bar is reset and the status label shows the
        ' localized waiting text.
        ToolStripToolStripProgressBar1.Value = 0
        Dim waiting_on_user As String
        If language.languagecb.Text = "English" Then
            waiting_on_user = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            waiting_on_user = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            waiting_on_user = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            waiting_on_user = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            waiting_on_user = "Aguardando a entrada do usuário ..."
        End If
        ToolStripStatusLabel1.Text = waiting_on_user
        Me.Update()
    End Sub

End Class
