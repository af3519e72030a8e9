' Copies licence files with the .cal extension from a folder the user picks into a licence folder
' under the server path, then stops and starts a Windows service. newlicencebrowse_Click fills
' licencelocation. Its TextChanged handler keeps the apply button enabled only for non-blank text.
' The apply handler does the copy, the service stop and start and the progress display on the UI
' thread. The server root is read from a ServerPath value in the current user's registry, and
' every message is chosen by the text of language.languagecb. Closing asks for confirmation and
' removes a temporary folder, while the back button only hides the form.
Imports Microsoft.Win32
Imports System

Public Class updatelicences

    ''' <summary>
    ''' Enables apply only when the path has a non-blank character, so "   " trims to length 0 and
    ''' disables it. TextChanged calls this, so every assignment to licencelocation.Text, including
    ''' those made by this form's own code, re-evaluates the button.
    ''' </summary>
    Private Sub UpdateButtonStatusLICENCING()
        licencingapplybutton.Enabled = (licencelocation.Text.Trim.Length > 0)
    End Sub
    ''' <summary>
    ''' Runs the whole apply sequence synchronously on the UI thread: list the .cal files, copy
    ''' them, stop and start the service, and step the progress bar through 10, 40, 60, 80 and 100.
    ''' The Sleep calls add about five seconds during which the form handles no input, which is why
    ''' Me.Update follows each visible change to force a repaint.
    ''' </summary>
    Private Sub licencingapplybutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles licencingapplybutton.Click
        UpdateButtonStatusLICENCING()

        ' Disabling all three buttons before the work starts blocks a second apply or a navigation
        ' mid-sequence; each of the three exit paths below re-enables close and back.
        closebutton.Enabled = False
        licencingapplybutton.Enabled = False
        backbutton.Enabled = False

        ' Forces an immediate repaint so the disabled buttons show before the blocking work below.
        Me.Update()

        Try

            ' Only the top level of the chosen folder is searched, so .cal files in subfolders are
            ' ignored. An invalid or missing path throws here and lands in the outer Catch, which
            ' shows the same "no licence files" message as an empty folder.
            Dim port1files As System.Collections.ObjectModel.ReadOnlyCollection(Of System.String) _
                = My.Computer.FileSystem.GetFiles(licencelocation.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.cal")

            If port1files.Count > 0 Then

                ToolStripStatusLabel1.Text = ""
                Me.Update()

                ' Clears the status text and sets the first progress step before a two-second
                ' pause.
                ToolStripToolStripProgressBar1.Value = 10
                Me.Update()

                System.Threading.Thread.Sleep(2000)

                Dim sourcepath1 As String

                '/// GRAB THE REGISTRY SETTINGS FOR THE CURRENT USER ///'
                '//////////////////////////////////////////////////////'

                Dim currentuser As RegistryKey
                currentuser = Registry.CurrentUser
                Dim currentkey As RegistryKey
                ' CreateSubKey opens the key if it exists and creates it otherwise, so this call
                ' succeeds on a machine without the key, but GetValue then returns Nothing for
                ' ServerPath.
                currentkey = currentuser.CreateSubKey("Software\ElviRa\X3Integration")
                Dim convertvalue1 As String
                convertvalue1 = CStr(currentkey.GetValue("ServerPath"))

                sourcepath1 = convertvalue1

                Try

                    Dim allfiles() As String
                    ' The folder is listed a second time here; the collection from the first
                    ' listing is used only for its count.
                    allfiles = System.IO.Directory.GetFiles(licencelocation.Text, "*.cal")

                    Dim s As String
                    For Each s In allfiles


                        ' Guards against a file that was removed between listing and copying.
                        If System.IO.File.Exists(s) Then
                            Dim myfilename1 As String = String.Empty
                            myfilename1 = System.IO.Path.GetFileName(s)

                            Dim myfilename2 As String = String.Empty
                            ' The target is built by plain concatenation. For example, ServerPath
                            ' "E:\srv" and source "D:\lic\a.cal" give "E:\srv\DbLogin\CALS\a.cal".
                            myfilename2 = sourcepath1 + "\DbLogin\CALS\" + myfilename1

                            ' Overwrite True replaces a same-named licence already in the target
                            ' folder. An exception on any file ends the loop and skips the
                            ' remaining files, but it is caught just below, so the service restart
                            ' still runs.
                            System.IO.File.Copy(s, myfilename2, True)

                        End If

                    Next

                Catch ex As Exception

                End Try


                ToolStripToolStripProgressBar1.Value = 40
                Me.Update()

                Try

                    ' Stops the service and waits up to 10 seconds, TimeSpan(0, 0, 10), for
                    ' Stopped. A stop failure or a timeout throws and is caught locally, so the
                    ' start step below runs either way.
                    Dim dbloginserver As New ServiceProcess.ServiceController
                    dbloginserver.ServiceName = "dbloginserver"
                    Dim timeout1 As New TimeSpan(0, 0, 10)
                    dbloginserver.Stop()
                    dbloginserver.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, timeout1)
                    Me.Update()

                Catch ex As Exception

                End Try

                ' Each Sleep blocks the UI thread for one second between progress steps.
                System.Threading.Thread.Sleep(1000)

                ToolStripToolStripProgressBar1.Value = 60
                Me.Update()

                Try

                    ' A new controller starts the service and gives it up to 10 seconds to reach
                    ' Running. Errors here are also caught, so the progress and the message below
                    ' do not depend on whether the service started.
                    Dim dbloginserver As New ServiceProcess.ServiceController
                    dbloginserver.ServiceName = "dbloginserver"
                    Dim timeout1 As New TimeSpan(0, 0, 10)
                    dbloginserver.Start()
                    dbloginserver.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeout1)
                    Me.Update()

                Catch ex As Exception

                End Try

                System.Threading.Thread.Sleep(1000)

                ToolStripToolStripProgressBar1.Value = 80
                Me.Update()

                System.Threading.Thread.Sleep(1000)

                ToolStripToolStripProgressBar1.Value = 100
                Me.Update()


                Dim labelstatusmessage1AWAITING As String

                ' The status text is picked by exact match of language.languagecb.Text against the
                ' five language names.
                If language.languagecb.Text = "English" Then
                    labelstatusmessage1AWAITING = "Licence files applied successfully."
                ElseIf language.languagecb.Text = "Français" Then
                    labelstatusmessage1AWAITING = "Les fichiers de licence ont été appliqués avec succès."
                ElseIf language.languagecb.Text = "Español" Then
                    labelstatusmessage1AWAITING = "Los archivos de licencia se han aplicado correctamente."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    labelstatusmessage1AWAITING = "Licence Dateien erfolgreich angewendet."
                ElseIf language.languagecb.Text = "Português" Then
                    labelstatusmessage1AWAITING = "Arquivos de licença aplicada com êxito."
                End If

                ToolStripStatusLabel1.Text = labelstatusmessage1AWAITING

                ToolStripToolStripProgressBar1.Value = 100

                closebutton.Enabled = True
                backbutton.Enabled = True

                Me.Update()

            Else

                ' Reached when the folder exists but holds no top-level .cal files. The user sees
                ' an error box, the path is cleared and the status returns to the waiting text.
                If language.languagecb.Text = "English" Then
                    MsgBox("ERROR: No licence files found in the " + licencelocation.Text + " folder, please try again." & vbCr, MsgBoxStyle.Critical)
                ElseIf language.languagecb.Text = "Français" Then
                    MsgBox("ERREUR: Aucun fichier de licence trouvés dans le " + licencelocation.Text + " dossier, s'il vous plaît essayer à nouveau." & vbCr, MsgBoxStyle.Critical)
                ElseIf language.languagecb.Text = "Español" Then
                    MsgBox("ERROR: No hay archivos de cal que se encuentran en el " + licencelocation.Text + " carpeta, por favor intente de nuevo." & vbCr, MsgBoxStyle.Critical)
                ElseIf language.languagecb.Text = "Deutsch" Then
                    MsgBox("FEHLER: Keine cal Dateien in der " + licencelocation.Text + " Ordner gefunden, bitte versuchen Sie es erneut." & vbCr, MsgBoxStyle.Critical)
                ElseIf language.languagecb.Text = "Português" Then
                    MsgBox("ERRO: Nenhum arquivo cal encontrados no " + licencelocation.Text + " pasta, por favor, tente novamente." & vbCr, MsgBoxStyle.Critical)
                End If

                ' Clearing the path fires TextChanged, which disables apply through
                ' UpdateButtonStatusLICENCING; the explicit False set further down gives the same
                ' state.
                licencelocation.Text = ""
                ToolStripStatusLabel1.Text = ""

                Dim buttonstatusmessageLICENCINGAWAITING As String

                If language.languagecb.Text = "English" Then
                    buttonstatusmessageLICENCINGAWAITING = "Awaiting user input ..."
                ElseIf language.languagecb.Text = "Français" Then
                    buttonstatusmessageLICENCINGAWAITING = "Attente de saisies utilisateur ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    buttonstatusmessageLICENCINGAWAITING = "Warten auf Benutzereingaben ..."
                ElseIf language.languagecb.Text = "Español" Then
                    buttonstatusmessageLICENCINGAWAITING = "Esperando datos introducidos por el usuario ..."
                ElseIf language.languagecb.Text = "Português" Then
                    buttonstatusmessageLICENCINGAWAITING = "Aguardando a entrada do usuário ..."
                End If
                ToolStripStatusLabel1.Text = buttonstatusmessageLICENCINGAWAITING

                closebutton.Enabled = True
                licencingapplybutton.Enabled = False
                backbutton.Enabled = True

                Me.Update()

                Me.Update()

            End If

        Catch ex As Exception

            ' Any exception escaping the steps above, such as a bad path from GetFiles, is
            ' reported with the same text as an empty folder. The form is then reset exactly as in
            ' the Else branch.
            If language.languagecb.Text = "English" Then
                MsgBox("ERROR: No licence files found in the " + licencelocation.Text + " folder, please try again." & vbCr, MsgBoxStyle.Critical)
            ElseIf language.languagecb.Text = "Français" Then
                MsgBox("ERREUR: Aucun fichier de licence trouvés dans le " + licencelocation.Text + " dossier, s'il vous plaît essayer à nouveau." & vbCr, MsgBoxStyle.Critical)
            ElseIf language.languagecb.Text = "Español" Then
                MsgBox("ERROR: No hay archivos de cal que se encuentran en el " + licencelocation.Text + " carpeta, por favor intente de nuevo." & vbCr, MsgBoxStyle.Critical)
            ElseIf language.languagecb.Text = "Deutsch" Then
                MsgBox("FEHLER: Keine cal Dateien in der " + licencelocation.Text + " Ordner gefunden, bitte versuchen Sie es erneut." & vbCr, MsgBoxStyle.Critical)
            ElseIf language.languagecb.Text = "Português" Then
                MsgBox("ERRO: Nenhum arquivo cal encontrados no " + licencelocation.Text + " pasta, por favor, tente novamente." & vbCr, MsgBoxStyle.Critical)
            End If

            licencelocation.Text = ""
            ToolStripStatusLabel1.Text = ""

            Dim buttonstatusmessageLICENCINGAWAITING As String

            If language.languagecb.Text = "English" Then
                buttonstatusmessageLICENCINGAWAITING = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                buttonstatusmessageLICENCINGAWAITING = "Attente de saisies utilisateur ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                buttonstatusmessageLICENCINGAWAITING = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Español" Then
                buttonstatusmessageLICENCINGAWAITING = "Esperando datos introducidos por el usuario ..."
            ElseIf language.languagecb.Text = "Português" Then
                buttonstatusmessageLICENCINGAWAITING = "Aguardando a entrada do usuário ..."
            End If
            ToolStripStatusLabel1.Text = buttonstatusmessageLICENCINGAWAITING

            closebutton.Enabled = True
            licencingapplybutton.Enabled = False
            backbutton.Enabled = True

            Me.Update()

            Me.Update()

        End Try
    End Sub

    ''' <summary>
    ''' Hides this form and shows install modally, so the call returns only when that dialog closes.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Hide()
        install.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sets the captions for French, German, Spanish and Portuguese. For English or any other value
    ''' no branch runs, so the controls keep their current captions. Apply starts disabled until a
    ''' folder is chosen.
    ''' </summary>
    Private Sub newlicencing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        backbutton.Enabled = True
        licencingapplybutton.Enabled = False

        Me.Update()

        If language.languagecb.Text = "Français" Then

            ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."
            GroupBox1.Text = "d'informations"
            Label1.Text = "Quand vous aurez reçu vos fichiers de licence, décompressez-les. Naviguez jusqu'à l'emplacement de décompression puis cliquez sur Appliquer. Vérifiez que personne n'utilise le système. Les services devront être redémarrés. Avant de continuer, vérifiez que vous êtes sur le serveur d'installation du logiciel."
            GroupBox2.Text = "Confirmer le nouveau Lieu de licence des fichiers"
            licencingapplybutton.Text = "Appliquer"
            closebutton.Text = "Fermer"
            backbutton.Text = "< Retour"

            Me.Update()

        ElseIf language.languagecb.Text = "Deutsch" Then

            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
            GroupBox1.Text = "Informationen"
            Label1.Text = "Entpacken Sie die erhaltenen Lizenzdateien. Gehen Sie zum entsprechenden Pfad und klicken Sie auf „Anwenden. Vergewissern Sie sich, dass niemand das System benutzt, da die Dienste einen Neustart erfordern. Bevor Sie fortfahren, müssen Sie auf dem Server sein, auf dem die Software installiert ist."
            GroupBox2.Text = "Confirm neue Lizenzdateien location"
            licencingapplybutton.Text = "Übernehmen"
            closebutton.Text = "Schließen"
            backbutton.Text = "< Zurück"

            Me.Update()

        ElseIf language.languagecb.Text = "Español" Then

            ToolStripStatusLabel1.Text = "Esperando la entrada del usuario ..."
            GroupBox1.Text = "Información"
            Label1.Text = "Tras recibir sus archivos de licencia, descomprímalos. Desplácese hasta la ubicación y, a continuación, haga clic en Aplicar. Asegúrese de que nadie esté utilizando el sistema; los servicios requieren que reinicie el equipo. Asegúrese de que se encuentra en el mismo servidor en el que esté instalado el software antes de continuar."
            GroupBox2.Text = "Confirmar archivos de licencia nueva ubicación"
            licencingapplybutton.Text = "Aplicar"
            closebutton.Text = "Cerrar"
            backbutton.Text = "< Atrás"

            Me.Update()

        ElseIf language.languagecb.Text = "Português" Then

            ToolStripStatusLabel1.Text = "À espera de entrada do usuário ..."
            GroupBox1.Text = "Informação"
            Label1.Text = "Depois de receber os seus arquivos de licença, descompactá-los. Navegue até o local e clique em Aplicar. Ninguém Claro utiliza os serviços do sistema exige a reinicialização. Certo você é no software do servidor mesmo está instalado antes de continuar."

            GroupBox2.Text = "Confirmar nova licença de localização de arquivos"
            licencingapplybutton.Text = "Aplicar"
            closebutton.Text = "Fechar"
            backbutton.Text = "< Voltar"

            Me.Update()

        End If

        Me.Update()

    End Sub
    ''' <summary>
    ''' Shows the folder picker and copies its SelectedPath into licencelocation, which fires
    ''' TextChanged before the check below. A path counts as chosen when it contains a backslash, so
    ''' cancelling with an empty SelectedPath goes to the error branch.
    ''' </summary>
    Private Sub newlicencebrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newlicencebrowse.Click

        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.ShowDialog()
        licencelocation.Text = FolderBrowserDialog1.SelectedPath

        If licencelocation.Text.Contains("\") = True Then

            Dim locationmessageLicence As String

            If language.languagecb.Text = "English" Then
                locationmessageLicence = "Licence folder location confirmed."
            ElseIf language.languagecb.Text = "Français" Then
                locationmessageLicence = "Permis confirmé emplacement du dossier."
            ElseIf language.languagecb.Text = "Español" Then
                locationmessageLicence = "Ubicación Licencia carpeta confirmado."
            ElseIf language.languagecb.Text = "Deutsch" Then
                locationmessageLicence = "Licence Ordner bestätigt."
            ElseIf language.languagecb.Text = "Português" Then
                locationmessageLicence = "Localização da pasta de licença confirmada."
            End If

            ToolStripStatusLabel1.Text = locationmessageLicence
            licencingapplybutton.Enabled = True

            Me.Update()

        Else

            Dim nofoldermessageLicence As String

            If language.languagecb.Text = "English" Then
                nofoldermessageLicence = "ERROR: No folder selected, please try again."
            ElseIf language.languagecb.Text = "Français" Then
                nofoldermessageLicence = "ERREUR: Aucun dossier sélectionné, s'il vous plaît essayez de nouveau."
            ElseIf language.languagecb.Text = "Español" Then
                nofoldermessageLicence = "ERROR: No carpeta seleccionada, por favor, inténtelo de nuevo."
            ElseIf language.languagecb.Text = "Deutsch" Then
                nofoldermessageLicence = "ERROR: Kein Ordner ausgewählt haben, versuchen Sie es erneut."
            ElseIf language.languagecb.Text = "Português" Then
                nofoldermessageLicence = "ERRO: Nenhuma pasta selecionada, por favor tente novamente."
            End If

            ' After the error box the picker is shown again. Setting licencelocation.Text
            ' afterwards fires TextChanged, which re-enables apply for any non-blank path even
            ' though the line above set it False.
            MsgBox(nofoldermessageLicence)
            licencingapplybutton.Enabled = False
            FolderBrowserDialog1.ShowDialog()
            licencelocation.Text = FolderBrowserDialog1.SelectedPath


        End If

    End Sub

    Private Sub closebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for every close, including Me.Close from closebutton. A hidden form returns at once, so
    ''' forms hidden by the back button close without the prompt.
    ''' </summary>
    Private Sub newlicencing_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Visible = False Then Exit Sub

        If language.languagecb.Text = "" Then
        End If

        Dim msg1 As String
        Dim msg2 As String

        ' msg2 becomes the prompt and msg1 the title of the Yes/No box.
        If language.languagecb.Text = "English" Then
            msg2 = "This will close the Sage X3 Installer"
            msg1 = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            msg2 = "Ceci fermera le programme d'installation de Sage X3"
            msg1 = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            msg2 = "Dies schließt den Sage X3 Installer"
            msg1 = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            msg2 = "Esto cerrará el instalador de Sage X3"
            msg1 = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Português" Then
            msg2 = "Isto irá fechar o Sábio Installer X3"
            msg1 = "você tem certeza?"
        End If

        Dim Result As MsgBoxResult = MsgBox(msg2, MsgBoxStyle.Question + MsgBoxStyle.YesNo, msg1)

        If Result = MsgBoxResult.Yes Then

            Try
                ' Deletes a templic folder, with all its contents, under the path held by
                ' main.serverlocation. Any failure, such as the folder not existing, is ignored so
                ' the close continues.
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text + "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try

            ' Yes disposes this form and the preconfig form; No sets Cancel so this form stays
            ' open.
            Me.Dispose()
            preconfig.Dispose()

        ElseIf Result = MsgBoxResult.No Then
            e.Cancel = True
        End If
    End Sub

   
    ''' <summary>
    ''' Keeps apply in step with the path text, whether the user typed it or code set it.
    ''' </summary>
    Private Sub licencelocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles licencelocation.TextChanged
        UpdateButtonStatusLICENCING()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start("services.msc", ProcessWindowStyle.Maximized)
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so FormClosing and its prompt do not run, then shows
    ''' updateorupgradechoice2 without blocking.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backbutton.Click
        Me.Hide()
        updateorupgradechoice2.Show()
    End Sub
End Class
