' Shows the installation-type step, with its captions and its close prompt in the language picked
' on the language form. For a server install, Next checks the registry for a stored server config:
' if one exists it fills the main form's server and client paths from the registry and opens the
' update or upgrade step, and if not it opens the main form. A client install first disables the
' server fields on main and removes the server setup tab from install. Each path hides this form
' before a modal ShowDialog, and that hidden state is what lets the closing handler skip its
' prompt. Confirming a close removes the templic folder under the server path and disposes this
' form and preconfig.
Imports Microsoft.Win32


Public Class choice

    ''' <summary>
    ''' Close raises FormClosing, where the user either confirms or cancels.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click
        Me.Close()
    End Sub

    Private Sub choice_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Once hidden, this form has already handed over to a later step, so it closes without
        ' asking.
        If (Me.Visible = False) Then
            Exit Sub
        End If

        Dim askquestion As New MsgBoxResult
        Dim choice As MsgBoxStyle = MsgBoxStyle.YesNo + MsgBoxStyle.Question

        Dim warningmsg, closeMessagestring As String

        ' If the language text matches none of the five cases, both strings stay Nothing.
        If language.languagecb.Text = "English" Then
            closeMessagestring = "This will close the Sage X3 ERP EDM Installer"
            warningmsg = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            closeMessagestring = "Ceci fermera le programme d'installation de Sage X3 ERP EDM"
            warningmsg = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            closeMessagestring = "Dies schließt den Sage X3 ERP EDM Installer"
            warningmsg = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            closeMessagestring = "Esto cerrará el instalador de Sage X3 ERP EDM"
            warningmsg = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Português" Then
            closeMessagestring = "Isto irá fechar o Sábio Installer X3 ERP EDM"
            warningmsg = "você tem certeza?"
        End If

        ' The MsgBoxResult is compared with DialogResult members below, and both enums give Yes
        ' and No the same values, so the checks hold.
        askquestion = MsgBox(closeMessagestring, choice, warningmsg)

        If askquestion = Windows.Forms.DialogResult.Yes Then

            Try
                ' Errors are ignored, so a missing templic folder never blocks closing. With an
                ' empty server path nothing is deleted.
                If main.serverlocation.Text <> "" Then
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            Catch ex As Exception

            End Try

            ' Disposing this form and preconfig happens only on Yes, and the close goes ahead
            ' because Cancel stays False.
            Me.Dispose()
            preconfig.Dispose()

        ElseIf askquestion = Windows.Forms.DialogResult.No Then
            ' Cancelling keeps the form open on the current step.
            e.Cancel = True
        End If

    End Sub

   
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextbutton.Click


        ' When neither option is checked, Next does nothing.
        If serverchoice.Checked = True Then

            ' Registry.GetValue gives Nothing when the key or the value is missing, and in VB
            ' Nothing equals "", so both cases take the Else branch.
            Dim PathkeyCheck As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\X3Integration", "OutputServerConfig", Nothing)

            If Not PathkeyCheck = "" Then

                Dim key As RegistryKey
                Dim subkey As RegistryKey
                Dim appserverpath As String
                Dim clientpath As String

                key = Registry.CurrentUser
                ' CreateSubKey opens the key, or creates it if absent; it exists here because the
                ' value check above passed.
                subkey = key.CreateSubKey("Software\ElviRa\X3Integration")
                ' A missing ServerPath value returns Nothing, which leaves the text box empty.
                appserverpath = subkey.GetValue("ServerPath")
                subkey.Close()
                main.serverlocation.Text = appserverpath

                key = Registry.CurrentUser
                subkey = key.CreateSubKey("Software\ElviRa\X3Integration")
                clientpath = subkey.GetValue("ClientPath")
                subkey.Close()
                main.clientlocation.Text = clientpath

                ' The apps server name is set to this machine on both server paths.
                install.appsserver.Text = Environment.MachineName


                main.Update()
                main.Refresh()

                ' Hiding first makes Visible False, so a later close of this form skips the
                ' prompt, and ShowDialog blocks until the next step's form closes.
                Me.Hide()
                updateorupgradechoice2.ShowDialog()

            Else
                install.appsserver.Text = Environment.MachineName
                Me.Hide()
                main.ShowDialog()
            End If

        ElseIf clientchoice.Checked = True Then

            Me.Hide()

            ' For a client install, the server path fields on main are disabled and the picture is
            ' hidden before main is shown.
            main.TextBox4.Enabled = False
            main.Button3.Enabled = False
            main.serverlocation.Enabled = False
            main.PictureBox5.Visible = False

            ' RemoveByKey matches the tab page's Name, and if no page has that name, nothing is
            ' removed.
            install.maintabcontrol.TabPages.RemoveByKey("appsserversetup")


            main.ShowDialog()
        End If

        

    End Sub
   

    ''' <summary>
    ''' Each caption follows the language picked earlier, and any other text keeps the captions set
    ''' in the designer.
    ''' </summary>
    Private Sub choice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If language.languagecb.Text = "English" Then
            Label1.Text = "Select the type of installation. If you’re on a server and want to configure both the server and client components (as required) choose Server. If you want to configure the client software only, choose Client. Then click Next."
            serverchoice.Text = "Server Installation"
            clientchoice.Text = "Client Installation"
            nextbutton.Text = "Next >"
            closebutton.Text = "Close"
            GroupBox1.Text = "Choose Type Of Installation"
            GroupBox2.Text = "Information"
        ElseIf language.languagecb.Text = "Français" Then
            Label1.Text = "Sélectionnez le type d'installation. Si vous êtes sur un serveur et si vous souhaitez configurer les deux composants serveur et client (si nécessaire), choisissez Serveur. Si vous voulez seulement configurer le logiciel client, choisissez Client. Cliquez ensuite sur Suivant."
            serverchoice.Text = "Installation du serveur"
            clientchoice.Text = "Installation du client"
            nextbutton.Text = "Suivant >"
            closebutton.Text = "Fermer"
            GroupBox1.Text = "Choisir le type d'installation"
            GroupBox2.Text = "l'information"
        ElseIf language.languagecb.Text = "Deutsch" Then
            Label1.Text = "Wählen Sie die Art der Installation. Wenn Sie auf einem Server und wollen zu konfigurieren sowohl die Server-und Client-Komponenten (je nach Bedarf) wählen Server. Wenn Sie die Client-Software konfigurieren möchten nur, wählen Sie Client. Dann klicken Sie auf Weiter."
            serverchoice.Text = "Server-Installation"
            clientchoice.Text = "Client-Installation"
            nextbutton.Text = "Nächsten >"
            closebutton.Text = "Schließen"
            GroupBox1.Text = "Wählen Sie die Art der Installation"
            GroupBox2.Text = "Information"
        ElseIf language.languagecb.Text = "Español" Then
            Label1.Text = "Seleccione el tipo de instalación. Si está en un servidor y desea configurar componentes tanto de servidor como de cliente (según sea necesario), seleccione Servidor. Si únicamente desea configurar el software de cliente, seleccione Cliente. A continuación, haga clic en Siguiente."
            serverchoice.Text = "Instalación del servidor"
            clientchoice.Text = "Instalación de Cliente"
            nextbutton.Text = "Próximo >"
            closebutton.Text = "Cerrar"
            GroupBox1.Text = "Elija el tipo de instalación"
            GroupBox2.Text = "Información"
        ElseIf language.languagecb.Text = "Português" Then
            Label1.Text = "Selecione o tipo de instalação. Se você estiver em um servidor e quiser configurar o servidor e componentes de cliente (conforme necessário), escolha Server. Se você deseja configurar o software cliente apenas, escolha do cliente. Em seguida, clique em Avançar."
            serverchoice.Text = "Instalação do Servidor"
            clientchoice.Text = "Instalação do cliente"
            nextbutton.Text = "Próximo >"
            closebutton.Text = "Fechar"
            GroupBox1.Text = "Escolha o tipo de instalação"
            GroupBox2.Text = "Informações"
        End If
    End Sub

End Class
