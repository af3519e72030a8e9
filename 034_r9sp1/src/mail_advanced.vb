' Applies three optional mail settings by editing text files in place. A logo URL goes into the
' .def file in the server location's dbpdf folder, four fallback reply addresses go into a new ini
' file in its cemails subfolder, and an authentication method and credentials are patched into
' DbMail.ini in the Windows directory. The TextChanged handlers call small enable/disable helpers,
' so each Apply button becomes clickable only once its fields hold text. Each Apply handler locks
' its group and rewrites the file; on an exception it shows the message and restores the controls,
' and on success only that group's close button comes back. UI strings are chosen from the
' language form's combo box at load and on every apply, and the target folder comes from the main
' form's serverlocation text.
Imports System.IO
Imports System.Threading

''' <summary>
''' Holds no fields of its own; every value it reads lives in designer controls or in controls of
''' the main, install and language forms.
''' </summary>
Public Class mail_advanced

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

    End Sub

    ''' <summary>
    ''' Enables the logo Apply button only when the logo field holds non-whitespace text; e.g. "   "
    ''' trims to length 0 and disables it. The test parses as (Length &gt; 0) = True.
    ''' </summary>
    Private Sub logosettings()
        If Me.logoimage.Text.Trim.Length > 0 = True Then
            maillogoadvancedapply.Enabled = True
        Else
            maillogoadvancedapply.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Uses the same whitespace test as logosettings, but for the preview button; the apply handler
    ''' disables that button directly, and its failure path calls this to restore it.
    ''' </summary>
    Private Sub testlogosettings()
        If Me.logoimage.Text.Trim.Length > 0 = True Then
            testlogo.Enabled = True

        Else
            testlogo.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' All four reply-address fields must hold non-blank text; And evaluates every operand, so one
    ''' blank field, e.g. only sqemail empty, keeps Apply off. Content is not checked here; the
    ''' apply handler does the '@' test.
    ''' </summary>
    Private Sub defreplysettings()
        If poemail.Text.Trim.Length > 0 And siemail.Text.Trim.Length > 0 And soemail.Text.Trim.Length > 0 And sqemail.Text.Trim.Length > 0 Then
            maildefreplyadvancedapply.Enabled = True
        Else
            maildefreplyadvancedapply.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Both username and password must be non-blank to enable the authentication Apply button;
    ''' securitycombo_SelectedIndexChanged overrides this for the option that needs no credentials.
    ''' </summary>
    Private Sub authsettings()
        If authun.Text.Trim.Length > 0 And authpwd.Text.Trim.Length > 0 Then
            mailadvancedapply.Enabled = True
        Else
            mailadvancedapply.Enabled = False
        End If
    End Sub

    Private Sub mailadvanced_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Gives the logo field the initial focus.
        logoimage.Select()

        Dim statuslabeltext As String

        ' Picks the localized idle message; the same five-way language match recurs in every
        ' handler.
        If language.languagecb.Text = "English" Then
            statuslabeltext = "Awaiting user input ..."

        ElseIf language.languagecb.Text = "Français" Then
            statuslabeltext = "Attente de saisies utilisateur ..."

        ElseIf language.languagecb.Text = "Deutsch" Then
            statuslabeltext = "Warten auf Benutzereingaben ..."

        ElseIf language.languagecb.Text = "Español" Then
            statuslabeltext = "Esperando datos introducidos por el usuario ..."

        ElseIf language.languagecb.Text = "Português" Then
            statuslabeltext = "Aguardando a entrada do usuário ..."
        End If
        ToolStripStatusLabel1.Text = statuslabeltext
        Me.Update()


        ' Masks the typed password in the box.
        authpwd.PasswordChar = "*"

        ' ResetText clears only the displayed text; the three options are added here, so indexes
        ' 0, 1 and 2 are what mailadvancedapply_Click and securitycombo_SelectedIndexChanged test.
        securitycombo.ResetText()
        securitycombo.Items.Add("NTLM Enter User Details")
        securitycombo.Items.Add("NTLM Windows User")
        securitycombo.Items.Add("Mail Server Enter User Details")
        ' Setting index 0 raises SelectedIndexChanged, which clears and enables the credential
        ' boxes and turns the authentication Apply button off.
        securitycombo.SelectedIndex = 0

        ' Seeds every fallback address with the install form's reply address; each assignment
        ' raises TextChanged, so defreplysettings enables that Apply button whenever the install
        ' value is non-blank.
        poemail.Text = install.mailserverreplyaddress.Text
        siemail.Text = install.mailserverreplyaddress.Text
        soemail.Text = install.mailserverreplyaddress.Text
        sqemail.Text = install.mailserverreplyaddress.Text

        ' Assigning a sample URL raises logoimage_TextChanged, which enables both the logo Apply
        ' and test buttons from the start.
        logoimage.Text = "http://www.website.com/mylogo.jpg"

        ' Relabels group boxes, captions, buttons and tooltips for the chosen language; English
        ' falls through and keeps the designer's captions.
        If language.languagecb.Text = "English" Then
            'do nothing

        ElseIf language.languagecb.Text = "Français" Then
            email_infogb.Text = "l'information"
            email_info_text.Text = "S'il vous plaît configurer l'une des trois améliorations email optionnels ci-dessous. Consultez la documentation pour plus de détails sur chaque réglage."
            mailadvancedlogogb.Text = "Logo de l'entreprise Lieu"
            plsconfirm.Text = "S'il vous plaît confirmer:"
            ToolTip1.SetToolTip(Me.mailadvancedlogogb, "Ce logo apparaîtra au bas des e-mails sortants")
            ToolTip1.SetToolTip(Me.testlogo, "Test avant d'appliquer assurer qu'il est adapté à vos emails")
            maillogoadvancedapply.Text = "Appliquer"
            maillogoadvancedclose.Text = "Fermer"
            mailadvanceddrgb.Text = "Sauvegarde Répondre adresses e-mail"
            postb.Text = "Bons de commande:"
            sitb.Text = "Factures de vente:"
            sotb.Text = "Commandes clients:"
            sqtb.Text = "Devis client:"
            ToolTip1.SetToolTip(Me.mailadvanceddrgb, "Attribuez une adresse e-mail de réponse sauvegarde à chacun des types de documents sor" & _
                            "tants standards qui seront utilisés si le rapport n'a pas été modifiée")
            maildefreplyadvancedapply.Text = "Appliquer"
            maildefemailadvancedclose.Text = "Fermer"
            authgb.Text = "Email l'authentification Serveur"
            mailserverauthddtb.Text = "l'authentification:"
            mailserverauthun.Text = "Nom d'utilisateur:"
            mailserverauthpw.Text = "Mot de passe:"
            ToolTip1.SetToolTip(Me.authgb, "Si le serveur de messagerie requiert une authentification, entrez les détails")
            mailadvancedapply.Text = "Appliquer"
            mailadvancedclose.Text = "Fermer"
            Me.Update()
        ElseIf language.languagecb.Text = "Deutsch" Then
            email_infogb.Text = "Informationen"
            email_info_text.Text = "Bitte konfigurieren Sie eine der drei optionale E-Mail-Erweiterungen unter. Konsultieren Sie die Dokumentation zu den einzelnen Einstellungen."
            mailadvancedlogogb.Text = "Firmenlogo Ort"
            plsconfirm.Text = "Bitte bestätigen:"
            ToolTip1.SetToolTip(Me.mailadvancedlogogb, "Dieses Logo wird an der Unterseite der ausgehenden E-Mails angezeigt")
            ToolTip1.SetToolTip(Me.testlogo, "Testen Sie vor der Anwendung sichergestellt ist es für Ihre E-Mails geeignet")
            maillogoadvancedapply.Text = "Übernehmen"
            maillogoadvancedclose.Text = "Schließen"
            mailadvanceddrgb.Text = "Backup-Antwort E-Mail-Adressen"
            postb.Text = "Bestellungen:"
            sitb.Text = "Verkauf Rechnungen:"
            sotb.Text = "Kundenaufträge:"
            sqtb.Text = "Verkauf Zitate:"
            ToolTip1.SetToolTip(Me.mailadvanceddrgb, "Sie können Sicherungs Antwort E-Mail-Adresse zu jedem der Standard ausgehende Dokument-" & _
                            "Typen, die verwendet werden, wenn der Bericht nicht geändert worden ist")
            maildefreplyadvancedapply.Text = "Übernehmen"
            maildefemailadvancedclose.Text = "Schließen"
            authgb.Text = "Mail-Server-Authentifizierung"
            mailserverauthddtb.Text = "Authentifizierung:"
            mailserverauthun.Text = "Benutzername:"
            mailserverauthpw.Text = "Kennwort:"
            ToolTip1.SetToolTip(Me.authgb, "Wenn der Mail-Server eine Authentifizierung erfordert, geben Sie die Details")
            mailadvancedapply.Text = "Übernehmen"
            mailadvancedclose.Text = "Schließen"
            Me.Update()
        ElseIf language.languagecb.Text = "Español" Then
            email_infogb.Text = "Información"
            email_info_text.Text = "Por favor, configure cualquiera de las tres mejoras de correo electrónico opcionales a continuación. Consulte la documentación para obtener detalles sobre cada ajuste."
            mailadvancedlogogb.Text = "Company Logo Ubicación"
            plsconfirm.Text = "Confirme por favor:"
            ToolTip1.SetToolTip(Me.mailadvancedlogogb, "Este logotipo aparecerá en la parte inferior de los correos electrónicos salientes")
            ToolTip1.SetToolTip(Me.testlogo, "Prueba antes de aplicar asegurar que es adecuado para su correo electrónico")
            maillogoadvancedapply.Text = "Aplicar"
            maillogoadvancedclose.Text = "Cerrar"
            mailadvanceddrgb.Text = "Predeterminado Respuesta Correo Electrónico"
            postb.Text = "Ordenes de Compra:"
            sitb.Text = "Facturas de venta:"
            sotb.Text = "Órdenes de venta:"
            sqtb.Text = "Citas de ventas:"
            ToolTip1.SetToolTip(Me.mailadvanceddrgb, "Asignar una dirección de correo electrónico de respuesta por defecto a cada uno de los" & _
                            " tipos de documento de salida estándar")
            maildefreplyadvancedapply.Text = "Aplicar"
            maildefemailadvancedclose.Text = "Cerrar"
            authgb.Text = "Autenticación del servidor de correo"
            mailserverauthddtb.Text = "Autenticación:"
            mailserverauthun.Text = "Nombre de usuario:"
            mailserverauthpw.Text = "Contraseña:"
            ToolTip1.SetToolTip(Me.authgb, "Si el servidor de correo requiere autenticación, escriba los detalles")
            mailadvancedapply.Text = "Aplicar"
            mailadvancedclose.Text = "Cerrar"
            Me.Update()
        ElseIf language.languagecb.Text = "Português" Then
            email_infogb.Text = "Informações"
            email_info_text.Text = "Por favor configurar qualquer um dos três melhorias e-mail opcionais abaixo. Consulte a documentação para obter detalhes sobre cada configuração."
            mailadvancedlogogb.Text = "Logo Localização da Empresa"
            plsconfirm.Text = "Por favor, confirme:"
            ToolTip1.SetToolTip(Me.mailadvancedlogogb, "Este logotipo aparecerá en la parte inferior de los correos electrónicos salientes")
            ToolTip1.SetToolTip(Me.testlogo, "Teste antes de aplicar garantindo que é adequado para seus e-mails")
            maillogoadvancedapply.Text = "Aplicar"
            maillogoadvancedclose.Text = "Fechar"
            mailadvanceddrgb.Text = "Endereço de e-mail padrão Responder"
            postb.Text = "Ordens de Compra:"
            sitb.Text = "Faturas de vendas:"
            sotb.Text = "Pedidos de Vendas:"
            sqtb.Text = "Cotações de vendas:"
            ToolTip1.SetToolTip(Me.mailadvanceddrgb, "Atribuir um endereço de e-mail de resposta padrão para cada um dos tipos de documentos" & _
                            " de saída padrão")
            maildefreplyadvancedapply.Text = "Aplicar"
            maildefemailadvancedclose.Text = "Fechar"
            authgb.Text = "Autenticação do servidor de correio"
            mailserverauthddtb.Text = "Autenticação:"
            mailserverauthun.Text = "Usuário:"
            mailserverauthpw.Text = "Senha:"
            ToolTip1.SetToolTip(Me.authgb, "Se o servidor de e-mail requer autenticação, insira os detalhes")
            mailadvancedapply.Text = "Aplicar"
            mailadvancedclose.Text = "Fechar"
            Me.Update()
        End If

        Me.Update()

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which hands focus back to the install form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles maillogoadvancedclose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Applies the logo in two passes over the same .def file: first it uncomments the PRINT_LINE
    ''' directive, then it replaces the [LOGOLOCATION] placeholder with the URL.
    ''' </summary>
    Private Sub maillogoadvancedapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles maillogoadvancedapply.Click

        ' Runs the enable check, then disables the group and its three buttons so none can be
        ' clicked again until the handler restores them.
        logosettings()
        mailadvancedlogogb.Enabled = False
        testlogo.Enabled = False
        maillogoadvancedapply.Enabled = False
        maillogoadvancedclose.Enabled = False

        Dim statuslabeltext, finishedstatus As String


        ' The localized text is shown in the status bar before the first file write.
        If language.languagecb.Text = "English" Then
            statuslabeltext = "Applying settings ..."
        ElseIf language.languagecb.Text = "Français" Then
            statuslabeltext = "Appliquer les changements ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            statuslabeltext = "Anwenden von Änderungen ..."
        ElseIf language.languagecb.Text = "Español" Then
            statuslabeltext = "Aplicar cambios ..."
        ElseIf language.languagecb.Text = "Português" Then
            statuslabeltext = "Aplicando mudanças ..."
        End If
        ToolStripStatusLabel1.Text = statuslabeltext

        Try
            Dim copyfrom As String = main.serverlocation.Text & "\dbpdf\DBPDF.def"
            ' Clears attributes such as read-only so WriteAllText can overwrite the file.
            ' ReadAllText loads it whole, and Replace strips the semicolon from every occurrence,
            ' e.g. ';PRINT_LINE' becomes 'PRINT_LINE'; a file without it is written back
            ' unchanged.
            System.IO.File.SetAttributes(main.serverlocation.Text & "\dbpdf\DBPDF.def", FileAttribute.Normal)
            System.IO.File.WriteAllText(copyfrom, System.IO.File.ReadAllText(copyfrom).Replace(";PRINT_LINE", "PRINT_LINE"))
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            mailadvancedlogogb.Enabled = True
            logosettings()
            testlogosettings()
            maillogoadvancedclose.Enabled = True
            Exit Sub
        End Try

        ' Blocks the UI thread for one second between the two rewrites of the same file.
        Thread.Sleep(1000)

        Try
            Dim copyto2 As String = main.serverlocation.Text & "\dbpdf\DBPDF.def"
            System.IO.File.SetAttributes(main.serverlocation.Text & "\dbpdf\DBPDF.def", FileAttribute.Normal)
            ' Replace swaps every [LOGOLOCATION] token for the logo text as typed. Once it is
            ' substituted the token is gone, so a later apply with another URL finds nothing to
            ' replace and rewrites the file unchanged.
            System.IO.File.WriteAllText(copyto2, System.IO.File.ReadAllText(copyto2).Replace("[LOGOLOCATION]", logoimage.Text))
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            mailadvancedlogogb.Enabled = True
            logosettings()
            testlogosettings()
            maillogoadvancedclose.Enabled = True
            Exit Sub
        End Try

        ' The sleeps block the UI thread, so the message loop cannot paint; each Me.Update forces
        ' a repaint so the progress bar visibly moves from 30 to 100.
        Me.Update()
        ToolStripToolStripProgressBar1.Value = 30
        Thread.Sleep(2000)
        Me.Update()
        ToolStripToolStripProgressBar1.Value = 100
        Me.Update()
        ' Only close is re-enabled on success; the logo group and its Apply and test buttons stay
        ' disabled while the form is open.
        maillogoadvancedclose.Enabled = True
        Me.Update()

        If language.languagecb.Text = "English" Then
            finishedstatus = "Settings applied."
        ElseIf language.languagecb.Text = "Français" Then
            finishedstatus = "Appliquer les changements ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            finishedstatus = "Anwenden von Änderungen ..."
        ElseIf language.languagecb.Text = "Español" Then
            finishedstatus = "Aplicar cambios ..."
        ElseIf language.languagecb.Text = "Português" Then
            finishedstatus = "Aplicando mudanças ..."
        End If
        ToolStripStatusLabel1.Text = finishedstatus
        ' Moves focus on to the reply-address section.
        poemail.Focus()
        Me.Update()
    End Sub
    ''' <summary>
    ''' Patches authentication into DbMail.ini by uncommenting its auth lines: the combo index picks
    ''' the method (0 and 1 NTLM, 2 LOGIN) and whether the typed credentials are appended after the
    ''' '=' signs.
    ''' </summary>
    Private Sub mailadvancedapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailadvancedapply.Click

        authsettings()
        authgb.Enabled = False
        mailadvancedapply.Enabled = False
        mailadvancedclose.Enabled = False

        Dim statuslabeltext, default_file, windir, finishedstatus As String

        ' SystemRoot is the Windows directory, e.g. C:\Windows, which gives C:\Windows\DbMail.ini.
        windir = Environment.GetEnvironmentVariable("SystemRoot")
        default_file = windir & "\DbMail.ini"

        Try
        ' Each statement rereads and rewrites the whole file, so if a later one throws, earlier
        ' replacements are already saved. For index 0 with username u, ';AuthMethod=NONE' becomes
        ' 'AuthMethod=NTLM' and ';AuthUsername=' becomes 'AuthUsername=u'.
        If securitycombo.SelectedIndex = 0 Then
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthMethod=NONE", "AuthMethod=NTLM"))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthUsername=", "AuthUsername=" & authun.Text))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthPassword=", "AuthPassword=" & authpwd.Text))

        ElseIf securitycombo.SelectedIndex = 1 Then
            ' Windows-user NTLM: the lines are only uncommented, so username and password stay
            ' empty.
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthMethod=NONE", "AuthMethod=NTLM"))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthUsername=", "AuthUsername="))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthPassword=", "AuthPassword="))

        ElseIf securitycombo.SelectedIndex = 2 Then
            ' Mail-server login: method LOGIN with the credentials written into the ini exactly as
            ' typed.
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthMethod=NONE", "AuthMethod=LOGIN"))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthUsername=", "AuthUsername=" & authun.Text))
            System.IO.File.WriteAllText(default_file, System.IO.File.ReadAllText(default_file).Replace(";AuthPassword=", "AuthPassword=" & authpwd.Text))

        End If
        Catch ex As Exception
            ' On failure this restores all three controls and exits before the progress display.
            ToolStripStatusLabel1.Text = ex.Message
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            authgb.Enabled = True
            mailadvancedapply.Enabled = True
            mailadvancedclose.Enabled = True
            Exit Sub
        End Try

        ' Unlike the logo handler, this sets the status text only after the file writes succeed.
        If language.languagecb.Text = "English" Then
            statuslabeltext = "Applying settings ..."
        ElseIf language.languagecb.Text = "Français" Then
            statuslabeltext = "Appliquer les changements ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            statuslabeltext = "Anwenden von Änderungen ..."
        ElseIf language.languagecb.Text = "Español" Then
            statuslabeltext = "Aplicar cambios ..."
        ElseIf language.languagecb.Text = "Português" Then
            statuslabeltext = "Aplicando mudanças ..."
        End If
        ToolStripStatusLabel1.Text = statuslabeltext
        Me.Update()

        ToolStripToolStripProgressBar1.Value = 30
        Thread.Sleep(2000)
        Me.Update()
        ToolStripToolStripProgressBar1.Value = 100
        Me.Update()
        ' Only close returns on success; the authentication group and its Apply button stay
        ' disabled.
        mailadvancedclose.Enabled = True
        Me.Update()

        If language.languagecb.Text = "English" Then
            finishedstatus = "Settings applied."
        ElseIf language.languagecb.Text = "Français" Then
            finishedstatus = "Appliquer les changements ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            finishedstatus = "Anwenden von Änderungen ..."
        ElseIf language.languagecb.Text = "Español" Then
            finishedstatus = "Aplicar cambios ..."
        ElseIf language.languagecb.Text = "Português" Then
            finishedstatus = "Aplicando mudanças ..."
        End If
        ToolStripStatusLabel1.Text = finishedstatus
        Me.Update()

    End Sub

    ''' <summary>
    ''' Each of the three groups has its own close button, and all of them close the form.
    ''' </summary>
    Private Sub maildefemailadvancedclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles maildefemailadvancedclose.Click
        Close()
    End Sub
    Private Sub mailadvancedclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mailadvancedclose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Any edit to the logo URL re-evaluates both logo buttons.
    ''' </summary>
    Private Sub logoimage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles logoimage.TextChanged
        logosettings()
        testlogosettings()
    End Sub
    ''' <summary>
    ''' Each address field re-evaluates the shared four-field rule for the reply Apply button.
    ''' </summary>
    Private Sub poemail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poemail.TextChanged
        defreplysettings()
    End Sub
    Private Sub siemail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles siemail.TextChanged
        defreplysettings()
    End Sub
    Private Sub soemail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles soemail.TextChanged
        defreplysettings()
    End Sub
    Private Sub sqemail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sqemail.TextChanged
        defreplysettings()
    End Sub
    ''' <summary>
    ''' Each credential field re-evaluates the two-field rule for the authentication Apply button.
    ''' </summary>
    Private Sub authun_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles authun.TextChanged
        authsettings()
    End Sub
    Private Sub authpwd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles authpwd.TextChanged
        authsettings()
    End Sub

    ''' <summary>
    ''' Previews the logo by starting iexplore.exe with the URL as its argument; any exception from
    ''' Process.Start, such as the executable not being found, gives the same message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testlogo.Click
        testlogosettings()

        Try
            System.Diagnostics.Process.Start("iexplore.exe", logoimage.Text)
        Catch ex As Exception
            MsgBox("ERROR: Internet Explorer not found, please use an alterative browser to test")
        End Try
    End Sub

    ''' <summary>
    ''' Returns focus to the install form's mailnextbutton whichever close button or title-bar
    ''' action closed this form.
    ''' </summary>
    Private Sub mail_advanced_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        install.mailnextbutton.Focus()
    End Sub

    ''' <summary>
    ''' Index 1 uses the Windows account, so the credential boxes are cleared and locked and Apply
    ''' is enabled with no input; any other index clears the boxes and leaves Apply off until
    ''' authsettings sees both filled.
    ''' </summary>
    Private Sub securitycombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles securitycombo.SelectedIndexChanged
        If securitycombo.SelectedIndex = 1 Then
            authun.Enabled = False
            authpwd.Enabled = False
            ' Clearing the text raises TextChanged, whose authsettings call disables Apply; the
            ' enable on the next lines must stay after these clears or it would be undone.
            authun.Text = ""
            authpwd.Text = ""
            mailadvancedapply.Enabled = True
            Me.Update()
        Else
            authun.Enabled = True
            authpwd.Enabled = True
            authun.Text = ""
            authpwd.Text = ""
            mailadvancedapply.Enabled = False
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Writes the four fallback reply addresses as KEY:value lines to defaultreplyemails.ini in the
    ''' cemails folder, after a minimal format check.
    ''' </summary>
    Private Sub maildefreplyadvancedapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles maildefreplyadvancedapply.Click
        defreplysettings()
        ' The only content check is that each address contains '@'; e.g. 'a@' passes, while a
        ' field without '@' sends control to the error message.
        If poemail.Text.Contains("@") And siemail.Text.Contains("@") And soemail.Text.Contains("@") And sqemail.Text.Contains("@") Then

            Dim statuslabeltext, finishedstatus, failedstatus, failedmsg As String
            Dim directoryexists, fileexists As Boolean
            Dim dir As String

            mailadvanceddrgb.Enabled = False
            maildefreplyadvancedapply.Enabled = False
            maildefemailadvancedclose.Enabled = False
            Me.Update()

            ' These paths use DBPDF while the logo handler uses dbpdf; Windows paths ignore case,
            ' so both name the same folder. The cemails subfolder is created when it is missing.
            directoryexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DBPDF\cemails")
            If directoryexists Then
                'do nothing
            Else

                My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DBPDF\cemails")
            End If

            ' An existing ini is deleted first and a failed delete is ignored; the
            ' StreamWriter(String) constructor then creates or overwrites the file in either case.
            fileexists = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\DBPDF\cemails\defaultreplyemails.ini")
            If fileexists Then
                Try
                    My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DBPDF\cemails\defaultreplyemails.ini")
                Catch ex As Exception
                End Try
            Else
                'do nothing
            End If


            Try
                Dim fsv1 As String = main.serverlocation.Text & "\DBPDF\cemails\defaultreplyemails.ini"
                Dim sw As StreamWriter
                ' lines(3) declares four elements, indexes 0 to 3, one per document type, e.g.
                ' 'SOEMAILADDRESS:' followed by the sales order address.
                Dim lines(3) As String
                lines(0) = "POEMAILADDRESS:" & poemail.Text
                lines(1) = "SIEMAILADDRESS:" & siemail.Text
                lines(2) = "SOEMAILADDRESS:" & soemail.Text
                lines(3) = "SQEMAILADDRESS:" & sqemail.Text
                sw = New StreamWriter(fsv1)
                For I As Integer = 0 To 3
                    sw.WriteLine(lines(I))
                Next
                ' Close flushes the buffered lines and releases the file.
                sw.Close()
                Thread.Sleep(500)
            Catch ex As Exception
                ' On a write failure the group and both buttons come back so the user can retry.
                ToolStripStatusLabel1.Text = ex.Message
                MsgBox(ex.Message, MsgBoxStyle.Critical)
                mailadvanceddrgb.Enabled = True
                maildefreplyadvancedapply.Enabled = True
                maildefemailadvancedclose.Enabled = True
                Exit Sub
            End Try


            If language.languagecb.Text = "English" Then
                statuslabeltext = "Applying settings ..."
            ElseIf language.languagecb.Text = "Français" Then
                statuslabeltext = "Appliquer les changements ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                statuslabeltext = "Anwenden von Änderungen ..."
            ElseIf language.languagecb.Text = "Español" Then
                statuslabeltext = "Aplicar cambios ..."
            ElseIf language.languagecb.Text = "Português" Then
                statuslabeltext = "Aplicando mudanças ..."
            End If
            ToolStripStatusLabel1.Text = statuslabeltext
            Me.Update()

            ToolStripToolStripProgressBar1.Value = 30
            Thread.Sleep(2000)
            Me.Update()
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()
            ' Only close is re-enabled; the reply group and its Apply button stay disabled after
            ' success.
            maildefemailadvancedclose.Enabled = True
            Me.Update()

            If language.languagecb.Text = "English" Then
                finishedstatus = "Settings applied."
            ElseIf language.languagecb.Text = "Français" Then
                finishedstatus = "Appliquer les changements ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                finishedstatus = "Anwenden von Änderungen ..."
            ElseIf language.languagecb.Text = "Español" Then
                finishedstatus = "Aplicar cambios ..."
            ElseIf language.languagecb.Text = "Português" Then
                finishedstatus = "Aplicando mudanças ..."
            End If
            ToolStripStatusLabel1.Text = finishedstatus
            ' Moves focus on to the authentication section.
            securitycombo.Focus()
            Me.Update()

        Else

            Dim failedmsg As String

            If language.languagecb.Text = "English" Then
                failedmsg = "ERROR: One or more email address values are invalid. Please try again."
                Me.Update()
            ElseIf language.languagecb.Text = "Français" Then
                failedmsg = "ERREUR: Une ou plusieurs valeurs email ne sont pas valides. S'il vous plaît essayez de nouveau."
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                failedmsg = "ERROR: Ein oder mehrere E-Mail-Adresse Werte sind ungültig. Bitte versuchen Sie es erneut."
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                failedmsg = "ERROR: Los valores de una o más direcciones de correo electrónico son válidas. Por favor, inténtelo de nuevo."
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                failedmsg = "ERRO: valores um ou mais endereços de e-mail são inválidos. Por favor, tente novamente."
                Me.Update()
            End If
            ' vbCr appends a carriage return to the message; nothing is written and the group
            ' stays enabled so the addresses can be corrected.
            MsgBox(failedmsg & vbCr, MsgBoxStyle.Critical)

        End If
    End Sub
End Class
