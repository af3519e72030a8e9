' Drives the licence-upgrade step of the wizard. The Browse handler takes a folder of .cal licence
' files and copies it to a temporary templic folder under the main form's server location. It then
' checks four module folders under the registry ServerPath and four matching licence files,
' showing each result as an icon and a translated label. Those labels are read back to decide
' whether the .cal files go into DbLogin\CALS and the dbloginserver service is restarted. Close
' asks for confirmation, deletes templic and disposes this form and two other wizard forms, while
' Back only hides this form; every visible string is picked from the text of the shared language
' combo box.
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.IO
Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Public Class upgrademode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole analysis runs on the UI thread, so each Sleep blocks input and the form stays
    ''' unresponsive for more than ten seconds in total. The outcome is not kept in variables: the
    ''' eight installed/found labels hold it, and the final test compares their text against the
    ''' translated words.
    ''' </summary>
    Private Sub newlicencebrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newlicencebrowse.Click

        FolderBrowserDialog1.ShowNewFolderButton = False
        ' The dialog result is ignored. On Cancel, SelectedPath keeps its earlier value, so an
        ' earlier choice is analysed again. With no earlier choice the text box becomes empty and
        ' the outer Else shows the no-licence message.
        FolderBrowserDialog1.ShowDialog()
        licencelocation.Text = FolderBrowserDialog1.SelectedPath

        'server location

        If licencelocation.Text <> String.Empty Then
            ' Only the top level of the chosen folder is searched, so .cal files in subfolders do
            ' not count. The Count test below needs at least one match.
            Dim mylicence As ReadOnlyCollection(Of String) = _
My.Computer.FileSystem.GetFiles(licencelocation.Text, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.cal")
            If mylicence.Count > 0 Then

                ' A path without a directory separator is treated as no folder selected. The dialog opens
                ' again, but it only refills the text box, and analysis waits for the next Browse
                ' click.
                If licencelocation.Text.Contains(IO.Path.DirectorySeparatorChar) Then

                    'write out info on the status bar

                    Dim licstatus As String
                    ' If the combo box holds none of the five language names, licstatus stays
                    ' Nothing and the status label is shown empty.
                    If language.languagecb.Text = "English" Then
                        licstatus = "Licence folder location confirmed."
                    ElseIf language.languagecb.Text = "Français" Then
                        licstatus = "Permis confirmé emplacement du dossier."
                    ElseIf language.languagecb.Text = "Español" Then
                        licstatus = "Ubicación Licencia carpeta confirmado."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        licstatus = "Licence Ordner bestätigt."
                    ElseIf language.languagecb.Text = "Português" Then
                        licstatus = "Localização da pasta de licença confirmada."
                    End If

                    ' Navigation and the solution and folder group boxes are locked while the
                    ' checks run. The success branch unlocks all five, but the no-upgrade branch
                    ' unlocks only Close and Back.
                    closebutton.Enabled = False
                    upgradenextbutton.Enabled = False
                    backbutton.Enabled = False
                    solugb.Enabled = False
                    folderpcd.Enabled = False
                    ' Update repaints at once. Without it, the locked controls and new status text
                    ' would not appear before Sleep blocks the message loop.
                    Update()

                    ToolStripStatusLabel1.Text = licstatus

                    Update()

                    Threading.Thread.Sleep(500)


                    ' GroupBox2 is not re-enabled anywhere in this handler. After the pause, the
                    ' whole licence folder, including subfolders, is copied over any existing
                    ' templic folder under the main form's server location. FormClosing deletes
                    ' that folder again.
                    GroupBox2.Enabled = False
                    Update()


                    'pause
                    Threading.Thread.Sleep(1500)

                    'copy files to temp folder
                    My.Computer.FileSystem.CopyDirectory(licencelocation.Text, main.serverlocation.Text & "\templic", True)

                    'analysis of X3 installation via Registry
                    Dim analysis, missing, notfound, found As String

                    ' missing holds the word for Installed and is written by the four folder
                    ' checks. found and notfound are written by the licence checks. The final test
                    ' depends on these exact strings.
                    If language.languagecb.Text = "English" Then
                        analysis = "Analysing system ..."
                        missing = "Installed"
                        notfound = "Not Found"
                        found = "Found"
                    ElseIf language.languagecb.Text = "Français" Then
                        analysis = "L'analyse de système ..."
                        missing = "Installé"
                        notfound = "Non trouvé"
                        found = "Trouvé"
                    ElseIf language.languagecb.Text = "Español" Then
                        analysis = "Sistema de análisis de ..."
                        missing = "Instalado"
                        notfound = "No se encuentra"
                        found = "Encuentra"
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        analysis = "Analyse-System ..."
                        missing = "Installierte"
                        notfound = "Nicht gefunden"
                        found = "Gefunden"
                    ElseIf language.languagecb.Text = "Português" Then
                        analysis = "Sistema de Análise ..."
                        missing = "Instalado"
                        notfound = "Não encontrado"
                        found = "Encontrado"
                    End If

                    ToolStripStatusLabel1.Text = analysis
                    Update()

                    System.Threading.Thread.Sleep(2000)


                    ' read in X3 registry entries for path location
                    Dim regkeysecond As RegistryKey
                    regkeysecond = Registry.CurrentUser
                    Dim skey2 As RegistryKey
                    ' CreateSubKey opens the key with write access and creates it empty if it is
                    ' absent. GetValue then returns Nothing for a missing ServerPath, and Nothing
                    ' concatenates as an empty string in the folder checks below.
                    skey2 = regkeysecond.CreateSubKey("Software\ElviRa\X3Integration")

                    'take the server path from the install
                    Dim serverlocationvar As String
                    serverlocationvar = skey2.GetValue("ServerPath")


                    ' read in X3 registry entries for path location
                    Dim regkeyfifth As RegistryKey
                    regkeyfifth = Registry.CurrentUser
                    Dim skey5 As RegistryKey
                    skey5 = regkeyfifth.CreateSubKey("Software\ElviRa\X3Integration")

                    Dim installfolderval As String
                    installfolderval = skey5.GetValue("X3Install")

                    'DbMail check for existing install

                    Dim dbmailcheck As Boolean
                    ' A module counts as installed when its folder exists directly under
                    ' ServerPath. The folder's contents are not examined.
                    dbmailcheck = My.Computer.FileSystem.DirectoryExists(serverlocationvar & "\DbMail")

                    If dbmailcheck = True Then
                        PictureBox2.BackgroundImage = My.Resources._1374516788_accept
                        mailfoundtb.Text = missing
                    Else
                        PictureBox2.BackgroundImage = My.Resources._1374516796_cross
                        mailfoundtb.Text = notfound

                    End If

                    ' The bar advances after each of the eight checks through 10, 20, 40, 60, 70,
                    ' 80, 90 and 100. Each step is followed by a one-second pause so the change
                    ' can be seen.
                    Me.ToolStripToolStripProgressBar1.Value = 10
                    Update()


                    'pause for a second
                    System.Threading.Thread.Sleep(1000)


                    'DbMail licence check
                    Dim dbmaillicencecheck As Boolean
                    ' Licence files are looked for in the folder the user chose, not in the
                    ' templic copy. Only the presence of the file name is tested, never its
                    ' contents.
                    dbmaillicencecheck = My.Computer.FileSystem.FileExists(licencelocation.Text & "\dbmail.key")

                    If dbmaillicencecheck = True Then
                        PictureBox9.BackgroundImage = My.Resources._1374516788_accept
                        maillicencefoundtb.Text = found
                    Else
                        PictureBox9.BackgroundImage = My.Resources._1374516796_cross
                        maillicencefoundtb.Text = notfound

                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 20
                    Update()


                    'pause for a second
                    System.Threading.Thread.Sleep(1000)


                    'SolviFen check for existing install
                    Dim dbfaxcheck As Boolean
                    dbfaxcheck = My.Computer.FileSystem.DirectoryExists(serverlocationvar & "\SolviFen")


                    ' This uses the same pattern as the mail module: folder presence sets the
                    ' installed word, and the licence test that follows sets found.
                    If dbfaxcheck = True Then
                        PictureBox3.BackgroundImage = My.Resources._1374516788_accept
                        faxingfound.Text = missing
                    Else
                        PictureBox3.BackgroundImage = My.Resources._1374516796_cross
                        faxingfound.Text = notfound
                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 40
                    Update()

                    'pause for a second
                    System.Threading.Thread.Sleep(1000)

                    'SolviFen licence check
                    Dim dbfaxlicencecheck As Boolean
                    ' The fax licence counts as present when SolviFen.exe is in the licence folder.
                    ' The other three modules look for a .key file.
                    dbfaxlicencecheck = My.Computer.FileSystem.FileExists(licencelocation.Text & "\SolviFen.exe")


                    If dbfaxlicencecheck = True Then
                        PictureBox8.BackgroundImage = My.Resources._1374516788_accept
                        faxinglicencefoundtb.Text = found
                    Else
                        PictureBox8.BackgroundImage = My.Resources._1374516796_cross
                        faxinglicencefoundtb.Text = notfound
                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 60
                    Update()
                    'pause for a second
                    System.Threading.Thread.Sleep(1000)

                    'DbArchive check for existing install
                    Dim DbArchivecheck As Boolean
                    ' Each module pairs one folder check with one licence check, and each pair
                    ' writes its own icon and label. Adding a module means adding a pair here and
                    ' a term in the final test.
                    DbArchivecheck = My.Computer.FileSystem.DirectoryExists(serverlocationvar & "\DbArchive")


                    If DbArchivecheck = True Then
                        PictureBox4.BackgroundImage = My.Resources._1374516788_accept
                        dbarchivefound.Text = missing
                    Else
                        PictureBox4.BackgroundImage = My.Resources._1374516796_cross
                        dbarchivefound.Text = notfound
                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 70
                    Update()
                    'pause for a second
                    System.Threading.Thread.Sleep(1000)

                    'DbArchive licence check
                    Dim DbArchivelicencecheck As Boolean
                    DbArchivelicencecheck = My.Computer.FileSystem.FileExists(licencelocation.Text & "\dbarchive.key")


                    If DbArchivelicencecheck = True Then
                        PictureBox7.BackgroundImage = My.Resources._1374516788_accept
                        dbarchivelicencefoundtb.Text = found
                    Else
                        PictureBox7.BackgroundImage = My.Resources._1374516796_cross
                        dbarchivelicencefoundtb.Text = notfound
                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 80
                    Update()
                    'pause for a second
                    System.Threading.Thread.Sleep(1000)

                    'DbCapture check for existing install
                    Dim DbCapturecheck As Boolean
                    DbCapturecheck = My.Computer.FileSystem.DirectoryExists(serverlocationvar & "\DbCapture")


                    If DbCapturecheck = True Then
                        PictureBox5.BackgroundImage = My.Resources._1374516788_accept
                        dbcapturefound.Text = missing
                    Else
                        PictureBox5.BackgroundImage = My.Resources._1374516796_cross
                        dbcapturefound.Text = notfound
                    End If

                    Me.ToolStripToolStripProgressBar1.Value = 90
                    Update()
                    'pause for a second
                    System.Threading.Thread.Sleep(1000)


                    'DbCapture licence check
                    Dim dbcapturelicencecheck As Boolean
                    dbcapturelicencecheck = My.Computer.FileSystem.FileExists(licencelocation.Text & "\dbcapture.key")


                    If dbcapturelicencecheck = True Then
                        PictureBox6.BackgroundImage = My.Resources._1374516788_accept
                        dbcapturelicencefound.Text = found
                    Else
                        PictureBox6.BackgroundImage = My.Resources._1374516796_cross
                        dbcapturelicencefound.Text = notfound
                    End If


                    ' At this point all eight labels hold either the installed/found word or
                    ' notfound, and the decision below reads them back.
                    Me.ToolStripToolStripProgressBar1.Value = 100
                    Update()
                    'pause for a second
                    System.Threading.Thread.Sleep(1000)


                    ' No upgrade is reported in two cases: every module is installed and every
                    ' licence file is present, or no licence file is present at all. Example: mail
                    ' installed with dbmail.key found, but the fax folder absent and SolviFen.exe
                    ' present, fails both groups and takes the Else branch. All modules installed
                    ' with one key missing also takes the Else branch, as does all folders absent
                    ' with all keys found.
                    If (mailfoundtb.Text = missing And maillicencefoundtb.Text = found And faxingfound.Text = missing _
                    And faxinglicencefoundtb.Text = found And dbarchivefound.Text = missing And dbarchivelicencefoundtb.Text = found _
                    And dbcapturefound.Text = missing And dbcapturelicencefound.Text = found) _
                    Or (maillicencefoundtb.Text = notfound And faxinglicencefoundtb.Text = notfound And _
                        dbarchivelicencefoundtb.Text = notfound And dbcapturelicencefound.Text = notfound) Then


                        Dim analysiscomplete As String

                        If language.languagecb.Text = "English" Then
                            analysiscomplete = "Analysis complete. No upgrades found."
                        ElseIf language.languagecb.Text = "Français" Then
                            analysiscomplete = "Complet d'analyse. Trouvé sur les mises à niveau."
                        ElseIf language.languagecb.Text = "Español" Then
                            analysiscomplete = "Análisis completo. Que se encuentran en las actualizaciones."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            analysiscomplete = "Analyse abgeschlossen. Gefunden auf Upgrades."
                        ElseIf language.languagecb.Text = "Português" Then
                            analysiscomplete = "Análise completa. Não há atualizações encontrado."
                        End If

                        ToolStripStatusLabel1.Text = analysiscomplete
                        Update()

                        Threading.Thread.Sleep(500)

                        Dim nonewupgrade As String
                        If language.languagecb.Text = "English" Then
                            nonewupgrade = "No new capability has been found with the licences provided."
                        ElseIf language.languagecb.Text = "Français" Then
                            nonewupgrade = "Aucune nouvelle fonctionnalité n'a été trouvé avec les license_en fournis."
                        ElseIf language.languagecb.Text = "Español" Then
                            nonewupgrade = "Ninguna nueva capacidad se ha encontrado con los license_en prestados."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            nonewupgrade = "Keine neuen Fähigkeit hat, wurde mit der Lizenzprogramme bereitgestellt gefunden."
                        ElseIf language.languagecb.Text = "Português" Then
                            nonewupgrade = "No novo recurso tem-se encontrado com os programas de licença fornecidos."
                        End If

                        ' vbCr only adds a trailing line break to the message. Next stays
                        ' disabled, so from here the user can only go Back or Close, and
                        ' GroupBox2, solugb and folderpcd remain locked.
                        MsgBox(nonewupgrade & vbCr, MsgBoxStyle.Critical)
                        closebutton.Enabled = True
                        upgradenextbutton.Enabled = False
                        backbutton.Enabled = True
                        Update()
                    Else


                        'take the server path from the install for the licence folder files
                        Dim regkeythird As RegistryKey
                        regkeythird = Registry.CurrentUser
                        Dim skey3 As RegistryKey
                        skey3 = regkeythird.CreateSubKey("Software\ElviRa\X3Integration")

                        Dim serverlocation As String
                        ' ServerPath is read again for the CALS destination. If the value is
                        ' absent, the destination becomes a path beginning at \DbLogin\CALS.
                        serverlocation = skey3.GetValue("ServerPath")

                        Try
                            Dim licencefiletxt As String
                            licencefiletxt = (licencelocation.Text)


                            Dim items() As String
                            ' Each .cal file overwrites any file of the same name in DbLogin\CALS.
                            ' That folder is not created here, so if it is missing the first Copy
                            ' throws and the empty Catch ends the loop, leaving the rest uncopied.
                            ' The service restart still runs either way.
                            items = IO.Directory.GetFiles(licencefiletxt, "*.cal")
                            For Each item As String In items
                                If IO.File.Exists(item) Then
                                    Dim lfilename As String = String.Empty
                                    lfilename = IO.Path.GetFileName(item)
                                    Dim locationsavee As String = String.Empty
                                    locationsavee = serverlocation & "\DbLogin\CALS\" & lfilename
                                    IO.File.Copy(item, locationsavee, True)
                                End If
                            Next item
                        Catch ex As Exception
                        End Try


                        'stop and start the dbloginserver to account for newly added license
                        Try

                            Dim sc As System.ServiceProcess.ServiceController

                            'controller - dbloginserver
                            sc = New ServiceController
                            sc.ServiceName = "dbloginserver"

                            Dim timeout As New TimeSpan(0, 0, 10)
                            ' Stop throws when the service is missing or already stopped, and
                            ' WaitForStatus throws once 10 seconds pass without reaching Stopped.
                            ' Both are swallowed, and because Start has its own Try block, a start
                            ' is still attempted afterwards.
                            sc.Stop()
                            sc.WaitForStatus(ServiceControllerStatus.Stopped, timeout)
                            Update()
                        Catch ex As Exception
                        End Try

                        Try


                            Dim sc2 As System.ServiceProcess.ServiceController

                            'controller - dbloginserver
                            sc2 = New ServiceController
                            sc2.ServiceName = "dbloginserver"

                            Dim timeout As New TimeSpan(0, 0, 10)
                            ' Start throws if the service is already running or does not exist,
                            ' and the 10-second wait throws if it never reaches Running. All of
                            ' these are swallowed, so the success message below appears whatever
                            ' the service did.
                            sc2.Start()
                            sc2.WaitForStatus(ServiceControllerStatus.Running, timeout)
                            Update()
                        Catch ex As Exception

                        End Try

                        Dim clickonbuttontext As String

                        If language.languagecb.Text = "English" Then
                            clickonbuttontext = "Analysis complete. Click Next > to continue."
                        ElseIf language.languagecb.Text = "Français" Then
                            clickonbuttontext = "Complet d'analyse. Cliquez sur Suivant > pour continuer."
                        ElseIf language.languagecb.Text = "Español" Then
                            clickonbuttontext = "Análisis completo. Haga clic en Próximo > para continuar."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            clickonbuttontext = "Vollständige Analyse. Klicken Sie auf Nächsten >, um fortzufahren."
                        ElseIf language.languagecb.Text = "Português" Then
                            clickonbuttontext = "Análise completa. Clique em Próximo > para continuar."
                        End If

                        ' Nothing here reports whether the copy or the restart worked. The message
                        ' is the same whenever the earlier test sent control to this branch.
                        ToolStripStatusLabel1.Text = clickonbuttontext
                        Update()

                        Threading.Thread.Sleep(500)

                        closebutton.Enabled = True
                        ' Only this branch enables Next. The wizard can therefore move on only
                        ' after an analysis that found a difference between installed modules and
                        ' licence files.
                        upgradenextbutton.Enabled = True
                        backbutton.Enabled = True
                        solugb.Enabled = True
                        folderpcd.Enabled = True
                        Update()

                    End If


                Else
                    Dim folder As String

                    If language.languagecb.Text = "English" Then
                        folder = "ERROR: No folder selected, please try again."
                    ElseIf language.languagecb.Text = "Français" Then
                        folder = "ERREUR: Aucun dossier sélectionné, s'il vous plaît essayez de nouveau."
                    ElseIf language.languagecb.Text = "Español" Then
                        folder = "ERROR: No carpeta seleccionada, por favor, inténtelo de nuevo."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        folder = "ERROR: Kein Ordner ausgewählt haben, versuchen Sie es erneut."
                    ElseIf language.languagecb.Text = "Português" Then
                        folder = "ERRO: Nenhuma pasta selecionada, por favor tente novamente."
                    End If

                    MsgBox(folder)
                    FolderBrowserDialog1.ShowDialog()
                    licencelocation.Text = FolderBrowserDialog1.SelectedPath
                End If

            Else

                ' This branch runs when the chosen folder has no top-level .cal file. The path and
                ' status are cleared and the text box is enabled so the user can browse again.
                If language.languagecb.Text = "English" Then
                    MsgBox("ERROR: No licence files found, please try again.")
                ElseIf language.languagecb.Text = "Français" Then
                    MsgBox("ERREUR: Aucune licence fichiers trouvés, s'il vous plaît essayer à nouveau.")
                ElseIf language.languagecb.Text = "Español" Then
                    MsgBox("ERROR: No se encuentran los archivos de licencia, por favor intente de nuevo.")
                ElseIf language.languagecb.Text = "Deutsch" Then
                    MsgBox("FEHLER: Keine Lizenzdateien gefunden, bitte versuchen Sie es erneut.")
                ElseIf language.languagecb.Text = "Português" Then
                    MsgBox("ERRO: Não há arquivos de licença encontrado, por favor tente novamente.")
                End If

                licencelocation.Enabled = True
                licencelocation.Text = ""
                ToolStripStatusLabel1.Text = ""

                Dim awaiting As String
                If language.languagecb.Text = "English" Then
                    awaiting = "Awaiting user input ..."
                ElseIf language.languagecb.Text = "Français" Then
                    awaiting = "Attente de saisies utilisateur ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    awaiting = "Warten auf Benutzereingaben ..."
                ElseIf language.languagecb.Text = "Español" Then
                    awaiting = "Esperando datos introducidos por el usuario ..."
                ElseIf language.languagecb.Text = "Português" Then
                    awaiting = "Aguardando a entrada do usuário ..."
                End If

                ToolStripStatusLabel1.Text = awaiting

                Update()
            End If


        Else
            ' This branch runs when the path is empty, as after cancelling the dialog with no
            ' earlier choice. The reset matches the branch above.
            If language.languagecb.Text = "English" Then
                MsgBox("ERROR: No licence files found, please try again.")
            ElseIf language.languagecb.Text = "Français" Then
                MsgBox("ERREUR: Aucune licence fichiers trouvés, s'il vous plaît essayer à nouveau.")
            ElseIf language.languagecb.Text = "Español" Then
                MsgBox("ERROR: No se encuentran los archivos de licencia, por favor intente de nuevo.")
            ElseIf language.languagecb.Text = "Deutsch" Then
                MsgBox("FEHLER: Keine Lizenzdateien gefunden, bitte versuchen Sie es erneut.")
            ElseIf language.languagecb.Text = "Português" Then
                MsgBox("ERRO: Não há arquivos de licença encontrado, por favor tente novamente.")
            End If

            licencelocation.Enabled = True
            licencelocation.Text = ""
            ToolStripStatusLabel1.Text = ""

            Dim awaiting As String
            If language.languagecb.Text = "English" Then
                awaiting = "Awaiting user input ..."
            ElseIf language.languagecb.Text = "Français" Then
                awaiting = "Attente de saisies utilisateur ..."
            ElseIf language.languagecb.Text = "Deutsch" Then
                awaiting = "Warten auf Benutzereingaben ..."
            ElseIf language.languagecb.Text = "Español" Then
                awaiting = "Esperando datos introducidos por el usuario ..."
            ElseIf language.languagecb.Text = "Português" Then
                awaiting = "Aguardando a entrada do usuário ..."
            End If

            ToolStripStatusLabel1.Text = awaiting

            Update()
        End If

    End Sub

    Private Sub FolderBrowserDialog1_HelpRequest(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderBrowserDialog1.HelpRequest

    End Sub

    ''' <summary>
    ''' Close starts FormClosing, so the confirmation prompt and templic cleanup happen there and
    ''' not here.
    ''' </summary>
    Private Sub upgradeclosebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click

        Close()

    End Sub

    ''' <summary>
    ''' FormClosing runs for the Close button and for any other close of this form, such as the
    ''' title-bar button.
    ''' </summary>
    Private Sub upgrademode_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing


        'alert message
        If Me.Visible = False Then
            ' A hidden form, as after Back, closes without the prompt and without deleting
            ' templic.
            Return
        End If

        Dim ques As String
        Dim quest As String
        If language.languagecb.Text = "English" Then
            quest = "This will close the Sage X3 Installer"
            ques = "Are you sure?"
        ElseIf language.languagecb.Text = "Français" Then
            quest = "Ceci fermera le programme d'installation de Sage X3"
            ques = "êtes-vous sûr?"
        ElseIf language.languagecb.Text = "Deutsch" Then
            quest = "Dies schließt den Sage X3 Installer"
            ques = "Sind Sie sicher?"
        ElseIf language.languagecb.Text = "Español" Then
            quest = "Esto cerrará el instalador de Sage X3"
            ques = "¿Estás seguro?"
        ElseIf language.languagecb.Text = "Português" Then
            quest = "Isto irá fechar o Sábio Installer X3"
            ques = "você tem certeza?"
        End If

        ' A YesNo box has no Cancel button, so one of the two branches below always runs.
        Dim res As MsgBoxResult = MsgBox(quest, MsgBoxStyle.Question + MsgBoxStyle.YesNo, ques)
        If res = MsgBoxResult.Yes Then


            'delete temp folder if it exists
            Try
                ' DeleteDirectory throws when templic does not exist, as when no analysis was run.
                ' The empty Catch lets the close continue.
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception

            End Try


            ' Besides this form, the preconfig and newlicencing forms are also disposed here once
            ' the user confirms.
            Me.Dispose()
            preconfig.Dispose()
            newlicencing.Dispose()

        ElseIf res = MsgBoxResult.No Then
            ' Cancelling the close keeps the form, its analysis results and the templic folder as
            ' they were.
            e.Cancel = True
        End If


    End Sub

    Private Sub backbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backbutton.Click

        ' Hide instead of Close keeps the analysis results and skips the FormClosing prompt.
        ' Because the form is hidden, a later close also skips the prompt and the templic cleanup.
        Me.Hide()
        updateorupgradechoice2.Show()
        ' Mono enables the forms this dialog disabled only when it closes, and a hidden one stays open.
        updateorupgradechoice2.Enabled = True
    End Sub
End Class
