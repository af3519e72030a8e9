''' <summary>
''' Lets the user pick a folder of licence files, copies that folder's files into a templic folder
''' under the server location held on the main form, and adapts the later install form to what was
''' copied. The browse handler fills licencelocation, and its TextChanged event drives the apply
''' button through UpdateButtonStatusLICENCING. Apply needs at least one .cal file. It then checks
''' templic for three marker files, removes tab pages from install.subtabcontrol and sets this
''' form's title, after which Next hides this form and shows the install form modally. User-facing
''' strings are chosen by comparing language.languagecb.Text with language names, and closing asks
''' for confirmation and deletes templic on Yes.
''' </summary>
Public Class newlicencing

    Private Sub UpdateButtonStatusLICENCING()
        ' Trimming means a path made only of spaces leaves the button disabled, for example "   "
        ' has trimmed length 0.
        licencingapplybutton.Enabled = (licencelocation.Text.Trim().Length > 0)
    End Sub

    Private Sub licencingapplybutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles licencingapplybutton.Click

        Dim piexists As Boolean
        Dim edmexists As Boolean
        Dim eddexists As Boolean

        ' Reapplies the text-length rule before work starts; the button is normally already in
        ' this state because TextChanged calls the same method.
        UpdateButtonStatusLICENCING()

        Try
            ' Clears any templic folder left by an earlier apply so that, when the delete
            ' succeeds, no files from a previous licence folder remain for the checks below; the
            ' empty Catch ignores errors such as the folder not existing on a first run.
            My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try


        Dim mycol As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        ' Only the top level of the chosen folder is searched, so a folder whose .cal files sit in
        ' a subfolder counts as having none and goes to the error branch.
        mycol = My.Computer.FileSystem.GetFiles(licencelocation.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.cal")

        If mycol.Count > 0 Then

            ToolStripStatusLabel1.Text = ""
            ' Disabling the whole form blocks further clicks while the handler runs; the Update
            ' calls repaint at once because the handler holds the UI thread, including during the
            ' Sleep pauses, so the form would otherwise not redraw until the end.
            Enabled = False
            Update()

            ' The progress values 10, 40, 80 and 100 are fixed steps set between stages, not
            ' measured from the copy.
            ToolStripToolStripProgressBar1.Value = 10
            Update()
            System.Threading.Thread.Sleep(2000)

            Try
                ' Recreates the folder just deleted; a failure here is ignored, and the copies
                ' below then throw and are caught.
                My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\templic")
            Catch ex As Exception

            End Try

            Try
                Dim FileName As String

                ' Copies every file at the top level of the licence folder, not only .cal files,
                ' overwriting same-named files in templic. Because the Try encloses the whole
                ' loop, an exception from one copy ends the loop, the files after it are not
                ' copied, and the handler still goes on to the checks.
                For Each FileName In System.IO.Directory.GetFiles(licencelocation.Text, "*.*")
                    If System.IO.File.Exists(FileName) Then
                        Dim BaseFileName As String = String.Empty
                        Dim NewFileName As String = String.Empty

                        BaseFileName = System.IO.Path.GetFileName(FileName)
                        NewFileName = main.serverlocation.Text & "\templic\" & BaseFileName
                        System.IO.File.Copy(FileName, NewFileName, True)
                    End If
                Next
            Catch ex As Exception

            End Try


            ToolStripToolStripProgressBar1.Value = 40
            Update()


            'Decide whether to install PIA or not

            piexists = FileIO.FileSystem.FileExists(main.serverlocation.Text & "\templic\dbcapture.key")
            ' Each marker file's absence removes one tab page from the install form by its key;
            ' pages are only removed here and never added back, so a later apply that finds more
            ' marker files does not restore a page removed earlier.
            If piexists = False Then
                install.subtabcontrol.TabPages.RemoveByKey("PIASettings")
            End If


            'Decide whether to install EDM or not
            edmexists = FileIO.FileSystem.FileExists(main.serverlocation.Text & "\templic\dbarchive.key")

            If edmexists = False Then
                install.subtabcontrol.TabPages.RemoveByKey("Database")
            End If

            'Decide whether to invoke fax setup or not
            eddexists = FileIO.FileSystem.FileExists(main.serverlocation.Text & "\templic\SolviFen.exe")

            If eddexists = False Then
                install.subtabcontrol.TabPages.RemoveByKey("FaxSettings")
            End If

            System.Threading.Thread.Sleep(1000)
            ToolStripToolStripProgressBar1.Value = 80
            Update()

            System.Threading.Thread.Sleep(1000)
            ToolStripToolStripProgressBar1.Value = 100
            Update()

            ' Six of the eight combinations of the three flags set a title; the two where
            ' dbcapture.key is present but dbarchive.key is absent match no branch and leave the
            ' title unchanged. For example, with only dbarchive.key and SolviFen.exe present,
            ' piexists is False and the other two are True, giving the second title.
            If piexists = True And eddexists = True And edmexists = True Then
                Me.Text = "EDD with faxing / EDM / PIA"
                Me.Update()
            ElseIf piexists = False And eddexists = True And edmexists = True Then
                Me.Text = "EDD with faxing / EDM"
                Me.Update()
            ElseIf piexists = True And eddexists = False And edmexists = True Then
                Me.Text = "EDD without faxing / EDM / PIA"
                Me.Update()
            ElseIf piexists = False And eddexists = False And edmexists = True Then
                Me.Text = "EDD without faxing / EDM"
                Me.Update()
            ElseIf piexists = False And eddexists = False And edmexists = False Then
                Me.Text = "EDD without faxing"
                Me.Update()
            ElseIf piexists = False And eddexists = True And edmexists = False Then
                Me.Text = "EDD with faxing"
                Me.Update()
            End If

            Dim Caption As String
            Dim Message As String

            ' Message stays Nothing when the language text matches none of the five names, and the
            ' status label is given that value.
            If language.languagecb.Text = "English" Then
                Caption = "Licence files applied successfully."
                Message = "Operation complete. Click Next > to continue"

            ElseIf language.languagecb.Text = "Français" Then
                Caption = "Les fichiers de licence ont été appliqués avec succès."
                Message = "Opération terminée. Cliquez sur Suivant > pour continuer"

            ElseIf language.languagecb.Text = "Español" Then
                Caption = "Los archivos de licencia se han aplicado correctamente."
                Message = "Operación completada. Haga clic en Siguiente > para continuar"

            ElseIf language.languagecb.Text = "Deutsch" Then
                Caption = "Licence Dateien erfolgreich angewendet."
                Message = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"


            ElseIf language.languagecb.Text = "Português" Then
                Caption = "Arquivos de licença aplicada com êxito."
                Message = "Operação completa. Clique em Próximo > para continuar"

            End If

            ToolStripStatusLabel1.Text = Message
            ToolStripToolStripProgressBar1.Value = 100
            ' Re-enables the form but leaves apply disabled, so Next is the way forward; choosing
            ' another folder re-enables apply through TextChanged.
            Enabled = True
            licencingapplybutton.Enabled = False
            nextbutton.Enabled = True
            Update()


        Else

            If language.languagecb.Text = "English" Then
                ' No .cal file was found at the top level, so nothing was copied and templic stays
                ' deleted from the start of the handler; for a language outside the five names no
                ' message is shown.
                MsgBox("ERROR: No licence files found in the " & licencelocation.Text & " folder, please try again.")

            ElseIf language.languagecb.Text = "Français" Then
                MsgBox("ERREUR: Aucun fichier de licence trouvés dans le" & licencelocation.Text & " dossier, s'il vous plaît essayer à nouveau.")


            ElseIf language.languagecb.Text = "Español" Then
                MsgBox("ERROR: No hay archivos de licencia se encuentran en la carpeta " & licencelocation.Text & ", por favor intente de nuevo.")

            ElseIf language.languagecb.Text = "Deutsch" Then
                MsgBox("FEHLER: Keine Lizenzdateien im Ordner " & licencelocation.Text & " gefunden, bitte versuchen Sie es erneut.")


            ElseIf language.languagecb.Text = "Português" Then
                MsgBox("ERRO: Não há arquivos de licença encontrados na pasta " & licencelocation.Text & ",por favor, tente novamente.")

            End If

            ' Clearing the path fires TextChanged, whose trimmed-length check disables the apply
            ' button until a new folder is chosen.
            licencelocation.Text = ""
            ToolStripStatusLabel1.Text = ""
            Update()

        End If

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextbutton.Click

        ' Hiding rather than closing keeps this form alive while the install form is shown
        ' modally; because the form is then not visible, FormClosing exits early without the
        ' confirmation prompt.
        Me.Hide()
        install.ShowDialog()

    End Sub

    Private Sub newlicencing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Both buttons start disabled: apply waits for a folder and Next waits for a successful
        ' apply.
        licencingapplybutton.Enabled = False
        nextbutton.Enabled = False

        ' Only four languages are relabelled here; for English, or any other text, the controls
        ' keep their designer values.
        If language.languagecb.Text = "Français" Then

            ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."
            GroupBox1.Text = "d'informations"
            Label1.Text = "Après réception de vos fichiers de licences, les décompresser. Accédez à l'emplacement et cliquez sur Appliquer. S'assurer que les licences devraient afficher dans l'étiquette de la fenêtre ci-dessus et lorsque vous êtes satisfait, cliquez sur Suivant >"
            GroupBox2.Text = "Confirmer le nouveau Lieu de licence des fichiers"
            licencingapplybutton.Text = "Appliquer"
            nextbutton.Text = "Suivant >"
            closebutton.Text = "Fermer"
            Me.Update()

        ElseIf language.languagecb.Text = "Deutsch" Then

            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
            GroupBox1.Text = "Informationen"
            Label1.Text = "Nach Erhalt Ihrer Lizenzdateien entpacken sie. Suchen Sie den Speicherort und klicken Sie auf Anwenden. Sicherstellen, dass die erwarteten Lizenzen werden in der Label-Fenster oben und wenn zufrieden, klicken Sie auf Nächsten >"
            GroupBox2.Text = "Confirm neue Lizenzdateien location"
            licencingapplybutton.Text = "Übernehmen"
            nextbutton.Text = "Nächsten >"
            closebutton.Text = "Schließen"
            Me.Update()

        ElseIf language.languagecb.Text = "Español" Then
            ToolStripStatusLabel1.Text = "Esperando la entrada del usuario ..."
            GroupBox1.Text = "Información"
            Label1.Text = "Después de recibir los archivos de licencia, descomprimirlos. Vaya a la ubicación y haga clic en Aplicar. Asegúrese de que las licencias que se espera se muestran en la ventana Label y por encima cuando esté satisfecho, haga clic en Siguiente >"
            GroupBox2.Text = "Confirmar archivos de licencia nueva ubicación"
            licencingapplybutton.Text = "Aplicar"
            nextbutton.Text = "Siguiente >"
            closebutton.Text = "Cerrar"
            Me.Update()


        ElseIf language.languagecb.Text = "Português" Then
            ToolStripStatusLabel1.Text = "À espera de entrada do usuário ..."
            GroupBox1.Text = "informação"
            Label1.Text = "Depois de receber os seus arquivos de licença, descompacte-los. Navegue até o local e clique em Aplicar. Garantir as licenças esperados exibir na etiqueta da janela acima e quando estiver satisfeito, clique em Próximo >"
            GroupBox2.Text = "Confirmar nova licença de localização de arquivos"
            licencingapplybutton.Text = "Aplicar"
            nextbutton.Text = "Próximo >"
            closebutton.Text = "Fechar"
            Me.Update()
        End If

        Me.Update()

    End Sub

    Private Sub newlicencebrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newlicencebrowse.Click
        Dim Caption As String

        ' The user can only pick an existing folder, not create one from the dialog.
        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.ShowDialog()

        ' After a Cancel, SelectedPath keeps its previous value, so a first Cancel gives an empty
        ' string and a later Cancel keeps the folder chosen before. Assigning the text fires
        ' TextChanged, which already sets the apply button from its length.
        licencelocation.Text = FolderBrowserDialog1.SelectedPath

        ' The backslash test tells a real path from no selection: any folder such as C:\Licences
        ' contains one, while the empty string left by a first Cancel does not.
        If licencelocation.Text.Contains("\") Then

            If language.languagecb.Text = "English" Then
                Caption = "Licence folder location confirmed."

            ElseIf language.languagecb.Text = "Français" Then
                Caption = "Permis confirmé emplacement du dossier."

            ElseIf language.languagecb.Text = "Español" Then
                Caption = "Ubicación Licencia carpeta confirmado."

            ElseIf language.languagecb.Text = "Deutsch" Then
                Caption = "Licence Ordner bestätigt."

            ElseIf language.languagecb.Text = "Português" Then
                Caption = "Localização da pasta de licença confirmada."
            End If

            ToolStripStatusLabel1.Text = Caption
            licencingapplybutton.Enabled = True
            Me.Update()

        Else

            Dim Message As String

            If language.languagecb.Text = "English" Then
                'Setting the Message to be displayed in the message box.
                Message = "ERROR: No folder selected, please try again."

            ElseIf language.languagecb.Text = "Français" Then
                'Setting the Message to be displayed in the message box.
                Message = "ERREUR: Aucun dossier sélectionné, s'il vous plaît essayez de nouveau."

            ElseIf language.languagecb.Text = "Español" Then
                'Setting the Message to be displayed in the message box.
                Message = "ERROR: No carpeta seleccionada, por favor, inténtelo de nuevo."

            ElseIf language.languagecb.Text = "Deutsch" Then
                'Setting the Message to be displayed in the message box.
                Message = "ERROR: Kein Ordner ausgewählt haben, versuchen Sie es erneut."

            ElseIf language.languagecb.Text = "Português" Then
                'Setting the Message to be displayed in the message box.
                Message = "ERRO: Nenhuma pasta selecionada, por favor tente novamente."

            End If

            ' The dialog is reopened once; the new path is not tested again here, but assigning it
            ' fires TextChanged, which re-enables apply when the path is non-blank despite the
            ' disabling just above.
            MsgBox(Message)
            licencingapplybutton.Enabled = False
            FolderBrowserDialog1.ShowDialog()

            licencelocation.Text = FolderBrowserDialog1.SelectedPath

        End If


    End Sub

    Private Sub closebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click
        ' Close raises FormClosing below, where the user's No answer cancels it.
        Me.Close()
    End Sub

    Private Sub newlicencing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim Caption As String
        Dim Message As String


        ' Skips the prompt when the form is hidden, such as after Next has hidden it and the form
        ' is later closed.
        If Me.Visible = False Then : Exit Sub : End If

        If language.languagecb.Text = "" Then : End If


        If language.languagecb.Text = "English" Then
            'Setting the message to be displayed in the message box.
            Message = "This will close the Sage X3 Installer"
            'Setting the caption of the message box.
            Caption = "Are you sure?"

        ElseIf language.languagecb.Text = "Français" Then
            'Setting the message to be displayed in the message box.
            Message = "Ceci fermera le programme d'installation de Sage X3"
            'Setting the caption of the message box.
            Caption = "êtes-vous sûr?"

        ElseIf language.languagecb.Text = "Deutsch" Then
            'Setting the message to be displayed in the message box.
            Message = "Dies schließt den Sage X3 Installer"
            'Setting the caption of the message box.
            Caption = "Sind Sie sicher?"

        ElseIf language.languagecb.Text = "Español" Then
            'Setting the message to be displayed in the message box.
            Message = "Esto cerrará el instalador de Sage X3"
            'Setting the caption of the message box.
            Caption = "¿Estás seguro?"

        ElseIf language.languagecb.Text = "Português" Then
            'Setting the message to be displayed in the message box.
            Message = "Isto irá fechar o Sábio Installer X3"
            'Setting the caption of the message box.
            Caption = "você tem certeza?"

        End If

        'Setting the MsgBoxStyle so that the message box will display buttons to the user allowing the user to choose yes or no
        Select Case MsgBox(Message, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Caption)
            Case MsgBoxResult.Yes 'Option Yes was chosen or Enter was pressed as the Yes button is the default
                'Erase any files written temporarily for the licencing
                Try
                    ' Removes the copied licence files only once the user confirms; errors such as
                    ' a missing folder are ignored, and the form and preconfig are then disposed.
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch
                End Try
                Me.Dispose()
                'Close the pre configuration form
                preconfig.Dispose()

            Case MsgBoxResult.No 'Option No was chosen
                ' Cancelling keeps the form open with its current state, including any files
                ' already in templic.
                e.Cancel = True

        End Select

    End Sub

    Private Sub licencelocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles licencelocation.TextChanged
        ' Keeps apply's enabled state tied to whether the path box holds non-blank text, whatever
        ' set the text: browsing, the failure branch or typing.
        UpdateButtonStatusLICENCING()

    End Sub
End Class
