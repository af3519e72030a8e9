' Manages the installer form's option controls and its close confirmation. The delivery and
' fax-prefix choices show or hide their matching input fields. Dragging the polling trackbar
' copies its value into the polling textbox and writes a status message in the language picked on
' the language form. Closing asks for confirmation unless abortProgram is already set. On Yes it
' removes the templic folder under the server location from the main form and disposes this form
' and preconfig; on No it cancels the close.
Partial Public Class install
    Inherits System.Windows.Forms.Form

    '**********************************************************************************************
    Private Sub deliverychoice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deliverychoice.SelectedIndexChanged
        ' Only the exact texts "MAPI" and "SMTP" change visibility; any other text leaves mapiname
        ' as it was.
        If deliverychoice.Text = "MAPI" Then
            mapiname.Visible = True
        ElseIf deliverychoice.Text = "SMTP" Then
            mapiname.Visible = False
        End If
    End Sub
    Private Sub faxprefixcb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles faxprefixcb.SelectedIndexChanged
        ' Index 0 hides the prefix textbox and index 1 shows it; any other index, including -1
        ' when nothing is selected, leaves it unchanged.
        If faxprefixcb.SelectedIndex = 0 Then
            faxprefixtb.Visible = False
        ElseIf faxprefixcb.SelectedIndex = 1 Then
            faxprefixtb.Visible = True
        End If
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' The value is copied into the textbox first so the status text below reads the same
        ' number; for example, a value of 30 in English gives "Polling <folder> every 30 seconds."
        pdfpollingtb.Text = CStr(TrackBar1.Value)
        ' Each supported interface language has its own branch for the status label text.
        If language.languagecb.Text = "English" Then
            ToolStripStatusLabel1.Text = "Polling " + importfolder.Text + " every " + pdfpollingtb.Text + " seconds."
        ElseIf language.languagecb.Text = "Français" Then
            ToolStripStatusLabel1.Text = "Scruter le dossier " + importfolder.Text + " toutes les " + pdfpollingtb.Text + " secondes"
        ElseIf language.languagecb.Text = "Deutsch" Then
            ToolStripStatusLabel1.Text = "Überprüfen " + importfolder.Text + " alle " + pdfpollingtb.Text + " sekunden"
        ElseIf language.languagecb.Text = "Español" Then
            ToolStripStatusLabel1.Text = "Comprobación de " + importfolder.Text + " cada " + pdfpollingtb.Text + " segundos"
        ElseIf language.languagecb.Text = "Português" Then
            ToolStripStatusLabel1.Text = "Verificando " + importfolder.Text + " a cada " + pdfpollingtb.Text + " segundos"
        ElseIf language.languagecb.Text = "Italiano" Then
            ToolStripStatusLabel1.Text = "Controllo di " + importfolder.Text + " ogni " + pdfpollingtb.Text + " secondi"
        ElseIf language.languagecb.Text = "Polski" Then
            ToolStripStatusLabel1.Text = "Sprawdzanie " + importfolder.Text + " co " + pdfpollingtb.Text + " sekund"
        End If
        ' Update makes the form handle pending repaints at once, so the label keeps pace while the
        ' thumb is dragged.
        Update()
    End Sub
    '**********************************************************************************************
    Private Sub install_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When abortProgram is True, the form closes without a prompt and the temporary folder is
        ' left alone.
        If abortProgram = True Then Exit Sub
        Dim what2do, abortmsg As String
        If language.languagecb.Text = "English" Then
            abortmsg = "This will close the Sage X3 Installer"
            what2do = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            abortmsg = "Ceci fermera le programme d'installation de Sage X3"
            what2do = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            abortmsg = "Dies schließt den Sage X3 Installer"
            what2do = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            abortmsg = "Esto cerrará el instalador de Sage X3"
            what2do = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Italiano" Then
            abortmsg = "Questo chiude il programma di installazione Sage X3"
            what2do = "Sei sicuro?"
        ElseIf language.languagecb.Text = "Português" Then
            abortmsg = "Isto irá fechar o Sábio Installer X3"
            what2do = "você tem certeza?"
        ElseIf language.languagecb.Text = "Polski" Then
            abortmsg = "Spowoduje to zamknięcie instalatora Sage X3"
            what2do = "Czy na pewno?"
        End If
        ' The YesNo style limits the answer to Yes or No, so exactly one branch below runs.
        Dim response As Microsoft.VisualBasic.MsgBoxResult = MsgBox(abortmsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, what2do)

        If response = MsgBoxResult.Yes Then ' User chose Yes.
            Try
                ' Any error while deleting templic, such as the folder not existing, is ignored so
                ' that closing still goes ahead.
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text + "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try

            ' This form and preconfig are disposed only after the temporary folder has been dealt
            ' with.
            Me.Dispose()
            preconfig.Dispose()
        ElseIf response = MsgBoxResult.No Then ' User chose No.
            ' Setting Cancel keeps the installer open with all its entered values.
            e.Cancel = True ' cancels the closing event.
        End If
    End Sub


End Class
