' Runs the welcome step of an installer wizard. The constructor applies a VisualStyler skin named
' in the registry. Load fills in OS details, localized captions and free disk space, and Shown
' restores the server and client folders from the integration key under HKEY_CURRENT_USER or falls
' back to defaults. The browse buttons and TextChanged handlers keep Next enabled only while both
' folders hold text, and Next saves both folders back to the same key, hides this form and opens
' the next dialog chosen by the server/client choice and by any earlier configuration; every
' caption and message depends on the text of language.languagecb.
Imports System.IO
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Data.OracleClient
Imports Microsoft.SqlServer.Management.Smo
Imports SkinSoft.VisualStyler
Imports SkinSoft.VisualStyler.Licensing
Imports System.Reflection
Imports System.Configuration
Imports System.Resources

Public Class main

    ''' <summary>
    ''' Skinning runs right after the designer controls are created; every failure on this path,
    ''' from the registry read to loading the style, is caught silently and the form simply opens
    ''' with default drawing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim registryPath As String = ""

        Dim pathSkins As String = ""
        Dim cSkin As String = ""


        ' The application setting holds a key path relative to HKEY_CURRENT_USER, and both style
        ' values below are read from that one key.
        registryPath = ConfigurationManager.AppSettings("StyleRegistryPath")


        'Reading last selected style and style root path
        Try
            ' Registry.GetValue gives the supplied default for a missing value but Nothing for a
            ' missing key; CStr(Nothing) yields an empty string, so either case skips the skin
            ' step below.
            pathSkins = CStr(Registry.GetValue("HKEY_CURRENT_USER\" & registryPath, "StylePath", ""))
            cSkin = CStr(Registry.GetValue("HKEY_CURRENT_USER\" & registryPath, "Style", ""))
        Catch ex As Exception
        End Try

        ' Both the style root and the style name must be present; for example StylePath C:\Styles
        ' and Style Blue give C:\Styles\Blue\Forms.vssf as the skin file.
        If Not String.IsNullOrEmpty(pathSkins) And Not String.IsNullOrEmpty(cSkin) Then
            Dim Skin As String = Path.Combine(pathSkins, cSkin)
            Dim icontrols As String = Path.Combine(Skin, "Controls.isl")
            Dim iSkin As String = Path.Combine(Skin, "Forms.vssf")

            Try
                ' Without the skin file nothing is styled and no message appears.
                If File.Exists(iSkin) Then
                    Dim vs As VisualStyler
                    Dim resources As System.ComponentModel.ComponentResourceManager
                    Dim manager As ResourceManager
                    Dim license As Licensing.VisualStylerLicense = Nothing

                    vs = New SkinSoft.VisualStyler.VisualStyler
                    resources = New System.ComponentModel.ComponentResourceManager
                    ' The license object is read from a resource set embedded in the running
                    ' assembly, under the key a designer-placed VisualStyler component would use;
                    ' if the resource set itself is missing, the exception is caught and no
                    ' message is shown.
                    manager = New ResourceManager("SageX3Installation.skin", Assembly.GetExecutingAssembly())

                    If manager IsNot Nothing Then
                        license = DirectCast(manager.GetObject("visualStyler1.License"), VisualStylerLicense)
                    End If

                    ' A style is loaded only once a license object was found; GetObject returns
                    ' Nothing for an absent key, which leads to the message box instead.
                    If license IsNot Nothing Then
                        vs.License = license
                        'SkinSoft.VisualStyler properties like in the designer
                        vs.CustomBackgroundPaint = True
                        vs.SkinSystemControls = True
                        vs.SkinToggleButtons = True
                        vs.SkinCommonDialogs = True
                        vs.UseSystemFonts = False
                        vs.GlobalExcludeTag = "XC"
                        vs.GlobalIncludeTag = "IC"
                        vs.ToolStripStyle = ToolStripRenderStyle.VisualStyle
                        vs.HookSystemDrawing = True
                        vs.HookVisualStyles = True
                        vs.HookSystemColors = True
                        vs.TargetControls = SkinSoft.VisualStyler.TargetControls.All
                        vs.SkinMode = SkinSoft.VisualStyler.SkinMode.FullSkinning
                        vs.ShadowStyle = ShadowStyle.AllWindows
                        vs.LoadVisualStyle(iSkin)
                    Else
                        MsgBox("Cannot load SkinSoft license")
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    'Form load instruction - Check architecture and free available disk used at the location
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Load runs before Shown, so architecture.Text is already filled when main_Shown picks the
        ' default client folder from it.
        osversion.Text = My.Computer.Info.OSFullName
        architecture.Text = (GetOSArchitecture())

        'Warning message for all supported language
        If choice.serverchoice.Checked Then
            If language.languagecb.Text = "English" Then
                MsgBox(vbCr & "Do NOT proceed if you cannot confirm that the pre-requisites have been met." & vbCr & vbCr & "On completion, you must verify that your deployment is successful by completing the post-install checklist.", MsgBoxStyle.Exclamation)
            ElseIf language.languagecb.Text = "Français" Then
                MsgBox("Ne continuez pas si vous ne pouvez pas confirmer que les conditions préalables ont été respectées." & vbCr & vbCr & "À la fin, vous devez vérifier que votre déploiement est un succès en complétant la liste de contrôle post-installation.", MsgBoxStyle.Exclamation)
            ElseIf language.languagecb.Text = "Español" Then
                MsgBox("No continúe si usted no puede confirmar que se han cumplido los requisitos previos." & vbCr & vbCr & "En conclusión, debe comprobar que la implementación tiene éxito al completar la lista de comprobación posterior a la instalación.", MsgBoxStyle.Exclamation)
            ElseIf language.languagecb.Text = "Deutsch" Then
                MsgBox("Fahren Sie nicht fort, wenn Sie nicht bestätigen, dass die Voraussetzungen erfüllt sind." & vbCr & vbCr & "Nach Abschluss, müssen Sie sicherstellen, dass Ihr Einsatz erfolgreich durch die Vollendung des post-install Checkliste ist.", MsgBoxStyle.Exclamation)
            ElseIf language.languagecb.Text = "Português" Then
                MsgBox("Não prossiga se você não pode confirmar que os pré-requisitos foram atendidos." & vbCr & vbCr & "Após a conclusão, você deve verificar se sua implantação for bem sucedida, completando a lista de verificação pós-instalação.", MsgBoxStyle.Exclamation)
            End If
        End If

        'Language support
        If language.languagecb.Text = "English" Then
            GroupBox2.Text = "System"
            GroupBox1.Text = "Information"
            Me.Text = "Welcome"
            TextBox1.Text = "Operating System:"
            TextBox2.Text = "Architecture:"
            TextBox3.Text = "Space Available:"
            TextBox4.Text = "Server Components:"
            TextBox5.Text = "Client Components:"
            ToolStripStatusLabel1.Text = "Awaiting user input ..."
            welcomenextbutton.Text = "Next >"
            Button2.Text = "Close"
            ToolTip1.SetToolTip(Me.PictureBox5, "Avoid spaces in this path")
            ToolTip1.SetToolTip(Me.Button3, "Please browse to the preferred location of server components")
            ToolTip1.SetToolTip(Me.Button4, "Please browse to the preferred location of client components")


        ElseIf language.languagecb.Text = "Français" Then
            GroupBox2.Text = "Système"
            GroupBox1.Text = "l'information"
            Me.Text = "Bienvenue"
            TextBox1.Text = "Système d'exploitation:"
            TextBox2.Text = "Architecture:"
            TextBox3.Text = "Espaces Disponibles:"
            TextBox4.Text = "Composants du Serveur:"
            TextBox5.Text = "Client Composants:"
            ToolStripStatusLabel1.Text = "Attente entrée de l'utilisateur ..."
            welcomenextbutton.Text = "Suivant >"
            Button2.Text = "Fermer"
            ToolTip1.SetToolTip(Me.PictureBox5, "Éviter les espaces dans cette voie")
            ToolTip1.SetToolTip(Me.Button3, "S'il vous plaît accédez à l'emplacement privilégié des composants du serveur")
            ToolTip1.SetToolTip(Me.Button4, "S'il vous plaît accédez à l'emplacement privilégié de composants clients")
            FileToolStripMenuItem.Text = "Fischer"
            ExitToolStripMenuItem.Text = "Quitter"
            ViewToolStripMenuItem.Text = "Affichage"
            DocumentationToolStripMenuItem.Text = "Documentation"
            HelpToolStripMenuItem.Text = "d'aide"
            AboutToolStripMenuItem.Text = "Sur"

        ElseIf language.languagecb.Text = "Deutsch" Then
            GroupBox2.Text = "System"
            GroupBox1.Text = "Informationen"
            Me.Text = "Willkommen"
            TextBox1.Text = "Betriebssystem:"
            TextBox2.Text = "Architektur:"
            TextBox3.Text = "Verfügbarer Platz:"
            TextBox4.Text = "Server-Komponenten:"
            TextBox5.Text = "Client-Komponenten:"
            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
            welcomenextbutton.Text = "Nächsten >"
            Button2.Text = "Schließen"
            ToolTip1.SetToolTip(Me.PictureBox5, "Vermeiden Sie Leerzeichen in diesem Pfad")
            ToolTip1.SetToolTip(Me.Button3, "Bitte suchen Sie die bevorzugte Lage der Server-Komponenten")
            ToolTip1.SetToolTip(Me.Button4, "Bitte suchen Sie die bevorzugte Lage der Client-Komponenten")
            FileToolStripMenuItem.Text = "Feile"
            ExitToolStripMenuItem.Text = "Schließen"
            ViewToolStripMenuItem.Text = "Sehen"
            DocumentationToolStripMenuItem.Text = "Dokumentation"
            HelpToolStripMenuItem.Text = "Hilfe"
            AboutToolStripMenuItem.Text = "über"

        ElseIf language.languagecb.Text = "Español" Then
            GroupBox2.Text = "Sistema"
            GroupBox1.Text = "Información"
            Me.Text = "Bienvenido"
            TextBox1.Text = "Sistema Operativo:"
            TextBox2.Text = "Arquitectura:"
            TextBox3.Text = "Espacio Disponible:"
            TextBox4.Text = "Componentes del Servidor:"
            TextBox5.Text = "Componentes de Cliente:"
            ToolStripStatusLabel1.Text = "En espera de la entrada del usuario ..."
            welcomenextbutton.Text = "Siguiente >"
            Button2.Text = "Cerrar"
            ToolTip1.SetToolTip(Me.PictureBox5, "Evite los espacios de esta ruta")
            ToolTip1.SetToolTip(Me.Button3, "Por favor, vaya a la ubicación preferente de los componentes del servidor")
            ToolTip1.SetToolTip(Me.Button4, "Por favor, vaya a la ubicación preferente de los componentes de cliente")
            FileToolStripMenuItem.Text = "Fischer"
            ExitToolStripMenuItem.Text = "Salir"
            ViewToolStripMenuItem.Text = "Ver"
            DocumentationToolStripMenuItem.Text = "Documentación"
            HelpToolStripMenuItem.Text = "Ayuda"
            AboutToolStripMenuItem.Text = "Sobre"

        ElseIf language.languagecb.Text = "Português" Then
            GroupBox2.Text = "Sistema"
            GroupBox1.Text = "Informações"
            Me.Text = "Bem-vindo"
            TextBox1.Text = "Sistema Operacional:"
            TextBox2.Text = "Arquitectura:"
            TextBox3.Text = "Espaço Disponível:"
            TextBox4.Text = "Componentes do Servidor:"
            TextBox5.Text = "Componentes do Cliente:"
            ToolStripStatusLabel1.Text = "Aguardando a entrada do usuário ..."
            welcomenextbutton.Text = "Próximo >"
            Button2.Text = "Fechar"
            ToolTip1.SetToolTip(Me.PictureBox5, "Evite espaços neste caminho")
            ToolTip1.SetToolTip(Me.Button3, "Por favor, vá até o local preferido dos componentes do servidor")
            ToolTip1.SetToolTip(Me.Button4, "Por favor, vá até o local preferido de componentes de cliente")
            FileToolStripMenuItem.Text = "Lima"
            ExitToolStripMenuItem.Text = "Sair"
            ViewToolStripMenuItem.Text = "Ver o"
            DocumentationToolStripMenuItem.Text = "Documentação"
            HelpToolStripMenuItem.Text = "Ajudar"
            AboutToolStripMenuItem.Text = "Sobre"
        End If

        'Checking the free space available on the system drive (the one holding the user profile)
        Dim fSpace As Long = (My.Computer.FileSystem.GetDriveInfo(Path.GetPathRoot(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))).TotalFreeSpace) / (1000000000)
        Label8.Text = fSpace & " GB"


    End Sub

    'Checking user inputs
    Private Sub UpdateButtonStatus()
        ' Both fields need text other than whitespace; Trim makes a value of only spaces count as
        ' empty, so a filled server folder with a blank client folder leaves Next disabled. The
        ' TextChanged handlers call this on every edit.
        welcomenextbutton.Enabled = (serverlocation.Text.Trim.Length > 0 And clientlocation.Text.Trim.Length > 0)
    End Sub

    'Have to deal with the whole _WIN64 issues
    Public Function GetOSArchitecture() As String
        Dim mgmtClass As System.Management.ManagementClass = Nothing
        Dim pdEnumerator As System.Management.PropertyData
        Dim mgmtObject As System.Management.ManagementObject

        Dim result As String = "32-bit"

        Try

            Try
                mgmtClass = New System.Management.ManagementClass("Win32_OperatingSystem")

                'For each object Win32_OperatingSystem...
                For Each mgmtObject In mgmtClass.GetInstances
                    For Each pdEnumerator In mgmtObject.Properties
                        If pdEnumerator.Name = "OSArchitecture" Then
                            result = pdEnumerator.Value.ToString
                            ' Exit For leaves only the property loop; the outer loop goes on over
                            ' any further instances, and a later match would overwrite result.
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception
                result = String.Empty
            End Try
        Finally

            ' The class is disposed in Finally whether the query succeeded or failed.
            If mgmtClass IsNot Nothing Then
                mgmtClass.Dispose()
            End If

        End Try

        Return result

    End Function

    'Close button - Execute the close task for the application
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closing raises main_FormClosing, which asks for confirmation because the form is still
        ' visible.
        Me.Close()
    End Sub

    'Next button - Use the user input for the client and server locations - update registry to set up the inputs
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles welcomenextbutton.Click

        ' Re-evaluates the Next button from the current folder texts before the form hides.
        UpdateButtonStatus()
        Dim installpath As String
        ' Hiding rather than closing keeps the form and its field values alive for the dialogs
        ' opened below; if it is later closed while hidden, main_FormClosing returns without
        ' prompting or cleanup.
        Me.Hide()

        'Read the OS install path
        Dim reginstallpath As RegistryKey = Registry.CurrentUser
        ' CreateSubKey opens the key and creates it first if absent; registry key names ignore
        ' case, so Software and SOFTWARE here name the same key.
        Dim regosintall2 As RegistryKey = reginstallpath.CreateSubKey("Software\ElviRa\X3Integration")
        installpath = CStr(regosintall2.GetValue("X3Install"))


        'Write results to the registry
        Try

            'client location
            Dim regserverpath As RegistryKey = Registry.CurrentUser
            ' Each folder is written exactly as typed; a failure to write either value is ignored
            ' and the wizard continues.
            Dim regserver2 As RegistryKey = regserverpath.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
            regserver2.SetValue("ClientPath", clientlocation.Text)

            'server location
            regserverpath = Registry.CurrentUser
            regserver2 = regserverpath.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
            regserver2.SetValue("ServerPath", serverlocation.Text)


        Catch ex As Exception

        End Try


        'Check if instalation is an update or new install
        If initalready.Text = "1" Then  'update

            'Know whether this is a client or server installation
            If choice.serverchoice.Checked = True Then

                ' ShowDialog blocks here until that dialog closes, while this form stays hidden.
                updateorupgradechoice2.ShowDialog()
            Else

                install.ShowDialog()
            End If


        Else
            'And to check if this is a server or client install

            If choice.serverchoice.Checked = True Then
                ' Spaces are stripped from the server folder before the licencing step, for
                ' example C:\My Apps becomes C:\MyApps; this happens after ServerPath was saved,
                ' so the registry keeps the text with spaces.
                If serverlocation.Text.Contains(" ") Then
                    serverlocation.Text = serverlocation.Text.Replace(" ", "")
                End If
                newlicencing.ShowDialog()
            Else
                install.ShowDialog()
            End If
        End If


    End Sub

    'Exit form
    Private Sub main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A form hidden by Next closes without a prompt, without removing templic and without
        ' disposing the other forms.
        If Me.Visible = False Then
            Exit Sub
        End If

        'Alert the user on closing form for all supported language
        Dim msg As String
        Dim result As MsgBoxResult
        Dim msgText As String

        If language.languagecb.Text = "English" Then
            msgText = "This will close the Sage X3 Installer"
            msg = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            msgText = "Ceci fermera le programme d'installation de Sage X3"
            msg = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            msgText = "Dies schließt den Sage X3 Installer"
            msg = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            msgText = "Esto cerrará el instalador de Sage X3"
            msg = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Português" Then
            msgText = "Isto irá fechar o Sábio Installer X3"
            msg = "você tem certeza?"
        End If

        ' msgText is the body and msg the title of the Yes/No box.
        result = MsgBox(msgText, MsgBoxStyle.Question + MsgBoxStyle.YesNo, msg)
        If result = MsgBoxResult.Yes Then

            Try
                ' Removes the templic folder below the server location with all its contents; a
                ' missing folder or any other failure is ignored so closing still goes ahead.
                My.Computer.FileSystem.DeleteDirectory(serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch ex As Exception
            End Try

            ' After this form, the preconfig and newlicencing default instances are disposed as
            ' well.
            Me.Dispose()
            preconfig.Dispose()
            newlicencing.Dispose()
        ElseIf result = MsgBoxResult.No Then
            ' Answering No cancels the close and keeps the wizard open.
            e.Cancel = True
        End If

    End Sub


    'Leave the default directory or browse to choose a server location
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' SelectedPath is copied whatever the dialog returns; after Cancel it keeps the previous
        ' selection, which is empty before the first browse.
        FolderBrowserDialog1.ShowDialog()
        ' Setting the text fires serverlocation_TextChanged, which may re-enable Next before the
        ' existence check below; the error branch disables it again afterwards.
        serverlocation.Text = FolderBrowserDialog1.SelectedPath


        Dim serverloctext As String


        ' serverloctext is the status text for a confirmed location; this list also covers
        ' Italiano and Polski.
        If language.languagecb.Text = "English" Then
            serverloctext = "Server installation location confirmed"
        ElseIf language.languagecb.Text = "Français" Then
            serverloctext = "Emplacement d'installation du serveur confirmée"
        ElseIf language.languagecb.Text = "Deutsch" Then
            serverloctext = "Server Einbauort bestätigt"
        ElseIf language.languagecb.Text = "Español" Then
            serverloctext = "Ubicación del servidor de instalación confirmado"
        ElseIf language.languagecb.Text = "Italiano" Then
            serverloctext = "Posizione di installazione del server confermato"
        ElseIf language.languagecb.Text = "Português" Then
            serverloctext = "Local de instalação do servidor confirmada"
        ElseIf language.languagecb.Text = "Polski" Then
            serverloctext = "Lokalizacja instalacji Server potwierdzone"

        End If

        'If the folder exist, simplified method
        If IO.Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
            ToolStripStatusLabel1.Text = serverloctext

            'Updating free space available value based on the new server location
            Dim spacemgt As String
            ' Takes the drive root, for example "D:\Apps\X" gives "D:\" ("/" where paths have no
            ' drive letter). A network share ("\\server\share") has no drive and leaves the figure as it was.
            spacemgt = Path.GetPathRoot(serverlocation.Text)
            If Not spacemgt.StartsWith("\\") Then
                ' Free space is recomputed for the chosen drive the same way as in Load, in whole
                ' decimal gigabytes.
                Dim fSpace As Long = (My.Computer.FileSystem.GetDriveInfo(spacemgt).TotalFreeSpace) / (1000000000)
                Label8.Text = fSpace & " GB"
            End If
            ' Update repaints the form at once so the new status text and figure show immediately.
            Me.Update()
        Else
            'If folder does not exist, disable the next button and return an error message
            ToolStripStatusLabel1.Text = "ERROR: Cannot connect to drive, try again."
            welcomenextbutton.Enabled = False
            Me.Update()
            Exit Sub
        End If
    End Sub


    'Ignore the browse button or choose a new client location
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Unlike the server browse, the client folder is not checked for existence, and the
        ' confirmation text is shown for any selection, including an empty one after Cancel.
        FolderBrowserDialog2.ShowDialog()
        clientlocation.Text = FolderBrowserDialog2.SelectedPath
        Dim clientloctext As String


        If language.languagecb.Text = "English" Then
            clientloctext = "Client installation location confirmed"
        ElseIf language.languagecb.Text = "Français" Then
            clientloctext = "Emplacement d'installation du client confirmée"
        ElseIf language.languagecb.Text = "Deutsch" Then
            clientloctext = "Client Einbauort bestätigt"
        ElseIf language.languagecb.Text = "Español" Then
            clientloctext = "Ubicación del client de instalación confirmado"
        ElseIf language.languagecb.Text = "Português" Then
            clientloctext = "Local de instalação do cliente confirmada"
        End If

        ToolStripStatusLabel1.Text = clientloctext
        Me.Update()


    End Sub

    'Update button status
    Private Sub serverlocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serverlocation.TextChanged
        ' Every edit, including the ones made in code by main_Shown and the browse buttons,
        ' re-runs the Next check.
        UpdateButtonStatus()
    End Sub

    ''' <summary>
    ''' Same check as for the server field, so either field changing keeps the Next button in step
    ''' with both.
    ''' </summary>
    Private Sub clientlocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clientlocation.TextChanged
        UpdateButtonStatus()
    End Sub

    ''' <summary>
    ''' Shown fires after Load, so the localized captions and the architecture label are already set
    ''' when defaults are chosen here.
    ''' </summary>
    Private Sub main_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Read the registries for client and server install
        Try
            'server location
            Dim regserverpath As RegistryKey = Registry.CurrentUser
            ' Folders saved by an earlier run of Next replace the designer text; a missing value
            ' reads as an empty string and leads to the defaults below.
            Dim regserver2 As RegistryKey = regserverpath.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
            serverlocation.Text = CStr(regserver2.GetValue("ServerPath"))
            'client location
            regserverpath = Registry.CurrentUser
            regserver2 = regserverpath.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
            clientlocation.Text = CStr(regserver2.GetValue("ClientPath"))

        Catch ex As Exception

        End Try

        'Set up default client server path
        If String.IsNullOrEmpty(serverlocation.Text) Then
            serverlocation.Text = "c:\v1"
            Me.Update()
        End If

        'Set up default client installation path
        If String.IsNullOrEmpty(clientlocation.Text) Then


            ' GetOSArchitecture returns text such as 64-bit, so Contains("64") sends 64-bit
            ' systems to the Program Files (x86) folder; an empty or 32-bit result uses Program
            ' Files.
            If Me.architecture.Text.Contains("64") Then 'Checking on 64 bits, use x86 drive
                clientlocation.Text = "c:\Program Files (x86)\v1"
                Me.Update()
            Else
                clientlocation.Text = "c:\Program Files\v1" ' 32bit use default
                Me.Update()
            End If
        End If
        'Read registry for provisional update installation and server output config status for disabling server/client locations fields for client install or update of any release

        Try
            'initalready
            Dim initcheckreg As RegistryKey = Nothing
            Dim initcheckreg2 As RegistryKey = Nothing

            initcheckreg = Registry.CurrentUser
            initcheckreg2 = initcheckreg.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
            ' OutputServerConfig marks an earlier configuration; its text is kept in initalready
            ' for the Next handler to compare with 1.
            initalready.Text = CStr(initcheckreg2.GetValue("OutputServerConfig"))

        Catch ex As Exception

        End Try

        ' Any non-empty value locks both folder fields and both browse buttons, so the folders
        ' restored above are reused unchanged.
        If String.IsNullOrEmpty(initalready.Text) Then

            'normal NO update
        Else

            existingornottb.Visible = True

            Dim updatetext As String
            If language.languagecb.Text = "English" Then
                updatetext = "Existing client components installed, click Next >"
            ElseIf language.languagecb.Text = "Français" Then
                updatetext = "Existants composants clients installés, cliquez sur Suivant >"
            ElseIf language.languagecb.Text = "Deutsch" Then
                updatetext = "Bestehende Client-Komponenten installiert sind, klicken Sie auf Nächsten >"
            ElseIf language.languagecb.Text = "Español" Then
                updatetext = "Componentes de cliente existentes instalados, haga clic en Siguiente >"
            ElseIf language.languagecb.Text = "Português" Then
                updatetext = "Componentes do cliente existente instalado, clique em Próximo >"
            End If
            existingornottb.Text = updatetext


            serverlocation.Enabled = False 'disabe server location
            clientlocation.Enabled = False 'disabe client location
            Button3.Enabled = False 'disable button3, server
            Button4.Enabled = False 'disable button 4, client
            PictureBox5.Visible = False 'disable picture

            Me.Update()
        End If


    End Sub

    ''' <summary>
    ''' Opens the Documentation folder under the X3Install path through the shell; a missing value
    ''' or a failed start is swallowed without a message.
    ''' </summary>
    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click

        'Open documentation from installation
        Try
            Dim installpath As String
            Dim reginstallpath As RegistryKey = Registry.CurrentUser
            Dim regosintall2 As RegistryKey = reginstallpath.CreateSubKey("Software\ElviRa\X3Integration")
            installpath = CStr(regosintall2.GetValue("X3Install"))

            System.Diagnostics.Process.Start(installpath & "\Documentation")

        Catch ex As Exception

        End Try

    End Sub

    'Exit the application
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        ' Goes through main_FormClosing, giving the same confirmation as the Close button.
        Me.Close()

    End Sub
    'Open the about window
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click

        ' Shown modally, so this form waits until the about dialog closes.
        about.ShowDialog()

    End Sub

End Class
