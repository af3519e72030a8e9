' Runs the installer's first window, where the user picks the installation language. The
' constructor may skin the form from a style folder named in the registry. The Load handler then
' labels the controls from a language already stored in the registry, which also locks the combo
' box, or else from the current culture. The OK handler stores the chosen language and the working
' directory under the same HKEY_CURRENT_USER key that Load reads back, then hides this form and
' shows the next one modally. Closing while visible asks for confirmation in the selected language
' and can cancel the close.
Imports SkinSoft.VisualStyler
Imports System.IO
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Management
Imports System.Security
Imports System.Security.Permissions


Public Class language

    ''' <summary>
    ''' Skinning is best effort. A missing registry value, a missing style file or any exception
    ''' leaves the form with its default look, and the only message shown is the one for an
    ''' unreadable licence.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim StyleRegistryPath As String = ""
        Dim StylePath As String
        Dim Style As String

        StylePath = ""
        Style = ""

        'Get Style settings from registry
        StyleRegistryPath = ConfigurationManager.AppSettings("StyleRegistryPath")
        Try
            ' The key path comes from the application's config file and is taken as relative to
            ' HKEY_CURRENT_USER. GetValue returns the empty default when a value is absent and
            ' Nothing when the key itself is absent, and both cases fail the check below.
            StylePath = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & StyleRegistryPath, "StylePath", "")
            Style = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & StyleRegistryPath, "Style", "")
        Catch ex As Exception

        End Try

        ' Both values are needed. For example, StylePath "C:\Styles" with Style "Blue" gives the
        ' folder C:\Styles\Blue, and Forms.vssf is looked for there.
        If Not String.IsNullOrEmpty(StylePath) And Not String.IsNullOrEmpty(Style) Then
            'Build Style path
            StylePath = Path.Combine(StylePath, Style)

            'Check if the Style file exists
            Dim ControlsiSLPath As String = Path.Combine(StylePath, "Controls.isl")
            Dim FormsvssfPath As String = Path.Combine(StylePath, "Forms.vssf")

            Try
                ' Without Forms.vssf nothing is loaded and no message appears.
                If System.IO.File.Exists(FormsvssfPath) Then
                    Dim visualStyler1 As VisualStyler = New VisualStyler()
                    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager()
                    Dim license As SkinSoft.VisualStyler.Licensing.VisualStylerLicense

                    ' Registry with namespace and skin.licx file of the project
                    Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("r9sp1.skin", System.Reflection.Assembly.GetExecutingAssembly())
                    ' If the entry is missing, GetObject returns Nothing and the message below is
                    ' shown. If the whole resource set is missing, GetObject throws, and the outer
                    ' Catch ends skinning without a message.
                    If Not rm Is Nothing Then
                        license = CType(rm.GetObject("visualStyler1.License"), SkinSoft.VisualStyler.Licensing.VisualStylerLicense)
                    End If

                    If Not license Is Nothing Then
                        visualStyler1.License = license
                        visualStyler1.CustomBackgroundPaint = True
                        visualStyler1.SkinSystemControls = True
                        visualStyler1.SkinToggleButtons = True
                        visualStyler1.SkinCommonDialogs = True
                        visualStyler1.UseSystemFonts = False
                        visualStyler1.GlobalExcludeTag = "XC"
                        visualStyler1.GlobalIncludeTag = "IC"
                        visualStyler1.ToolStripStyle = SkinSoft.VisualStyler.ToolStripRenderStyle.ToolStripProfessional
                        visualStyler1.HookSystemDrawing = True
                        visualStyler1.HookVisualStyles = True
                        visualStyler1.HookSystemColors = True

                        visualStyler1.TargetControls = SkinSoft.VisualStyler.TargetControls.All

                        'To disable the skin set the VisualStyler's SkinMode property to NoSkin
                        visualStyler1.SkinMode = SkinSoft.VisualStyler.SkinMode.Application 'Non-MDI application form
                        visualStyler1.ShadowStyle = ShadowStyle.All

                        'Load the visual style

                        visualStyler1.LoadVisualStyle(FormsvssfPath)
                    Else
                        MsgBox("Cannot load SkinSoft license")
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key, creating it if it is absent, so this read does not fail on a
    ''' missing key. A missing value comes back as Nothing, which the Text property turns into an
    ''' empty string.
    ''' </summary>
    Private Sub language_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim root As RegistryKey = Registry.CurrentUser
        Dim subkey As RegistryKey = root.CreateSubKey("Software\ElviRa\X3Integration")
        Dim subkey_value As String = subkey.GetValue("language")
        havewelang.Text = subkey_value


        ' A stored language wins over the culture. For example, a stored "Deutsch" selects index 2
        ' and then disables the combo box, so a language chosen on an earlier run cannot be
        ' changed here. The indices assume the combo lists English, Français, Deutsch, Español,
        ' Português in that order. When the index changes, SelectedIndexChanged runs and its
        ' labels replace the ones just set, so for Español the prompt ends as "Por Favor
        ' Seleccione:".
        If havewelang.Text.Trim.Length > 0 Then
            root = Registry.CurrentUser
            subkey = root.CreateSubKey("Software\ElviRa\X3Integration")
            subkey_value = subkey.GetValue("language")
            havewelang.Text = subkey_value

            If havewelang.Text = "English" Then
                okbutton.Text = "Next >"
                GroupBox1.Text = "Choose Language"
                Button1.Text = "Close"
                TextBox1.Text = "Please Select:"
                languagecb.SelectedIndex = 0
            ElseIf havewelang.Text = "Français" Then
                okbutton.Text = "Suivant >"
                GroupBox1.Text = "Choisir la langue"
                Button1.Text = "Fermer"
                TextBox1.Text = "Veuillez sélectionner:"
                languagecb.SelectedIndex = 1
            ElseIf havewelang.Text = "Deutsch" Then
                okbutton.Text = "Nächsten >"
                GroupBox1.Text = "Sprache wählen"
                Button1.Text = "Schließen"
                TextBox1.Text = "Bitte wählen:"
                languagecb.SelectedIndex = 2
            ElseIf havewelang.Text = "Español" Then
                okbutton.Text = "Siguiente >"
                GroupBox1.Text = "Seleccionar idioma"
                Button1.Text = "Cerrar"
                TextBox1.Text = "Seleccione:"
                languagecb.SelectedIndex = 3
            ElseIf havewelang.Text = "Português" Then
                okbutton.Text = "Próximo >"
                GroupBox1.Text = "Escolha O Idioma"
                Button1.Text = "Fechar"
                TextBox1.Text = "Selecione:"
                languagecb.SelectedIndex = 4
            End If

            languagecb.Enabled = False
            okbutton.Focus()
            Me.Update()
        Else

            ' With no stored language, the culture's three-letter code picks the labels. For
            ' example, a French culture gives "fra" and index 1. Any other code, such as "ita",
            ' matches no branch, so the designer's labels stay and the combo box stays enabled.
            Dim regionstr As String = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName

            If regionstr = "eng" Then
                okbutton.Text = "Next >"
                GroupBox1.Text = "Choose Language"
                Button1.Text = "Close"
                TextBox1.Text = "Please Select:"
                languagecb.SelectedIndex = 0
            ElseIf regionstr = "fra" Then
                okbutton.Text = "Suivant >"
                GroupBox1.Text = "Choisir la langue"
                Button1.Text = "Fermer"
                TextBox1.Text = "Veuillez sélectionner:"
                languagecb.SelectedIndex = 1
            ElseIf regionstr = "deu" Then
                okbutton.Text = "Nächsten >"
                GroupBox1.Text = "Sprache wählen"
                Button1.Text = "Schließen"
                TextBox1.Text = "Bitte wählen:"
                languagecb.SelectedIndex = 2
            ElseIf regionstr = "spa" Then
                okbutton.Text = "Siguiente >"
                GroupBox1.Text = "Seleccionar idioma"
                Button1.Text = "Cerrar"
                TextBox1.Text = "Seleccione:"
                languagecb.SelectedIndex = 3
            ElseIf regionstr = "por" Then
                okbutton.Text = "Próximo >"
                GroupBox1.Text = "Escolha O Idioma"
                Button1.Text = "Fechar"
                TextBox1.Text = "Selecione:"
                languagecb.SelectedIndex = 4
            End If

        End If

    End Sub
    ''' <summary>
    ''' An enabled combo box means no language was stored at load, so the choice is confirmed first.
    ''' A locked one skips the prompt and writes the same values again.
    ''' </summary>
    Private Sub okbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbutton.Click

        If languagecb.Enabled = True Then
            Dim stringmsg, stringinfo As String

            ' Italiano and Polski, which the SelectedIndexChanged handler knows, have no branch
            ' here, so for them both strings stay Nothing.
            If languagecb.Text = "English" Then
                stringmsg = "This will set the installation language as " & languagecb.Text
                stringinfo = "Are you sure?"
            ElseIf languagecb.Text = "Français" Then
                stringmsg = "Cela va régler la langue d'installation comme " & languagecb.Text
                stringinfo = "êtes-vous sûr?"
            ElseIf languagecb.Text = "Deutsch" Then
                stringmsg = "Dadurch wird die Installationssprache als " & languagecb.Text & " eingestellt"
                stringinfo = "Sind Sie sicher?"
            ElseIf languagecb.Text = "Español" Then
                stringmsg = "Esto establecerá el idioma de instalación como " & languagecb.Text
                stringinfo = "¿Estás seguro?"
            ElseIf languagecb.Text = "Português" Then
                stringmsg = "Isto irá definir o idioma de instalação como " & languagecb.Text
                stringinfo = "você tem certeza?"
            End If

            ' The second string becomes the box's title. Answering No leaves the form open for
            ' another choice.
            Dim msgResult As MsgBoxResult = MsgBox(stringmsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, stringinfo)
            If msgResult = MsgBoxResult.Yes Then

                Try
                    ' X3Install records the process's current working directory at this moment,
                    ' and both values go under the key that Load reads. Any registry error is
                    ' swallowed, and the flow moves on to the next form anyway.
                    Dim formpath As String = System.Environment.CurrentDirectory
                    Dim root As RegistryKey = Registry.CurrentUser
                    Dim subkey As RegistryKey = root.CreateSubKey("Software\ElviRa\X3Integration")
                    subkey.SetValue("X3Install", formpath)

                    Dim langued As String = CStr(languagecb.Text)
                    root = Registry.CurrentUser
                    subkey = root.CreateSubKey("Software\ElviRa\X3Integration")
                    subkey.SetValue("language", langued)

                Catch ex As Exception

                End Try
                ' Hide keeps this form alive rather than closing it. Because the form is then
                ' invisible, FormClosing skips its prompt if it closes later. ShowDialog blocks
                ' here until the next form closes.
                Me.Hide()
                choice.ShowDialog()

            ElseIf msgResult = MsgBoxResult.No Then
            End If

        Else
            ' This branch performs the same two writes without asking, because the language was
            ' already stored on a previous run.
            Try
                Dim formpath As String = System.Environment.CurrentDirectory
                Dim root As RegistryKey = Registry.CurrentUser
                Dim subkey As RegistryKey = root.CreateSubKey("Software\ElviRa\X3Integration")
                subkey.SetValue("X3Install", formpath)

                Dim langued As String = CStr(languagecb.Text)
                root = Registry.CurrentUser
                subkey = root.CreateSubKey("Software\ElviRa\X3Integration")
                subkey.SetValue("language", langued)


            Catch ex As Exception

            End Try
            Me.Hide()
            choice.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Queries the WMI class Win32_OperatingSystem and returns its OSArchitecture text, such as
    ''' "64-bit". If no instance carries that property, the 32-bit default stands. Any exception
    ''' returns an empty string instead of that default.
    ''' </summary>
    Public Function GetOSArchitecture() As String
        Dim pf As String
        Dim mc As ManagementClass = Nothing
        pf = "32-bit" 'as GetOSArchitecture Only exists after Windows XP we know we are safe to return 32 bit if the WMI request for 64 bit fails for any reason
        Try
            mc = New ManagementClass("Win32_OperatingSystem")
            For Each mo As ManagementObject In mc.GetInstances
                For Each p As PropertyData In mo.Properties
                    ' Exit For leaves only the property loop, so every instance is still visited,
                    ' and the last one that has the property decides the result.
                    If p.Name = "OSArchitecture" Then
                        pf = p.Value.ToString
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            pf = String.Empty
        Finally
            ' The management class is disposed whether the query succeeded or threw.
            If Not mc Is Nothing Then
                mc.Dispose()
            End If
        End Try
        Return pf
    End Function

    ''' <summary>
    ''' Relabels the form for the language now shown in the combo box, including when Load sets
    ''' SelectedIndex. It handles seven languages, including Italiano and Polski, while Load selects
    ''' only the first five indices. Any text not listed here leaves the labels unchanged.
    ''' </summary>
    Private Sub languagecb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles languagecb.SelectedIndexChanged
        If languagecb.Text = "Français" Then
            okbutton.Text = "Suivant >"
            GroupBox1.Text = "Choisir la langue"
            Button1.Text = "Fermer"
            TextBox1.Text = "s'il vous plaît sélectionner:"

        ElseIf languagecb.Text = "English" Then
            okbutton.Text = "Next >"
            GroupBox1.Text = "Choose Language"
            Button1.Text = "Close"
            TextBox1.Text = "Please Select:"

        ElseIf languagecb.Text = "Deutsch" Then
            okbutton.Text = "Nächsten >"
            GroupBox1.Text = "Sprache wählen"
            Button1.Text = "Schließen"
            TextBox1.Text = "Bitte wählen:"

        ElseIf languagecb.Text = "Español" Then
            okbutton.Text = "Siguiente >"
            GroupBox1.Text = "Elegir Idioma"
            Button1.Text = "Cerrar"
            TextBox1.Text = "Por Favor Seleccione:"

        ElseIf languagecb.Text = "Italiano" Then
            okbutton.Text = "Prossimo >"
            GroupBox1.Text = "Scegli La Lingua"
            Button1.Text = "Chiudere"
            TextBox1.Text = "Si prega di selezionare:"

        ElseIf languagecb.Text = "Português" Then
            okbutton.Text = "Próxima >"
            GroupBox1.Text = "Escolha O Idioma"
            Button1.Text = "Fechar"
            TextBox1.Text = "Selecione:"

        ElseIf languagecb.Text = "Polski" Then
            okbutton.Text = "Dalej>"
            GroupBox1.Text = "Wybierz język"
            Button1.Text = "Zamknij"
            TextBox1.Text = "Wybierz:"

        End If

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which asks for confirmation and may cancel the close.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


    Private Sub language_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' An invisible form means okbutton has already moved on to the next form, so the close
        ' goes through without a prompt.
        If Me.Visible = False Then Exit Sub

        If languagecb.Text = "" Then
        End If

        ' For a language not listed below, such as an empty selection, both strings stay Nothing.
        Dim stringmsg, stringinfo As String
        If languagecb.Text = "English" Then
            stringmsg = "This will close the Sage X3 Installer"
            stringinfo = "Are you sure?"

        ElseIf languagecb.Text = "Français" Then
            stringmsg = "Ceci fermera le programme d'installation de Sage X3"
            stringinfo = "êtes-vous sûr?"
        ElseIf languagecb.Text = "Deutsch" Then
            stringmsg = "Dies schließt den Sage X3 Installer"
            stringinfo = "Sind Sie sicher?"
        ElseIf languagecb.Text = "Español" Then
            stringmsg = "Esto cerrará el instalador de Sage X3"
            stringinfo = "¿Estás seguro?"
        ElseIf languagecb.Text = "Italiano" Then
            stringmsg = "Questo chiude il programma di installazione Sage X3"
            stringinfo = "Sei sicuro?"
        ElseIf languagecb.Text = "Português" Then
            stringmsg = "Isto irá fechar o Sábio Installer X3"
            stringinfo = "você tem certeza?"
        ElseIf languagecb.Text = "Polski" Then
            stringmsg = "Spowoduje to zamknięcie instalatora Sage X3"
            stringinfo = "Czy na pewno?"
        End If

        ' The Yes/No box is titled with the second string. Yes cleans up and disposes the forms,
        ' and No sets e.Cancel so this form stays open.
        Dim msgResult As MsgBoxResult = MsgBox(stringmsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, stringinfo)
        If msgResult = MsgBoxResult.Yes Then
            'delete the templic folder
            Try

                ' An empty location skips deletion. Otherwise the templic subfolder is removed
                ' with all its contents; for example, D:\Inst gives D:\Inst\templic. Any error,
                ' such as the folder not existing, is ignored.
                If main.serverlocation.Text <> "" Then
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If

            Catch exc As Exception
            End Try
            ' This form is disposed inside its own closing handler, and the preconfig form is
            ' disposed along with it.
            Me.Dispose()
            preconfig.Dispose()

        ElseIf msgResult = MsgBoxResult.No Then

            e.Cancel = True
        End If

    End Sub

End Class
