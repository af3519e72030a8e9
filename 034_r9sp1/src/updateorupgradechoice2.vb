''' <summary>
''' Presents the installer step shown once an existing server installation has been detected. The
''' user picks one of three paths: apply extra licences, update the system, or upgrade to add
''' components. On load it focuses the licence option and rewrites the captions and the upgrade
''' tooltip from the text of language.languagecb, and every message in the class is localized the
''' same way. Next hides this form, shows a localized notice and then opens the matching form
''' modally. Every close goes through FormClosing, which asks for confirmation, removes the templic
''' folder under main.serverlocation on Yes, and disposes both this form and preconfig.
''' </summary>
Public Class updateorupgradechoice2

    ''' <summary>
    ''' When True, FormClosing returns at once, so the form closes with no prompt, no templic
    ''' cleanup and no disposal of preconfig.
    ''' </summary>
    Private abortProgram As Boolean = False

    Private Sub updateorupgradechoice2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Puts focus on the licence-update option, which is the first of the three options that
        ' nextbutton_Click tests.
        addlicsradiobutton.Select()

        ' Languages are matched by exact comparison with the combo box text, so any spelling or
        ' accent difference falls through every branch. English keeps the designer captions and
        ' only adds the tooltip. A language with no branch here, such as Italiano or Polski (which
        ' FormClosing does handle), keeps the designer captions and gets no tooltip.
        If language.languagecb.Text = "English" Then 'default, do not change
            ToolTip1.SetToolTip(Me.upgraderb, "This option can also be used to continue a partial installation")
        ElseIf language.languagecb.Text = "Français" Then
            ' Each non-English branch sets the same eight items: the group caption, the info text,
            ' the three option labels, the upgrade tooltip and the two button captions.
            Me.infogb.Text = "l'information"
            Me.infotext.Text = "Une installation existante du serveur a été détecté. S'il vous plaît faites votre choix parmi les options ci-dessous. Lorsque vous êtes satisfait, cliquez sur Suivant > pour continuer."
            addlicsradiobutton.Text = "Mettez à jour vos licences"
            updaterb.Text = "Mettez à jour votre système"
            upgraderb.Text = "Améliorez votre système pour ajouter des fonctionnalités supplémentaires"
            ToolTip1.SetToolTip(Me.upgraderb, "Cette option peut également être utilisée pour continuer une installation partielle")
            nextbutton.Text = "Suivant >"
            closebutton.Text = "Fermer"
        ElseIf language.languagecb.Text = "Español" Then
            Me.infogb.Text = "Información"
            Me.infotext.Text = "Una instalación de servidor existente que se ha detectado. Por favor haga su selección de las siguientes opciones. Una vez satisfecho, haga clic en Siguiente > para continuar."
            addlicsradiobutton.Text = "Actualice sus licencias"
            updaterb.Text = "Actualice su sistema"
            upgraderb.Text = "Actualice su sistema para agregar funcionalidad adicional"
            ToolTip1.SetToolTip(Me.upgraderb, "Esta opción también se puede utilizar para seguir una instalación parcial")
            nextbutton.Text = "Siguiente >"
            closebutton.Text = "Cerrar"
        ElseIf language.languagecb.Text = "Deutsch" Then
            Me.infogb.Text = "Informationen"
            Me.infotext.Text = "Eine bestehende Server-Installation erkannt wurde. Bitte treffen Sie Ihre Auswahl aus den folgenden Optionen. Wenn Sie damit zufrieden, klicken Sie auf Nächsten > um fortzufahren."
            addlicsradiobutton.Text = "Aktualisieren Sie Ihre Lizenzen"
            updaterb.Text = "Aktualisieren Sie Ihr System"
            upgraderb.Text = "Aktualisieren Sie Ihr System um zusätzliche Funktionen hinzuzufügen"
            ToolTip1.SetToolTip(Me.upgraderb, "Diese Option kann auch verwendet werden, um eine partielle Installation fortzusetzen")
            nextbutton.Text = "Nächsten >"
            closebutton.Text = "Schließen"
        ElseIf language.languagecb.Text = "Português" Then
            Me.infogb.Text = "Informações"
            Me.infotext.Text = "Uma instalação existente foi detectado. Por favor, faça a sua seleção das opções abaixo. Quando estiver satisfeito, clique em Próximo > para continuar."
            addlicsradiobutton.Text = "Atualize suas licenças"
            updaterb.Text = "Atualize seu sistema"
            upgraderb.Text = "Atualizar o sistema para adicionar funcionalidade adicional"
            ToolTip1.SetToolTip(Me.upgraderb, "Esta opção pode também ser usado para continuar uma instalação parcial")
            nextbutton.Text = "Próximo >"
            closebutton.Text = "Fechar"
        End If
    End Sub

    ''' <summary>
    ''' Runs for every close of the form, including Me.Close from closebutton_Click, so the
    ''' confirmation and cleanup live here rather than in the button handler.
    ''' </summary>
    Private Sub updateorupgradechoice2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If abortProgram = True Then
            Exit Sub
        End If

        Dim msgtext As String
        Dim msgtitle As String
        Dim msgstyle As MsgBoxStyle
        Dim response As MsgBoxResult

        ' Uses the same exact-match language test as Load but covers seven languages, including
        ' Italiano and Polski.
        If language.languagecb.Text = "English" Then
            msgtext = "This will close the Sage X3 Installer"
            msgtitle = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            msgtext = "Ceci fermera le programme d'installation de Sage X3"
            msgtitle = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            msgtext = "Dies schließt den Sage X3 Installer"
            msgtitle = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            msgtext = "Esto cerrará el instalador de Sage X3"
            msgtitle = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Italiano" Then
            msgtext = "Questo chiude il programma di installazione Sage X3"
            msgtitle = "Sei sicuro?"
        ElseIf language.languagecb.Text = "Português" Then
            msgtext = "Isto irá fechar o Sábio Installer X3"
            msgtitle = "você tem certeza?"
        ElseIf language.languagecb.Text = "Polski" Then
            msgtext = "Spowoduje to zamknięcie instalatora Sage X3"
            msgtitle = "Czy na pewno?"
        End If

        ' Yes is the default button, so pressing Enter confirms the close. With YesNo only Yes or
        ' No can come back, so the two branches below cover every answer.
        msgstyle = MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo
        response = MsgBox(msgtext, msgstyle, msgtitle)
        If response = MsgBoxResult.Yes Then
            ' Cleanup
            Try
                ' Removes the templic folder beneath the path typed in main.serverlocation,
                ' together with all its contents. Any exception, such as the folder not existing,
                ' is swallowed so the close still goes ahead.
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text + "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                ' We do not care if this fails or not
            End Try
            ' Disposes this form and then preconfig. This happens inside FormClosing, only after
            ' the user has agreed to exit.
            Dispose()
            preconfig.Dispose()
        ElseIf response = MsgBoxResult.No Then
            ' User chose No, so do not exit the program
            e.Cancel = True
        End If
    End Sub

    Private Sub closebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click
        ' Routes through FormClosing, so this button gets the same confirm-and-cleanup behaviour
        ' as the window's own close box.
        Me.Close()
    End Sub

    Private Sub nextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextbutton.Click
        ' Exactly one branch runs, tested in the order licence, update, upgrade. Each branch hides
        ' this form before its notice, so only the notice and then the next form are visible. Hide
        ' does not raise FormClosing, so no prompt or cleanup happens here.
        If addlicsradiobutton.Checked = True Then
            Dim msgtext As String
            Dim msgtext2 As String
            Dim licform As updatelicences

            Me.Hide()

            If language.languagecb.Text = "English" Then
                msgtext = "The following screen will allow you to apply additional licences to your system."
                msgtext2 = "Please ensure you have your new licences uncompressed and they are accessible to this server."
            ElseIf language.languagecb.Text = "Français" Then
                msgtext = "L'écran suivant vous permettra d'appliquer des licences supplémentaires à votre système."
                msgtext2 = "S'il vous plaît vous assurer d'avoir vos nouvelles licences non compressé et ils sont accessibles à ce serveur."
            ElseIf language.languagecb.Text = "Español" Then
                msgtext = "La siguiente pantalla le permitirá solicitar licencias adicionales a su sistema."
                msgtext2 = "Por favor, asegúrese de tener sus nuevas licencias sin comprimir y son accesibles a este servidor."
            ElseIf language.languagecb.Text = "Deutsch" Then
                msgtext = "Der folgende Bildschirm ermöglicht es Ihnen, zusätzliche Lizenzen für Ihr System gelten."
                msgtext2 = "Bitte stellen Sie sicher haben Sie Ihre neue Lizenzen unkomprimiert und sie zugänglich zu diesem Server sind."
            ElseIf language.languagecb.Text = "Português" Then
                msgtext = "A tela a seguir permitem que você aplique licenças adicionais para o sistema."
                msgtext2 = "Por favor, verifique se você tem as suas novas licenças não-comprimido e eles são acessíveis a este servidor."
            End If

            ' The two vbCr between the sentences leave a blank line, e.g. English shows the
            ' "following screen" sentence, an empty line, then the "ensure you have your new
            ' licences" sentence. Unlike the closing prompt, this box has no title or icon.
            MsgBox(msgtext + vbCr + vbCr + msgtext2 + vbCr)
            licform = New updatelicences
            ' ShowDialog blocks until the licence form closes. Afterwards this form stays hidden,
            ' since nothing here shows it again.
            licform.ShowDialog()

        ElseIf updaterb.Checked = True Then
            Dim msgtext As String
            Dim msgtext2 As String
            Dim updform As updatemode

            Me.Hide()

            ' This notice tells the user to follow documentation after the update, while the
            ' upgrade branch instead says that licences and the update are applied as part of its
            ' process.
            If language.languagecb.Text = "English" Then
                msgtext = "The following screen will update the server components of your Sage ERP EDD / EDM / PIA installation."
                msgtext2 = "When completed ensure to refer to documentation to complete the process."
            ElseIf language.languagecb.Text = "Français" Then
                msgtext = "L'écran suivant mettra à jour les composants de serveur de votre installation de Sage ERP EDD / EDM / PIA."
                msgtext2 = "Une fois terminé assurer de se référer à la documentation pour compléter le processus."
            ElseIf language.languagecb.Text = "Español" Then
                msgtext = "La siguiente pantalla se actualizarán los componentes del servidor de instalación Sage ERP EDD / EDM / PIA."
                msgtext2 = "Cuando se haya completado garantizar consultar la documentación para completar el proceso."
            ElseIf language.languagecb.Text = "Deutsch" Then
                msgtext = "Der folgende Bildschirm wird die Server-Komponenten Ihres Sage ERP EDD / EDM / PIA-Installation zu aktualisieren."
                msgtext2 = "Wenn Sie fertig sind, um zu gewährleisten, um Dokumentation, um den Vorgang abzuschließen."
            ElseIf language.languagecb.Text = "Português" Then
                msgtext = "A tela a seguir irá atualizar os componentes do servidor de sua instalação Sage ERP EDD / EDM / PIA."
                msgtext2 = "Quando concluído garantir para se referir a documentação para concluir o processo."
            End If

            ' Uses the same two-paragraph layout as the licence notice, after which updatemode
            ' opens modally.
            MsgBox(msgtext + vbCr + vbCr + msgtext2 + vbCr)
            updform = New updatemode
            updform.ShowDialog()

        ElseIf upgraderb.Checked = True Then
            Dim msgtext As String
            Dim msgtext2 As String
            Dim msgtext3 As String
            Dim upgradeform As upgrademode

            Me.Hide()

            If language.languagecb.Text = "English" Then
                msgtext = "The following screen will allow additional server components to be installed."
                msgtext2 = "As part of this process your new licences will be applied and if not already, the system will be updated automatically."
                msgtext3 = "Please ensure you have your new licences uncompressed and they are accessible to this server."
            ElseIf language.languagecb.Text = "Français" Then
                msgtext = "L'écran suivant vous permettra de composants de serveurs supplémentaires à installer."
                msgtext2 = "Dans le cadre de ce processus vos nouvelles licences seront appliquées et si ce n'est pas déjà fait, le système sera mis à jour automatiquement."
                msgtext3 = "S'il vous plaît vous assurer d'avoir vos nouvelles licences non compressé et ils sont accessibles à ce serveur."
            ElseIf language.languagecb.Text = "Español" Then
                msgtext = "La siguiente pantalla le permitirá componentes de servidor adicionales que se instalarán."
                msgtext2 = "Como parte de este proceso se aplicarán las nuevas licencias y si no ya, el sistema se actualizará automáticamente."
                msgtext3 = "Por favor, asegúrese de tener sus nuevas licencias sin comprimir y son accesibles a este servidor."
            ElseIf language.languagecb.Text = "Deutsch" Then
                msgtext = "Der folgende Bildschirm wird es weitere Server-Komponenten installiert werden."
                msgtext2 = "Als Teil dieses Prozesses Ihre neue Lizenzen angewendet werden, und wenn nicht bereits, wird das System automatisch aktualisiert."
                msgtext3 = "Bitte stellen Sie sicher haben Sie Ihre neue Lizenzen unkomprimiert und sie zugänglich zu diesem Server sind."
            ElseIf language.languagecb.Text = "Português" Then
                msgtext = "A tela a seguir irá permitir que os componentes adicionais do servidor para ser instalado."
                msgtext2 = "Como parte deste processo de suas novas licenças serão aplicadas e, se não tiver, o sistema será atualizado automaticamente."
                msgtext3 = "Por favor, verifique se você tem as suas novas licenças não-comprimido e eles são acessíveis a este servidor."
            End If

            ' Shows three paragraphs separated by blank lines: what the next screen installs, that
            ' licences and the update are applied as part of it, and the reminder to have licences
            ' uncompressed and reachable from the server.
            MsgBox(msgtext + vbCr + vbCr + msgtext2 + vbCr + vbCr + msgtext3 + vbCr)
            upgradeform = New upgrademode
            ' As in the other branches, control returns here only after the upgrade form closes,
            ' and this form remains hidden.
            upgradeform.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Shows the choice form while leaving this form as it is, neither hidden nor closed, so both
    ''' can be open together.
    ''' </summary>
    Private Sub backbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        choice.Show()
    End Sub
End Class
