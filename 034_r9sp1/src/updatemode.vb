''' <summary>
''' Runs an in-place update of an existing server and client installation from a Windows Forms
''' dialog: the user browses to solution.xml, picks a pool alias folder and credentials, then
''' presses Update. Button1_Click reads the server, client and install-source paths from the HKCU
''' integration key. It copies new files from the install source over the server tree and fills
''' placeholder tokens in definition, soap, batch and ini files. It registers and starts services,
''' reinstalls whichever client folders exist, and marks the key UPDATED=R10 so a later run stops
''' early. The language combo on the separately shown language form picks every label, status text
''' and language marker.
''' </summary>
Public Class updatemode

    Private Sub updatemode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' LANGUAGE OPTIONS
        ' MASK POOL ALIAS PASSWORD
        poolaliaspass.PasswordChar = "*"c
        ' ENGLISH
        If language.languagecb.Text = "English" Then
            'TOOLTIPS
            ToolTip1.SetToolTip(Me.advancedbutton, "Optional: Click here to update your system to apply additional email functionality to your system")
            ' English needs only the tooltip because the labels, folder captions and Back/Advanced
            ' texts keep whatever the designer assigned; every other language branch overwrites
            ' those same seven captions so they match the chosen language.
            Me.Update()
            'FRANAIS
        ElseIf language.languagecb.Text = "Français" Then
            'TOOLTIPS
            ToolTip1.SetToolTip(Me.advancedbutton, "Facultatif: Cliquez ici pour mettre à jour votre système pour appliquer la fonctionnalité e-mail supplémentaire à votre système")
            ' These captions are set in Load, before the form first paints, while the status strip
            ' and the Update and Close button texts are set later in updatemode_Shown; both
            ' handlers read the same language.languagecb text, so they always agree.
            folderpcd.Text = "S'il vous plaît confirmer les détails"
            folderfoldertb.Text = "Dossier:"
            folderaliasname.Text = "Pool Alias Nom:"
            folderlang.Text = "Pool Alias Langue:"
            folderpooluser.Text = "Pool Alias Utilisateur:"
            folderpoolpwd.Text = "Pool Alias Mot de Passe:"
            advancedbutton.Text = "Avancés"
            backbutton.Text = "< Retour"
            Me.Update()
        ElseIf language.languagecb.Text = "Deutsch" Then
            ToolTip1.SetToolTip(Me.advancedbutton, "Optional: Klicken Sie hier, um Ihr System zu aktualisieren, um weitere E-Mail-Funktionalität für Ihr System")
            folderpcd.Text = "Bitte bestätigen Sie Details"
            folderfoldertb.Text = "Ordner:"
            folderaliasname.Text = "Pool Alias Name:"
            folderlang.Text = "Pool Alias Sprache:"
            folderpooluser.Text = "Pool Alias Benutzer:"
            folderpoolpwd.Text = "Pool Alias Passwort:"
            advancedbutton.Text = "Fortgeschritten"
            backbutton.Text = "< Zurück"
            Me.Update()
            'ESPANOL
        ElseIf language.languagecb.Text = "Español" Then
            ToolTip1.SetToolTip(Me.advancedbutton, "Opcional: Haga clic aquí para actualizar su sistema para aplicar la funcionalidad de correo electrónico adicional a su sistema")
            folderpcd.Text = "Por favor confirmar los detalles"
            folderfoldertb.Text = "Carpeta:"
            folderaliasname.Text = "Pool Alias Nombre:"
            folderlang.Text = "Pool Alias Idioma:"
            folderpooluser.Text = "Pool Alias Usuario:"
            folderpoolpwd.Text = "Pool Alias Contraseña:"
            advancedbutton.Text = "Avanzado"
            backbutton.Text = "< Atrás"
            Me.Update()
            'PORTUGUESE
        ElseIf language.languagecb.Text = "Português" Then
            ToolTip1.SetToolTip(Me.advancedbutton, "Opcional: Clique aqui para atualizar seu sistema para aplicar a funcionalidade de e-mail adicional para o seu sistema")
            folderpcd.Text = "Por favor confirmar os detalhes"
            folderfoldertb.Text = "Dobrador:"
            folderaliasname.Text = "Pool de Alias Nome:"
            folderlang.Text = "Pool de Alias Idioma:"
            ' ChrW(&H200B) is a zero-width space, so the label shows "Pool de Alias" and
            ' "Usuário:" joined with no visible gap but gives the label a point where the text may
            ' wrap onto a second line.
            folderpooluser.Text = "Pool de Alias" & ChrW(&H200B) & "Usuário:"
            folderpoolpwd.Text = "Pool de Alias Senha:"
            advancedbutton.Text = "Avançado"
            backbutton.Text = "< Voltar"
            Me.Update()

        End If

    End Sub

    ''' <summary>
    ''' Wraps a string in double quotes so that paths with spaces stay one argument in the generated
    ''' batch files and in the Shell and msiexec command lines, and so that the CSV header cells
    ''' come out quoted; for example Quote("BP") gives "BP" with its quote marks and Quote("D:\A B")
    ''' gives "D:\A B" with its quote marks. Inner quote characters are not escaped.
    ''' </summary>
    Function Quote(ByVal s As String) As String
        Quote = """" & s & """"
    End Function

    ''' <summary>
    ''' Keeps the Update button in step with the pool alias inputs: it is enabled only when the
    ''' alias name, the alias user and the selected folder text are each non-blank after trimming,
    ''' so "  " counts as empty. The password is not part of the test. The TextChanged and
    ''' SelectedIndexChanged handlers at the end of the class call this on every edit, and the
    ''' update handler calls it first.
    ''' </summary>
    Private Sub INSTALLBUTTONFOLDERSETTINGS()
        'ENABLE AND DISABLE INSTALL BUTTON

        If poolaliasname.Text.Trim.Length > 0 And poolaliasuser.Text.Trim.Length > 0 And poolaliascb.Text.Trim.Length > 0 Then
            updatebutton.Enabled = True
        Else
            updatebutton.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Kills every running process whose ProcessName equals the argument exactly, for example
    ''' "DbCapComms" without the .exe extension; the comparison is the ordinary case-sensitive
    ''' string equality. It walks the whole snapshot from GetProcesses, so two matching processes
    ''' are both killed. An access or already-exited error from Kill is not caught here, so the
    ''' caller's Try has to absorb it.
    ''' </summary>
    Function killprocess(ByVal processname As String)

        Dim processList() As System.Diagnostics.Process
        processList = System.Diagnostics.Process.GetProcesses()

        For i As Integer = 0 To processList.GetUpperBound(0)
            ' GetUpperBound(0) is the last valid index, so the loop visits every entry, including
            ' index 0; with an empty snapshot the upper bound is -1 and the body never runs.
            If processList(i).ProcessName = processname Then


                processList(i).Kill()

            End If
        Next

    End Function

    ''' <summary>
    ''' Runs once, after the form is first displayed, and sets the status strip text and the Update
    ''' and Close captions for the chosen language. English again changes nothing and keeps the
    ''' designer texts. A language text that matches none of the five branches also leaves them
    ''' untouched.
    ''' </summary>
    Private Sub updatemode_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' LANGUAGE OPTIONS
        ' ENGLISH
        If language.languagecb.Text = "English" Then
            Me.Update()
            ' FRANAIS
        ElseIf language.languagecb.Text = "Français" Then
            ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."
            updatebutton.Text = "Mettre à jour"
            closebutton.Text = "Fermer"
            Me.Update()
            ' DEUTSCH
        ElseIf language.languagecb.Text = "Deutsch" Then
            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
            updatebutton.Text = "Aktualisieren"
            closebutton.Text = "Schließen"
            Me.Update()
            ' ESPANOL
        ElseIf language.languagecb.Text = "Español" Then
            ToolStripStatusLabel1.Text = "Momento no hay la entrada del usuario ..."
            updatebutton.Text = "Actualizar"
            closebutton.Text = "Cerrar"
            Me.Update()
            ' PORTUGUES
        ElseIf language.languagecb.Text = "Português" Then
            ToolStripStatusLabel1.Text = "Aguardando a entrada do usuário ..."
            updatebutton.Text = "Atualizar"
            closebutton.Text = "Fechar"
            Me.Update()
        End If

    End Sub

    ''' <summary>
    ''' Clears attributes on the files directly inside FolderPath, not in subfolders, so the later
    ''' ReadAllText/WriteAllText passes and copies over them do not fail on read-only or hidden
    ''' files. Any value other than exactly Normal is reset, so Archive alone (32) and
    ''' ReadOnly+Archive (33) are both replaced. A missing folder makes GetFiles throw
    ''' DirectoryNotFoundException, which each caller catches and ignores.
    ''' </summary>
    Public Function PermissionsAllFilesInFolder(ByVal FolderPath As String) As Boolean
        Dim Files As String() = System.IO.Directory.GetFiles(FolderPath)
        Dim File As String
        For Each File In Files
            ' The compare is on the whole flag set, not on single bits, so a file whose attributes
            ' already equal Normal is the only one left alone.
            If System.IO.File.GetAttributes(File) <> IO.FileAttributes.Normal Then
                ' Make File normal = 128
                System.IO.File.SetAttributes(File, IO.FileAttributes.Normal)
            End If
        Next
    End Function


    'INSTALL BUTTON ON SOLUTIONS PAGE
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updatebutton.Click
        'CHECK ERROR TRAPS
        Call INSTALLBUTTONFOLDERSETTINGS()

        'MAIN SETTINGS
        Const actualinstall As String = "Software\ElviRa\X3Integration"
        ' actualinstall is the HKCU subkey that every registry read and write in this handler
        ' uses; actualinstall2 names the value that, when equal to "1", tells this handler the
        ' newer core is already installed.
        Const actualinstall2 As String = "R10COREINSTALLED"

        ' The whole update runs on the UI thread. The Me.Update() calls are what repaint the
        ' status label and progress bar between steps, because no messages are pumped until this
        ' handler returns. An exception that escapes the inner Try blocks lands in the outer
        ' Catch, which shows the error, enables Update, Back and Close again and ends the run
        ' without the UPDATED registry mark.
        Try
            ' The two registry checks below decide whether any work happens: UPDATED is the mark
            ' this handler writes at the very end, and R10COREINSTALLED comes from outside this
            ' handler. Their values are copied into the hidden text boxes updatedtb and
            ' r10installedalready, and the If compares those boxes.
            Dim actualinstallsettings As String

            'CHECK REGISTRY SETTINGS
            Dim DateToday As String
            Dim IN_UpdateCheck As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
            ' CreateSubKey opens the key and creates it when it is absent, so a first run never
            ' fails here; on a fresh key GetValue returns Nothing, the text box shows "", and the
            ' update continues.
            Dim IN_UpdateKey As Microsoft.Win32.RegistryKey = IN_UpdateCheck.CreateSubKey(actualinstall)
            DateToday = (IN_UpdateKey.GetValue("UPDATED"))
            updatedtb.Text = DateToday

            ' CHECK R10 INSTALLED
            Dim updatecheck As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
            Dim updatekey As Microsoft.Win32.RegistryKey = updatecheck.CreateSubKey(actualinstall)
            actualinstallsettings = updatekey.GetValue(actualinstall2)
            r10installedalready.Text = actualinstallsettings

            ' The run stops when either mark is present, for example UPDATED="R10" from an earlier
            ' successful run or R10COREINSTALLED="1". Or evaluates both sides, which is harmless
            ' here because both are plain text comparisons.
            If updatedtb.Text = "R10" Or r10installedalready.Text = "1" Then
                Dim msg As String
                'ENGLISH
                If language.languagecb.Text = "English" Then
                    msg = "This system has already been updated to R10 or is already installed." & vbCr & vbCr & _
                   "No further action needed." & vbCr
                    'FRANAIS
                ElseIf language.languagecb.Text = "Français" Then
                    msg = "Ce système a déjà été mis à jour vers la R10." & vbCr & vbCr & _
                    "Aucune autre mesure nécessaire." & vbCr
                    'ESPANOL
                ElseIf language.languagecb.Text = "Español" Then
                    msg = "Este sistema ya se ha actualizado a la R10." & vbCr & vbCr & _
                    "No se necesitan más acciones." & vbCr
                    'DEUTSCH
                ElseIf language.languagecb.Text = "Deutsch" Then
                    msg = "Dieses System wurde bereits aktualisiert auf R10." & vbCr & vbCr & _
                    "Keine weiteren Maßnahmen erforderlich." & vbCr
                    'PORTUGUES
                ElseIf language.languagecb.Text = "Português" Then
                    msg = "Este sistema já foi atualizado para a R10." & vbCr & vbCr & _
                        "Nenhuma outra ação é necessária." & vbCr

                End If

                ' Shows the already-updated notice, leaves Update disabled so the same click
                ' cannot repeat, and hands control back through Back and Close. Advanced is not
                ' touched on this path.
                MsgBox(msg)
                updatebutton.Enabled = False
                backbutton.Enabled = True
                closebutton.Enabled = True
                Me.Update()
                Exit Sub
                'CONTINUE WITH UPDATE IN NOT ALREADY UPGRADED
            Else
                'TURN OFF INSTALL BUTTON
                updatebutton.Enabled = False
                ' Back and Close stay disabled until the end of a run or until an exception
                ' reaches the outer Catch.
                backbutton.Enabled = False
                closebutton.Enabled = False
                Me.Update()
                'GREY OUT BOXES ON HOMEPAGE
                folderpcd.Enabled = False
                ' Disabling the details panel and the solution group stops the user from changing
                ' the solution path, folder or credentials while later steps read them from these
                ' controls.
                solugb.Enabled = False
                Me.Update()

                Dim scwait As String
                If language.languagecb.Text = "English" Then
                    scwait = "Inspecting system ..."
                    'FRANAIS
                ElseIf language.languagecb.Text = "Français" Then
                    scwait = "Système d'inspection ..."
                    'ESPANOL
                ElseIf language.languagecb.Text = "Español" Then
                    scwait = "Sistema de inspección ..."
                    'DEUTSCH
                ElseIf language.languagecb.Text = "Deutsch" Then
                    scwait = "Inspektion System ..."
                    'PORTUGUES
                ElseIf language.languagecb.Text = "Português" Then
                    scwait = "Sistema de inspeção de ..."
                End If
                ToolStripStatusLabel1.Text = scwait
                Me.Update()
                ' The fixed sleeps here and below only pause the UI thread between steps so each
                ' status text and progress value stays visible; no step waits on the result of a
                ' sleep.
                System.Threading.Thread.Sleep(1500)
                ToolStripToolStripProgressBar1.Value = 10
                Me.Update()
                ' GET REGISTRY SETTINGS
                Dim r1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                Dim r2 As Microsoft.Win32.RegistryKey = r1.CreateSubKey("Software\ElviRa\X3Integration")
                ' ServerPath and ClientPath become the roots of every server and client path built
                ' below. When a value is missing, CType gives Nothing and the text box shows "",
                ' so paths such as "\logs\..." end up rooted at the current drive.
                main.serverlocation.Text = CType(r2.GetValue("ServerPath"), String)
                main.clientlocation.Text = CType(r2.GetValue("ClientPath"), String)
                'GET LOCATION OF SAGE X3 INSTALLATION FILES
                Dim x3install As String
                ' x3install is the source tree every new file, folder and installer package is
                ' copied from; it is only read, never written.
                x3install = CType(r2.GetValue("X3Install"), String)
                'SET REGISTRY SETTINGS
                Dim SOLUTIONREG As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                Dim SOLUTIONREG2 As Microsoft.Win32.RegistryKey = SOLUTIONREG.CreateSubKey("Software\ElviRa\X3Integration")
                ' SOLUTIONXML stores the chosen solution.xml path and POOLALIASNAME the alias
                ' name, both in the same HKCU key the early check read, and both are written
                ' before any file on disk changes.
                Call SOLUTIONREG2.SetValue("SOLUTIONXML", solutionsxmltb.Text)
                Dim FOLDERREG As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                Dim FOLDERREG2 As Microsoft.Win32.RegistryKey = FOLDERREG.CreateSubKey("Software\ElviRa\X3Integration")
                Call FOLDERREG2.SetValue("POOLALIASNAME", poolaliasname.Text)

                System.Threading.Thread.Sleep(1500)

                ToolStripToolStripProgressBar1.Value = 15
                Me.Update()
                'REMOVE FILES AND CLIENT GATHER
                Dim scwaitupdate As String
                'ENGLISH
                If language.languagecb.Text = "English" Then
                    scwaitupdate = "Performing Update ..."
                    'FRANAIS
                ElseIf language.languagecb.Text = "Français" Then
                    scwaitupdate = "Exécution mise à jour ..."
                    'ESPANOL
                ElseIf language.languagecb.Text = "Español" Then
                    scwaitupdate = "Realización Update ..."
                    'DEUTSCH
                ElseIf language.languagecb.Text = "Deutsch" Then
                    scwaitupdate = "Darstellende aktualisieren ..."
                    'PORTUGUES
                ElseIf language.languagecb.Text = "Português" Then
                    scwaitupdate = "Realizar Update ..."
                End If
                ToolStripStatusLabel1.Text = scwaitupdate
                Me.Update()

                System.Threading.Thread.Sleep(500)
                ToolStripToolStripProgressBar1.Value = 20
                Me.Update()

                Me.Update()
                'CREATE NEW LOG FILE AND POPULTE INITIALSTRINGS
                Try
                    ' This writer opens update_logfile.txt without the append flag, so it
                    ' truncates the log left by any earlier run. Every later log write in this
                    ' handler opens the same file with append True, so the header lines written
                    ' here always come first.
                    Dim logfile As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                    Dim IntroStrings(4) As String
                    IntroStrings(0) = "###################################################################"
                    IntroStrings(1) = "UPDATE Log File"
                    IntroStrings(2) = "###################################################################"
                    IntroStrings(3) = "SERVER COMPONENTS"
                    IntroStrings(4) = ""
                    Dim writerfileupdatelog As New System.IO.StreamWriter(logfile)

                    For i% = 0 To 4
                        writerfileupdatelog.WriteLine(IntroStrings(i))
                    Next
                    writerfileupdatelog.Close()
                Catch ex As Exception

                End Try
                ' CHECK EMAILS FOLDER
                Dim serveremaildirexists As Boolean
                ' The folder is created only when missing; CreateDirectory would also succeed on
                ' an existing folder, so the check mainly avoids the call.
                serveremaildirexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\NOTEMAILEDORFAXED")
                If serveremaildirexists = False Then
                    My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\NOTEMAILEDORFAXED")
                End If
                'REMOVE CURRENT LOGFILE VIEWER AND DEPLOY NEW LOG VIEWER
                Try
                    ' Delete and copy share one Try, so when the old folder is missing the delete
                    ' throws and the new viewer is not copied either. The deleted folder and the
                    ' copied folder have different names, so the copy does not land in the place
                    ' the delete cleared.
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\utils\Sage ERP X3 EDM Log Viewer", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CopyDirectory(x3install & "\utils\Sage ERP X3 EDD-EDM-PIA Log Viewer", main.serverlocation.Text & "\utils\Sage ERP X3 EDD-EDM-PIA Log Viewer")
                Catch ex As Exception

                End Try

                'REMOVE CURRENT PATCHASSISTANT AND DEPLOY NEW PATCHASSISTANT
                Try
                    ' Same pattern as the viewer step: if the delete throws, the copy in the same
                    ' Try is skipped, and the copy's target folder name differs from the deleted
                    ' one.
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\utils\Sage X3 ERP EDM Patch Assistant", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CopyDirectory(x3install & "\utils\Sage ERP X3 EDD-EDM-PIA Patch Assistant", main.serverlocation.Text & "\utils\Sage ERP X3 EDD-EDM-PIA Patch Assistant")
                Catch ex As Exception

                End Try


                ToolStripToolStripProgressBar1.Value = 25
                Me.Update()
                'ADDING INFORMATION TO LOG.CSV
                Try
                    Dim massmailcsvexists As Boolean
                    ' An existing master CSV is renamed to DBPDFMASTERLOGFILE.csv.PRER10UPDATE and
                    ' no new one is written in this run; only when no CSV exists is a fresh file
                    ' created with the header row. A rename that fails because the .PRER10UPDATE
                    ' name is taken is ignored and leaves the old file in place.
                    massmailcsvexists = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\logs\" & "DBPDFMASTERLOGFILE.csv")
                    If massmailcsvexists = True Then
                        Try
                            My.Computer.FileSystem.RenameFile(main.serverlocation.Text & "\logs\" & "DBPDFMASTERLOGFILE.csv", "DBPDFMASTERLOGFILE.csv.PRER10UPDATE")
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            Dim logfile As String = main.serverlocation.Text & "\logs\" & "DBPDFMASTERLOGFILE.csv"
                            Dim writerfilevb As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(logfile, False)
                            ' The header row comes out as nine quoted cells,
                            ' "Date","Time","Document Type", and so on up to "Archive Status",
                            ' separated by commas, with OpenTextFileWriter's append flag False so
                            ' the new file holds just this line.
                            writerfilevb.WriteLine(Quote("Date") & "," & Quote("Time") & "," & Quote("Document Type") & "," & Quote("Document Key") & "," & Quote("BP") & "," & Quote("User") & _
                      "," & Quote("Output Type") & "," & Quote("Output Format") & "," & Quote("Archive Status"))
                            writerfilevb.Close()
                        Catch ex As Exception
                        End Try

                    End If
                Catch
                End Try

                'COPYING DEFAULT FILES
                Try
                    ' Both copies overwrite and share one Try, so if the first copy fails the
                    ' second target is not refreshed.
                    My.Computer.FileSystem.CopyFile(x3install & "\DbForm\bin\dbform.exe", main.serverlocation.Text & "\DbForm\bin\dbform.exe", True)
                    My.Computer.FileSystem.CopyFile(x3install & "\DbForm\bin\dbform.exe", main.serverlocation.Text & "\DbPDF\dbform.exe", True)

                Catch ex As Exception
                End Try

                'UPDATE DBARCHIVE IF EXISTS, launch functional scenario
                Dim serverdbarchiveexists As Boolean
                serverdbarchiveexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbArchive")
                ' serverdbarchiveexists picks one of two update paths. With the archive folder
                ' present, definitions get [LOCATION]=DBARCHIVE and V1_SETTINGS.def is edited in
                ' the archive folder, and the cache cleaner and capture steps run. Without it, the
                ' Else path fills [LOCATION]=dbpdf, edits V1_SETTINGS.def under dbpdf and skips
                ' those extra services.
                If serverdbarchiveexists = True Then
                    Try

                        My.Computer.FileSystem.CopyFile(x3install & "\DbForm\bin\dbform.exe", main.serverlocation.Text & "\DbArchive\bin\dbform.exe", True)

                    Catch ex As Exception

                    End Try
                    Try
                        ' CacheClean.exe has to be in the archive folder before installcc.bat,
                        ' written further down, runs "CacheClean.exe -install" from that folder.
                        My.Computer.FileSystem.CopyFile(x3install & "\DbArchive\Server\CacheClean.exe", main.serverlocation.Text & "\DbArchive\CacheClean.exe", True)

                    Catch ex As Exception

                    End Try

                    Try
                        ' Attributes are reset before DBPDF.def is copied and deleted, so a
                        ' read-only DBPDF.def does not make DeleteFile fail; the same call runs
                        ' again after the new file arrives, because the copied file can carry
                        ' read-only from the source.
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                        System.Threading.Thread.Sleep(500)
                    Catch ex As Exception

                    End Try
                    ' REMOVE X3-EDD.DEF and replace with EDM VERSION ENSURE DBARCHIVE is DEFAULT
                    Try
                        ' The order keeps a backup: the current file is copied to
                        ' DBPDF.def.PRER10UPDATE, deleted, then replaced from the install source.
                        ' The first copy does not overwrite, so if a .PRER10UPDATE backup already
                        ' exists it throws and the old DBPDF.def stays as it was.
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def.PRER10UPDATE")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\dbpdf\DBPDF.def")
                        My.Computer.FileSystem.CopyFile(x3install & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def")
                    Catch ex As Exception

                    End Try

                    System.Threading.Thread.Sleep(500)
                    Me.Update()

                    ToolStripToolStripProgressBar1.Value = 30
                    Me.Update()
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                    Catch
                    End Try
                    ' UPDATE DEFAULT LOCATIONS
                    Try

                        ' Each *.def in dbpdf, including the fresh DBPDF.def, gets [V1PATH]
                        ' replaced with the server path with its backslashes doubled and
                        ' [LOCATION] with DBARCHIVE; for a server path D:\V1 the token becomes
                        ' D:\\V1. Each Replace reads and rewrites the whole file, and one failing
                        ' file stops the loop for the files after it.
                        For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\dbpdf\", "*.def")
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[LOCATION]", "DBARCHIVE"))
                        Next

                    Catch ex As Exception
                    End Try
                    ' INSTALL EMAIL_TRANS DEFS
                    Try
                        ' CopyDirectory without overwrite throws when a target file already
                        ' exists, and the Catch then leaves the rest of email_trans as it was.
                        My.Computer.FileSystem.CopyDirectory(x3install & "\dbpdf\email_trans", main.serverlocation.Text & "\dbpdf\email_trans")
                    Catch ex As Exception

                    End Try

                    Try
                        ' GS.ps is copied only when not already present, because the overwrite
                        ' flag is not given; an existing file makes the copy throw, and the Catch
                        ' leaves it as it was.
                        My.Computer.FileSystem.CopyFile(x3install & "\dbpdf\gs\GS.ps", main.serverlocation.Text & "\dbpdf\gs\GS.ps")
                    Catch ex As Exception

                    End Try
                    ' COPY EXISTING DEFS INTO DBARCHIVE BACKUP AND DELETE
                    My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbArchive\R9BACKUP.defs")
                    Try

                        ' Moves every *.def directly in the archive folder into R9BACKUP.defs,
                        ' created just above, so the root is empty before the new definitions are
                        ' copied in. File.Move throws when the backup folder already holds a file
                        ' of that name, and because the Catch sits outside the loop, the remaining
                        ' definitions then stay in the root.
                        For Each prerelease As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\DbArchive\", "*.def")

                            If System.IO.File.Exists(prerelease) = True Then
                                Dim RSspfilename As String = String.Empty
                                RSspfilename = System.IO.Path.GetFileName(prerelease)
                                Dim fullR9SPspfilename As String = String.Empty
                                fullR9SPspfilename = main.serverlocation.Text & "\DbArchive\R9BACKUP.defs\" & RSspfilename
                                System.IO.File.Move(prerelease, fullR9SPspfilename)
                            End If

                        Next

                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Me.Update()

                    ToolStripToolStripProgressBar1.Value = 35
                    Me.Update()
                    'MOVE EXISTING TRANS TOO R9BACKUP.trans
                    Try
                        ' RenameDirectory throws when trans is missing or R9BACKUP.trans already
                        ' exists; either way the Catch lets the copy below go ahead, merging into
                        ' any trans folder that is still there.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.Text & "\DbArchive\trans", "R9BACKUP.trans")
                    Catch ex As Exception

                    End Try

                    ' COPY SERVER TRANS
                    Try
                        My.Computer.FileSystem.CopyDirectory(x3install & "\DbArchive\Server\trans", main.serverlocation.Text & "\DbArchive\trans")
                    Catch ex As Exception

                    End Try


                    ' COPY NEW DEFS INTO DBARCHIVE
                    Try

                        ' Copies every *.def from the install source's Defs folder into the
                        ' archive root with overwrite True, so these replace anything that the
                        ' backup move above left behind.
                        For Each prerelease As String In System.IO.Directory.GetFiles(x3install & "\DbArchive\Defs", "*.def")

                            If System.IO.File.Exists(prerelease) = True Then
                                Dim RSspfilename As String = String.Empty
                                RSspfilename = System.IO.Path.GetFileName(prerelease)
                                Dim fullR9SPspfilename As String = String.Empty
                                fullR9SPspfilename = main.serverlocation.Text & "\DbArchive\" & RSspfilename
                                System.IO.File.Copy(prerelease, fullR9SPspfilename, True)
                            End If

                        Next

                    Catch ex As Exception
                    End Try
                    ' CHANGE DEFAULT LOCATIONS
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\DbArchive")
                    Catch
                    End Try
                    ' actualinstalldir holds the server path with doubled backslashes, for example
                    ' D:\\V1 for D:\V1, and is the [V1PATH] value used in the archive definitions
                    ' below.
                    actualinstalldir.Text = main.serverlocation.Text.Replace("\", "\\")
                    ' UPDATE DEFAULT LOCATIONS
                    Try

                        ' The archive definitions take [V1PATH] from actualinstalldir and
                        ' [APPSERVER] from this machine's name; their [LOCATION] token is not
                        ' touched here.
                        For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\DbArchive\", "*.def")
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", actualinstalldir.Text))
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[APPSERVER]", System.Environment.MachineName))
                        Next

                    Catch ex As Exception

                    End Try
                    System.Threading.Thread.Sleep(500)
                    Me.Update()

                    ToolStripToolStripProgressBar1.Value = 40
                    Me.Update()
                    ' REMOVE EXISTING PROCESS TO PROCESS.PRER10UPDATE
                    Try
                        ' The old Process folder is set aside as Process.PRER10UPDATE so the copy
                        ' below starts from the install source's tree. A failed rename is ignored
                        ' and the copy still runs.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.Text & "\Process", "Process.PRER10UPDATE")
                    Catch ex As Exception

                    End Try

                    ' COPY NEW PROCESS DIRECTORY
                    Try
                        My.Computer.FileSystem.CopyDirectory(x3install & "\Process", main.serverlocation.Text & "\Process")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Attributes are reset only on files directly in Process, so the token
                        ' passes below can write them; files in subfolders such as the web
                        ' server's conf and cgi-bin are handled by their own later calls or not at
                        ' all.
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process")
                    Catch
                    End Try
                    ' UPDATE ALL DEFINITION FILE [V1PATH] IN THE PROCESS DIRECTORY
                    Try

                        ' Same token fill as dbpdf: [V1PATH] gets doubled backslashes and
                        ' [LOCATION] DBARCHIVE, for Process\*.def only. A wider *.* pass over
                        ' Process follows later.
                        For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.def")
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[LOCATION]", "DBARCHIVE"))
                        Next

                    Catch ex As Exception

                    End Try
                    ' UPDATE DBARCHIVE V1_SETTINGS UPDATE [APPSERVER] AND [V1PATH] and LANGMARKER
                    Try
                        ' V1_SETTINGS.def gets [APPSERVER], [V1PATH] and a language marker from
                        ' the language combo, for example Deutsch gives GERMAN; a language text
                        ' matching none of the five branches leaves [LANGMARKER] in the file. A
                        ' missing V1_SETTINGS.def throws on the first read and all three
                        ' replacements are skipped.
                        Dim v1settings As String = main.serverlocation.Text & "\DbArchive\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[APPSERVER]", System.Environment.MachineName))
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        If language.languagecb.Text = "English" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "ENGLISH"))
                        ElseIf language.languagecb.Text = "Français" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "FRENCH"))
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "GERMAN"))
                        ElseIf language.languagecb.Text = "Español" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "SPANISH"))
                        ElseIf language.languagecb.Text = "Português" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "PORTUGUESE"))
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        My.Computer.FileSystem.CopyFile(x3install & "\Process\httpPost.exe", main.serverlocation.Text & "\Process\httpPost.exe", True)
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Me.Update()
                    ' Replace all EDD with EDM references and enable FAXENABLED depending on SolviFen directory
                    Try
                        Dim v1settings As String = main.serverlocation.Text & "\DbArchive\" & "V1_SETTINGS.def"
                        ' Every occurrence of EDD in V1_SETTINGS.def becomes EDM, not only whole
                        ' words, so any longer token that contains those three letters changes
                        ' too.
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("EDD", "EDM"))
                    Catch ex As Exception

                    End Try
                    Dim dbfaxexists As Boolean
                    ' dbfaxexists checks the fax server folder under the server path. With it
                    ' absent, FAXENABLED,,"YES" is rewritten to "NO"; with it present, the
                    ' reverse. These writes sit outside any inner Try, so a missing
                    ' V1_SETTINGS.def throws FileNotFoundException into the outer Catch and ends
                    ' the run.
                    dbfaxexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\SolviFen")
                    If Not dbfaxexists Then
                        Dim v1settings As String = main.serverlocation.Text & "\DbArchive\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("FAXENABLED,,""YES""", "FAXENABLED,,""NO"""))
                    ElseIf dbfaxexists Then
                        Dim v1settings As String = main.serverlocation.Text & "\DbArchive\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("FAXENABLED,,""NO""", "FAXENABLED,,""YES"""))
                    End If

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 45
                    Me.Update()

                    'new change national settings to USD
                    Dim REGIONALchk As String
                    ' Only a machine whose current region reports the English name "United States"
                    ' takes this branch, which replaces every EUR in V1_SETTINGS.def with US,
                    ' substrings included.
                    REGIONALchk = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchk = "United States" Then
                        'default to tradional USD settings
                        Try
                            Dim v1settings As String = main.serverlocation.Text & "\DbArchive\" & "V1_SETTINGS.def"
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("EUR", "US"))
                        Catch ex As Exception

                        End Try
                    End If
                    'REMOVE EXISTING HTTPD.CONF WITH PRE R10 and copy R10 EDMAPACHE HTTPD.CONF INTO LOCATION & Update locations
                    Dim updateresult As String
                    ' updateresult becomes the fourth line of the log written after the archive
                    ' steps: a success or failure sentence on US machines, otherwise "". Every
                    ' path through this If assigns it before that log write reads it.
                    Dim REGIONALchkdbweb As String
                    REGIONALchkdbweb = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchkdbweb = "United States" Then
                        'find dbwebq.ini location
                        Try
                            Dim strmgtyp As String = ""
                            Dim strline As String = ""
                            ' Finds the first line starting with "DbWebQ httpd.conf:" and turns
                            ' its path into the DbWebQ.ini beside it. Example: "DbWebQ httpd.conf:
                            ' D:\Web\conf\httpd.conf" becomes D:\Web\cgi-bin\DbWebQ.ini. The
                            ' prefix replace expects exactly one space after the colon. When no
                            ' line matches, strline stays empty, so the path is empty and the
                            ' write fails. A failed read lands in the Catch, which records the
                            ' failure text.
                            Dim StreamRead As New System.IO.StreamReader(main.serverlocation.Text & "\logs\x3installation.log")
                            While StreamRead.EndOfStream = False
                                strmgtyp = StreamRead.ReadLine
                                If strmgtyp.StartsWith("DbWebQ httpd.conf:") Then
                                    strline = strmgtyp
                                    Exit While
                                End If
                            End While
                            StreamRead.Close()
                            dbwebqdotini.Text = strline
                            Me.Update()
                            dbwebqdotini.Text = dbwebqdotini.Text.Replace("DbWebQ httpd.conf: ", "")
                            dbwebqdotini.Text = dbwebqdotini.Text.Replace("conf\httpd.conf", "cgi-bin\DbWebQ.ini")
                            Me.Update()
                            Dim v1settings As String = dbwebqdotini.Text
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("ViewToPDF=1", "ViewToPDF=1" + vbCrLf + "Locale=US"))
                            updateresult = "Image viewer locale update successful."
                        Catch ex As Exception
                            updateresult = "Installation log file not found, image viewer locale update not possible."
                        End Try

                    Else
                        updateresult = ""
                    End If
                    Try

                        Dim apacheserver As String = main.serverlocation.Text & "\Process\EDMAPACHE\conf\httpd.conf"
                        ' Each line replaces one default path with the matching path under the
                        ' server tree and then turns every backslash in the whole file into a
                        ' forward slash. With server path D:\V1, C:/EDMAPACHE becomes
                        ' D:/V1/Process/EDMAPACHE. The three reads and writes run in order on the
                        ' same file, so a failure on one skips those after it.
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("C:/EDMAPACHE", main.serverlocation.Text & "\Process\EDMAPACHE").Replace("\", "/"))
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("c:/axis2c-bin-1.6.0-win32", main.serverlocation.Text & "\Process\axis2c-bin-1.6.0-win32").Replace("\", "/"))
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("c:/axis2.log", main.serverlocation.Text & "\Process\EDMAPACHE\axis.log").Replace("\", "/"))

                    Catch ex As Exception
                    End Try

                    Try
                        Dim filepathone As String = main.serverlocation.Text & "\EDMAPACHE.bat"
                        Dim rawlinesone(2) As String
                        rawlinesone(0) = "cd\"
                        ' The batch first goes to the drive root, then uses cd /d, so it switches
                        ' drive and folder in one step into the web server's bin folder. The
                        ' install line registers a service under the quoted name that the net
                        ' start command below uses.
                        rawlinesone(1) = "cd /d " & Quote(main.serverlocation.Text & "\Process\EDMAPACHE\bin")
                        rawlinesone(2) = "httpd.exe -n " & Quote("EDM Apache") & " -k install"
                        Dim writerfileone As New System.IO.StreamWriter(filepathone)

                        For i3% = 0 To 2
                            writerfileone.WriteLine(rawlinesone(i3))
                        Next
                        writerfileone.Close()

                        System.Threading.Thread.Sleep(500)
                    Catch
                    End Try


                    ' Shell with Wait True blocks until the batch exits, so the service is
                    ' registered before the batch file is deleted and before net start runs;
                    ' AppWinStyle.Hide keeps the console window from showing.
                    Try
                        'INSTALL NON PROCESS DEPENDANT APACHE SERVICES
                        Shell(Quote(main.serverlocation.Text & "\EDMAPACHE.bat"), AppWinStyle.Hide, True)
                    Catch
                    End Try
                    Me.Update()
                    System.Threading.Thread.Sleep(2000)
                    ' REMOVE EDMAPACHE.BAT
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\EDMAPACHE.bat")
                    Catch
                    End Try
                    System.Threading.Thread.Sleep(500)
                    ' STARTS SERVICES
                    Shell("net start " & Quote("EDM Apache"), AppWinStyle.MinimizedFocus, False)
                    ' net start was launched with Wait False, so this three-second sleep is the
                    ' only pause before the token pass below rewrites files in the Process folder
                    ' the started service serves from.
                    System.Threading.Thread.Sleep(3000)
                    ' REPLACE KEY REFERENCES (PROCESSPATH,V1PATH,APPSERVER,WEBDBSERVER)
                    For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.*")
                        ' This loop and the ones after it sit outside any inner Try, so one file
                        ' that cannot be read or written ends the whole update at the outer
                        ' Catch. [PROCESSPATH] gets single backslashes while [V1PATH] gets doubled
                        ' ones. [APPSERVERPORT] is always 31491, the same port written into
                        ' DbWebQ.ini and servers.txt. [WEBSERVER] and [WEBSERVERPORT] come from
                        ' the hidden boxes filled while browsing solution.xml, and they are empty
                        ' when those tags were missing.
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[PROCESSPATH]", main.serverlocation.Text & "\Process"))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[APPSERVER]", System.Environment.MachineName))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[APPSERVERPORT]", "31491"))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[WEBSERVER]", x3webservername.Text))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[WEBSERVERPORT]", x3webserverport.Text))

                    Next
                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 50
                    Me.Update()
                    'LANGUAGE SETTINGS AND DB POOL ALIAS UPDATES
                    For Each soap As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.soap")

                        ' Every *.soap in Process gets the pool language, alias user, alias
                        ' password and alias name from this form. The PasswordChar set in Load
                        ' only masks the box on screen; Text holds the typed value, which is
                        ' written into the file as typed.
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLLANG]", langcbbox.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLUSER]", poolaliasuser.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLPASS]", poolaliaspass.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLALIAS]", poolaliasname.Text))
                    Next
                    ' FIX DOUBLE BACKSLASHES IN BATCH FILES
                    For Each batappsrv As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.bat")

                        ' The *.* pass above put doubled backslashes into .bat files through
                        ' [V1PATH]; this collapses every "\\" pair to one, so D:\\V1 becomes D:\V1
                        ' again in the batch files.
                        System.IO.File.WriteAllText(batappsrv, System.IO.File.ReadAllText(batappsrv).Replace("\\", "\"))

                    Next
                    ' RENAMING SERVER DBWEBQ.INI TO NEW APPSERVER & WEBDBSERVER
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin")
                    Catch
                    End Try
                    Dim apacheserver2 As String = main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\" & "DbWebQ.ini"
                    ' DbWebQ.ini in Process's cgi-bin has its default ServerName line, its host:80
                    ' pair and its document root rewritten to this machine, port 31491 and the
                    ' server tree's htdocs. These writes sit outside any Try, so a missing ini
                    ' ends the run at the outer Catch.
                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("ServerName=W2K8R2ENX3V6SQL", "ServerName=" & System.Environment.MachineName))


                    ' The default host with port 80 becomes this machine with 31491, the same port
                    ' [APPSERVERPORT] received above and the one written to the DBQ line of
                    ' servers.txt at the end.
                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("W2K8R2ENX3V6SQL:80", System.Environment.MachineName & ":31491"))
                    ' CHANGE POINT IN DBWEBQ.INI to new Process location
                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("D:\SAGE\SAFEX3\WEBSRV\WebTools\SOFTS\HTTPD\ADXDOCS", main.serverlocation.Text & "\Process\EDMAPACHE\htdocs"))
                    ' IMAGE VIEWER LOCALE
                    Dim REGIONALchkdbwebini As String
                    REGIONALchkdbwebini = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchkdbwebini = "United States" Then
                        'default to tradional USD settings

                        System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("ViewToPDF=1", "ViewToPDF=1" + vbCrLf + "Locale=US"))

                    End If


                    ' For the four non-English languages the translated DbResource.ini is copied
                    ' into cgi-bin without overwrite, so an existing file makes the copy throw and
                    ' the Catch keeps the current one. English copies nothing.
                    Try
                        'Update profile for DbResources to point to process dbresources
                        If language.languagecb.Text = "English" Then
                        ElseIf language.languagecb.Text = "Français" Then
                            'change to French DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\FRENCH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            'change to German DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\GERMAN\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Español" Then
                            'change to Spanish DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\SPANISH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Português" Then
                            'change to Portuguese DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\PORTUGUESE\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        End If
                    Catch
                    End Try

                    Try
                        ' Each of the three cache folders receives an empty cclean.txt;
                        ' WriteAllText with append False creates or empties it. A missing folder
                        ' throws, and each write has its own Try so the others still run. The same
                        ' three folders appear in cacheclean.ini below.
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text & "\DbArchive\cache\cclean.txt", String.Empty, False)
                    Catch
                    End Try
                    Try
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text & "\temp\cclean.txt", String.Empty, False)
                    Catch
                    End Try

                    Try
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text & "\Process\EDMAPACHE\htdocs\v1images\cclean.txt", String.Empty, False)
                    Catch
                    End Try
                    Try
                        'Update cacheclean.ini
                        Dim cacheclean As String = main.serverlocation.Text & "\DbArchive\" & "cacheclean.ini"
                        ' cacheclean.ini is built from six fixed lines: a [SETTINGS] header,
                        ' HOMEDIR for the archive folder, CACHEDIR2 and CACHEDIR3 for the temp and
                        ' v1images folders, and the poll time and max age values written exactly
                        ' as shown. StreamWriter without append replaces any earlier file.
                        Dim rawlinesone(5) As String
                        rawlinesone(0) = "[SETTINGS]"
                        rawlinesone(1) = "HOMEDIR=" & main.serverlocation.Text & "\DbArchive\"
                        rawlinesone(2) = "CACHEDIR2=" & main.serverlocation.Text & "\temp\"
                        rawlinesone(3) = "CACHEDIR3=" & main.serverlocation.Text & "\Process\EDMAPACHE\htdocs\v1images\"
                        rawlinesone(4) = "CACHEPOLLTIME=60"
                        rawlinesone(5) = "CACHEMAXAGE=7200"

                        Dim writerfileone As New System.IO.StreamWriter(cacheclean)

                        For i3% = 0 To 5
                            writerfileone.WriteLine(rawlinesone(i3))
                        Next
                        writerfileone.Close()
                    Catch
                    End Try

                    System.Threading.Thread.Sleep(500)
                    'INSTALL CACHE CLEAN SERVICE
                    Try
                        ' installcc.bat changes to the archive folder and runs CacheClean.exe
                        ' -install, which needs the CacheClean.exe copied earlier in this branch;
                        ' appservername is not used when the lines are built.
                        Dim appservername As String = System.Environment.MachineName
                        Dim filepath As String = main.serverlocation.Text & "\installcc.bat"
                        Dim rawlines(2) As String
                        rawlines(0) = "cd\"

                        rawlines(1) = "cd /d " & Quote(main.serverlocation.Text & "\DbArchive\")

                        ' The service name is quoted, and the ini path is passed with Quote,
                        ' like the folder on the line above.
                        rawlines(2) = "CacheClean.exe -install ""DbArchive: Cache Cleaner"" " & Quote(main.serverlocation.Text & "\DbArchive\cacheclean.ini")

                        Dim writerfile As New System.IO.StreamWriter(filepath)

                        For i% = 0 To 2
                            writerfile.WriteLine(rawlines(i))
                        Next
                        writerfile.Close()

                        ' The install batch is waited on, so the service is registered before
                        ' the description is written and the start is attempted.
                        Shell(Quote(main.serverlocation.Text & "\installcc.bat"), AppWinStyle.Hide, True)

                    Catch
                    End Try


                    System.Threading.Thread.Sleep(500)

                    Try
                        ' CHANGE REGEDIT
                        Dim IN_Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
                        ' Writes to HKLM under CurrentControlSet, which needs administrator
                        ' rights. The key name has to match the "CacheClean" service
                        ' name started below.
                        Dim IN_Key As Microsoft.Win32.RegistryKey = IN_Reg.CreateSubKey("SYSTEM\CurrentControlSet\services\CacheClean")

                        Call IN_Key.SetValue("description", "Periodically polling pre designated cache areas and clearing them of files")

                    Catch
                    End Try
                    ' STARTS SERVICES
                    Try
                        ' Starts the CacheClean service and waits up to ten seconds for Running.
                        ' If the service was not registered or is already running, Start throws,
                        ' and the Catch moves on to deleting installcc.bat.
                        Dim allNotStarted2 As New ServiceProcess.ServiceController
                        allNotStarted2.ServiceName = "CacheClean"
                        Dim timeSpan2 As New TimeSpan(0, 0, 10)
                        allNotStarted2.Start()
                        allNotStarted2.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timeSpan2)
                    Catch
                    End Try

                    Try
                        'DELETE INSTALLCC.BAT
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\installcc.bat")
                    Catch
                    End Try

                    Dim dbcapserver As Boolean
                    ' Each DbCapture stop has its own Try. ServiceController.Stop throws when a
                    ' service is not installed or is already stopped, and WaitForStatus throws
                    ' TimeoutException after 10 seconds. Either one is ignored and the next
                    ' service is stopped.
                    dbcapserver = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbCapture")

                    ' UPDATE DBCAPTURE IF EXISTS
                    If dbcapserver = True Then

                        'STOP CAPTURE SERVICES AND REFRESH
                        'STOP SERVICE
                        Dim NotStarted As New ServiceProcess.ServiceController
                        ' dbcapserver selects the capture update: five capture services are
                        ' stopped before their files are replaced, and they are started again
                        ' after the new packages and executables are in place.
                        NotStarted.ServiceName = "DbCapComms"
                        Dim TimeSpan As New TimeSpan(0, 0, 10)
                        Try
                            NotStarted.Stop()
                            NotStarted.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan)
                        Catch
                        End Try
                        Me.Update()
                        'STOP SERVICE
                        Dim NotStarted13 As New ServiceProcess.ServiceController
                        NotStarted13.ServiceName = "DbCSCaptureServer"
                        Dim TimeSpan13 As New TimeSpan(0, 0, 10)
                        Try
                            NotStarted13.Stop()
                            NotStarted13.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan13)
                        Catch
                        End Try

                        Me.Update()
                        'STOP SERVICE
                        Dim NotStarted12 As New ServiceProcess.ServiceController
                        NotStarted12.ServiceName = "DbCSCaptureServerExport"
                        Dim TimeSpan12 As New TimeSpan(0, 0, 10)
                        Try
                            NotStarted12.Stop()
                            NotStarted12.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan12)
                        Catch
                        End Try
                        Me.Update()

                        'STOP SERVICE
                        Dim NotStarted15 As New ServiceProcess.ServiceController
                        NotStarted15.ServiceName = "DbCapturePDFFileWatcher"
                        Dim TimeSpan15 As New TimeSpan(0, 0, 10)
                        Try
                            NotStarted15.Stop()
                            NotStarted15.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan15)
                        Catch
                        End Try
                        Me.Update()
                        'STOP SERVICE
                        Dim NotStarted16 As New ServiceProcess.ServiceController
                        NotStarted16.ServiceName = "DbCSCaptureServerUnpack"
                        Dim TimeSpan16 As New TimeSpan(0, 0, 10)
                        Try
                            NotStarted16.Stop()
                            NotStarted16.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan16)
                        Catch
                        End Try
                        Me.Update()

                        System.Threading.Thread.Sleep(1000)
                        'DEPLOY NEW DBCAPBACKGROUND
                        Try
                            ' Each msiexec call runs with /qn, so no installer dialog appears,
                            ' sets TARGETDIR to the matching folder under the server path and is
                            ' waited on through Shell's Wait True, so the packages install one
                            ' after another in this order.
                            Shell("msiexec /i " & Quote(x3install & "\DbCapture\" & "DbCapBackground.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapBackground") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Catch
                        End Try
                        'DEPLOY NEW DBCAPUTIL
                        Try
                            Shell("msiexec /i " & Quote(x3install & "\DbCapture\" & "DbCapUtil.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapture Util") & " /qn", AppWinStyle.MinimizedFocus, True)

                        Catch
                        End Try

                        'DEPLOY NEW DBCAPCOMMS
                        Try
                            Shell("msiexec /i " & Quote(x3install & "\DbCapture\" & "DbCapComms.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapture Communications Server") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Catch
                        End Try

                        'COPY NEW DBCSCAPTURESERVER, DBCSCAPTURESERVEREXPORT AND UNPACK SERVER TO DBCAPTURE BACKGROUND DIRECTORY
                        Try

                            ' The three copies overwrite and share one Try, so a failure on the
                            ' first leaves the other two targets unchanged. They run while the
                            ' services stopped above are still down.
                            My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServer.exe", True)
                            My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\DbCSCaptureServerExport.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServerExport.exe", True)
                            My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServerUnpack.exe", True)

                        Catch ex As Exception

                        End Try
                        Try
                            'COPY DEFAULT PROFILE
                            If language.languagecb.Text = "English" Then
                                ' The profile for the chosen language is deleted and then copied
                                ' back with overwrite; because both share one Try, a profile that
                                ' does not exist makes the delete throw and the copy is skipped,
                                ' so no profile is added where none existed.
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\Profile\ENG_DbCapture.DBCP", main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Français" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\Profile\FRA_DbCapture.DBCP", main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Español" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\Profile\SPA_DbCapture.DBCP", main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Português" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\Profile\POR_DbCapture.DBCP", main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Deutsch" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\Profile\GER_DbCapture.DBCP", main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP", True)
                            End If
                        Catch ex As Exception
                        End Try
                        'DBCAPCOMMS STARTUP
                        Try
                            'Start DbCapcomms.exe -d queueupdate
                            Dim Info As New ProcessStartInfo

                            ' DbCapComms.exe is started directly, hidden, with the -queueupdate
                            ' and debug-port arguments before its service is restarted; the
                            ' service start below comes after this process is killed.
                            Info.FileName = main.serverlocation.Text & "\DbCapture Communications Server\DbCapComms.exe"

                            Info.Arguments = "-debug 31450@any -queueupdate"
                            Info.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                            System.Diagnostics.Process.Start(Info)
                        Catch ex As Exception

                        End Try
                        ' The four seconds are the whole time the directly started DbCapComms gets
                        ' before killprocess ends it; no check confirms it finished. Because the
                        ' kill runs before the services are started again, the service instance
                        ' started afterwards is not among the processes killed.
                        System.Threading.Thread.Sleep(4000)

                        Try
                            'Kill dbcapcomms
                            killprocess("DbCapComms")

                        Catch ex As Exception

                        End Try
                        System.Threading.Thread.Sleep(1000)
                        'START UP SERVICES AGAIN
                        Try
                            'START SERVICE
                            Dim notstarted20 As New ServiceProcess.ServiceController
                            ' The services start in this order: capture server, export, PDF file
                            ' watcher, unpack, then communications. Each waits up to ten seconds
                            ' for Running, and a failure on one is ignored so the next still
                            ' starts.
                            notstarted20.ServiceName = "DbCSCaptureServer"
                            Dim timespan20 As New TimeSpan(0, 0, 10)
                            notstarted20.Start()
                            notstarted20.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timespan20)
                            Me.Update()
                        Catch
                        End Try
                        Try
                            'START SERVICE
                            Dim notstarted19 As New ServiceProcess.ServiceController
                            notstarted19.ServiceName = "DbCSCaptureServerExport"
                            Dim timespan19 As New TimeSpan(0, 0, 10)
                            notstarted19.Start()
                            notstarted19.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timespan19)
                            Me.Update()
                        Catch
                        End Try
                        Try
                            'START SERVICE
                            Dim notstarted17 As New ServiceProcess.ServiceController
                            notstarted17.ServiceName = "DbCapturePDFFileWatcher"
                            Dim timespan17 As New TimeSpan(0, 0, 10)
                            notstarted17.Start()
                            notstarted17.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timespan17)
                            Me.Update()
                        Catch
                        End Try
                        Try
                            'START SERVICE
                            Dim notstarted18 As New ServiceProcess.ServiceController
                            notstarted18.ServiceName = "DbCSCaptureServerUnpack"
                            Dim timespan18 As New TimeSpan(0, 0, 10)
                            notstarted18.Start()
                            notstarted18.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timespan18)
                            Me.Update()
                        Catch
                        End Try
                        Try
                            'START SERVICE
                            Dim notstarted14 As New ServiceProcess.ServiceController
                            notstarted14.ServiceName = "DbCapComms"
                            Dim timespan14 As New TimeSpan(0, 0, 10)
                            notstarted14.Start()
                            notstarted14.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, timespan14)
                            Me.Update()

                        Catch ex As Exception
                        End Try
                        'ADD DIRECTORY INCASE NOT EXSIT
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture\defs\PRER10UPDATE")
                        'RENAME INVOICE AND EXPENSE REPORTS
                        My.Computer.FileSystem.MoveFile(main.serverlocation.Text & "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", main.serverlocation.Text & "\DbCapture\defs\PRER10UPDATE\X3EDM_DBC_OCRVALIDATE.def")
                        ' Both moves and the two copies below sit outside any inner Try: a missing
                        ' source definition, or one of that name already in PRER10UPDATE, throws
                        ' into the outer Catch and ends the run before the log lines, registry
                        ' mark and servers.txt are written.
                        My.Computer.FileSystem.MoveFile(main.serverlocation.Text & "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", main.serverlocation.Text & "\DbCapture\defs\PRER10UPDATE\X3EDM_DBC_OCREXPORT.def")

                        'COPY NEW DBCAP DEFS
                        My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", main.serverlocation.Text & "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", True)
                        My.Computer.FileSystem.CopyFile(x3install & "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", main.serverlocation.Text & "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", True)
                        Try
                            ' Every definition in the capture defs folder, including the two new
                            ' ones, gets [V1PATH] with doubled backslashes; one unreadable file
                            ' ends the loop early.
                            For Each customdef As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\DbCapture\defs\", "*.def")
                                System.IO.File.WriteAllText(customdef, System.IO.File.ReadAllText(customdef).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            Next
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        ' Appends four lines to the update log; the fourth is updateresult, which
                        ' is an empty line on machines outside the United States region.
                        Dim formlogfile1 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                        Dim formfileIntroStrings1(3) As String
                        formfileIntroStrings1(0) = "DBPDF.def updated"
                        formfileIntroStrings1(1) = "All definition files updated in the " & main.serverlocation.Text & "\DbArchive folder"
                        formfileIntroStrings1(2) = "EDM Apache installed and applied"
                        formfileIntroStrings1(3) = updateresult
                        Dim formwriteralso1 As New System.IO.StreamWriter(formlogfile1, True)

                        For ic1% = 0 To 3
                            formwriteralso1.WriteLine(formfileIntroStrings1(ic1))
                        Next
                        formwriteralso1.Close()
                    Catch
                    End Try

                Else
                    Try
                        ' With no archive folder the same DBPDF.def backup, replace and token
                        ' sequence runs against dbpdf, but [LOCATION] is filled with dbpdf instead
                        ' of DBARCHIVE.
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                        System.Threading.Thread.Sleep(500)
                    Catch
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def.PRER10UPDATE")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\dbpdf\DBPDF.def")
                        My.Computer.FileSystem.CopyFile(x3install & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def")
                    Catch

                    End Try

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 30
                    Me.Update()
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                    Catch
                    End Try
                    Try
                        For Each prerrel As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\dbpdf\", "*.def")
                            System.IO.File.WriteAllText(prerrel, System.IO.File.ReadAllText(prerrel).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            ' Here [LOCATION] becomes dbpdf for every dbpdf definition, the one
                            ' place where the two branches write a different value into the same
                            ' token.
                            System.IO.File.WriteAllText(prerrel, System.IO.File.ReadAllText(prerrel).Replace("[LOCATION]", "dbpdf"))
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        My.Computer.FileSystem.CopyDirectory(x3install & "\dbpdf\email_trans", main.serverlocation.Text & "\dbpdf\email_trans")
                    Catch
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(x3install & "\dbpdf\gs\GS.ps", main.serverlocation.Text & "\dbpdf\gs\GS.ps")
                    Catch ex As Exception

                    End Try
                    System.Threading.Thread.Sleep(500)

                    ' UPDATE ALL DEFINITION FILE [V1PATH] IN THE PROCESS DIRECTORY
                    ToolStripToolStripProgressBar1.Value = 35
                    Me.Update()
                    Try

                        ' As in the archive branch, Process is set aside and copied fresh from the
                        ' install source, and the *.def files inside get [V1PATH] and
                        ' [LOCATION]=dbpdf.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.Text & "\Process", "Process.PRER10UPDATE")
                    Catch ex As Exception

                    End Try
                    Try
                        My.Computer.FileSystem.CopyDirectory(x3install & "\Process", main.serverlocation.Text & "\Process")
                    Catch ex As Exception

                    End Try
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process")
                    Catch
                    End Try
                    Try
                        For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.def")
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[LOCATION]", "dbpdf"))
                        Next

                    Catch ex As Exception

                    End Try
                    ' UPDATE DBPDF V1_SETTINGS UPDATE [APPSERVER] and [V1PATH] and LANGMARKER
                    Try
                        ' V1_SETTINGS.def is edited under dbpdf in this branch, with the same
                        ' three replacements and language markers as the archive branch.
                        Dim v1settings As String = main.serverlocation.Text & "\dbpdf\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[APPSERVER]", System.Environment.MachineName))
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        If language.languagecb.Text = "English" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "ENGLISH"))
                        ElseIf language.languagecb.Text = "Français" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "FRENCH"))
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "GERMAN"))
                        ElseIf language.languagecb.Text = "Español" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "SPANISH"))
                        ElseIf language.languagecb.Text = "Português" Then
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("[LANGMARKER]", "PORTUGUESE"))
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(x3install & "\Process\httpPost.exe", main.serverlocation.Text & "\Process\httpPost.exe", True)
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 40
                    Me.Update()
                    Try
                        Dim v1settings As String = main.serverlocation.Text & "\dbpdf\" & "V1_SETTINGS.def"
                        ' This branch replaces every EDM in V1_SETTINGS.def with EDD, the reverse
                        ' of the archive branch, so the file ends up with the EDD spelling.
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("EDM", "EDD"))
                    Catch ex As Exception

                    End Try
                    Dim dbfaxexists As Boolean
                    dbfaxexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\SolviFen")
                    ' Same fax toggle on the dbpdf V1_SETTINGS.def, also outside any Try, so a
                    ' missing file ends the run at the outer Catch.
                    If Not dbfaxexists Then
                        Dim v1settings As String = main.serverlocation.Text & "\dbpdf\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("FAXENABLED,,""YES""", "FAXENABLED,,""NO"""))
                    ElseIf dbfaxexists Then
                        Dim v1settings As String = main.serverlocation.Text & "\dbpdf\" & "V1_SETTINGS.def"
                        System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("FAXENABLED,,""NO""", "FAXENABLED,,""YES"""))
                    End If
                    System.Threading.Thread.Sleep(500)

                    'new change national settings to USD
                    Dim REGIONALchk As String
                    REGIONALchk = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchk = "United States" Then
                        'default to tradional USD settings
                        Try
                            Dim v1settings As String = main.serverlocation.Text & "\dbpdf\" & "V1_SETTINGS.def"
                            System.IO.File.WriteAllText(v1settings, System.IO.File.ReadAllText(v1settings).Replace("EUR", "US"))
                        Catch ex As Exception

                        End Try
                    End If


                    'REMOVE EXISTING HTTPD.CONF WITH PRE R10 and copy R10 EDMAPACHE HTTPD.CONF INTO LOCATION AND UPDATE
                    Try

                        Dim apacheserver As String = main.serverlocation.Text & "\Process\EDMAPACHE\conf\httpd.conf"
                        ' Same three httpd.conf rewrites as the archive branch, each turning every
                        ' backslash in the file into a forward slash.
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("C:/EDMAPACHE", main.serverlocation.Text & "\Process\EDMAPACHE").Replace("\", "/"))
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("c:/axis2c-bin-1.6.0-win32", main.serverlocation.Text & "\Process\axis2c-bin-1.6.0-win32").Replace("\", "/"))
                        System.IO.File.WriteAllText(apacheserver, System.IO.File.ReadAllText(apacheserver).Replace("c:/axis2.log", main.serverlocation.Text & "\Process\EDMAPACHE\axis.log").Replace("\", "/"))

                    Catch ex As Exception
                    End Try

                    Try
                        Dim filepathone As String = main.serverlocation.Text & "\EDMAPACHE.bat"
                        Dim rawlinesone(2) As String
                        rawlinesone(0) = "cd\"
                        rawlinesone(1) = "cd /d " & Quote(main.serverlocation.Text & "\Process\EDMAPACHE\bin")
                        rawlinesone(2) = "httpd.exe -n " & Quote("EDM Apache") & " -k install"

                        Dim writerfileone As New System.IO.StreamWriter(filepathone)

                        For i3% = 0 To 2
                            writerfileone.WriteLine(rawlinesone(i3))
                        Next
                        writerfileone.Close()

                        System.Threading.Thread.Sleep(500)
                    Catch
                    End Try
                    'INSTALL NON PROCESS DEPENDANT APACHE SERVICES
                    Try
                        ' Registers the web server service through the generated batch and waits
                        ' for it to exit before the delete and net start below.
                        Shell(Quote(main.serverlocation.Text & "\EDMAPACHE.bat"), AppWinStyle.Hide, True)
                    Catch
                    End Try
                    Me.Update()
                    System.Threading.Thread.Sleep(2000)
                    ' REMOVE EDMAPACHE.BAT
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\EDMAPACHE.bat")
                    Catch
                    End Try
                    System.Threading.Thread.Sleep(500)
                    ' STARTS SERVICES
                    Shell("net start " & Quote("EDM Apache"), AppWinStyle.MinimizedFocus, False)
                    ' The start is not waited on; this three-second sleep is the only pause before
                    ' Process files are rewritten.
                    System.Threading.Thread.Sleep(3000)
                    ' REPLACE KEY REFERENCES (PROCESSPATH,V1PATH,APPSERVER,WEBDBSERVER)
                    For Each def As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.*")
                        ' This branch repeats the *.* token pass without an inner Try, so one
                        ' unreadable or locked file ends the update at the outer Catch, as in the
                        ' archive branch.
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[PROCESSPATH]", main.serverlocation.Text & "\Process"))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[APPSERVER]", System.Environment.MachineName))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[APPSERVERPORT]", "31491"))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[WEBSERVER]", x3webservername.Text))
                        System.IO.File.WriteAllText(def, System.IO.File.ReadAllText(def).Replace("[WEBSERVERPORT]", x3webserverport.Text))

                    Next
                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 45
                    Me.Update()
                    'LANGUAGE SETTINGS AND DB POOL ALIAS UPDATES
                    For Each soap As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.soap")

                        ' Pool language, user, password and alias go into every *.soap file, as in
                        ' the archive branch.
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLLANG]", langcbbox.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLUSER]", poolaliasuser.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLPASS]", poolaliaspass.Text))
                        System.IO.File.WriteAllText(soap, System.IO.File.ReadAllText(soap).Replace("[POOLALIAS]", poolaliasname.Text))
                    Next
                    ' FIX DOUBLE BACKSLASHES IN BATCH FILES
                    For Each batappsrv As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\Process\", "*.bat")

                        ' Undoes the doubled backslashes that [V1PATH] put into Process batch
                        ' files.
                        System.IO.File.WriteAllText(batappsrv, System.IO.File.ReadAllText(batappsrv).Replace("\\", "\"))

                    Next
                    ' RENAMING SERVER DBWEBQ.INI TO NEW APPSERVER & WEBDBSERVER
                    Try
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin")
                    Catch
                    End Try
                    Dim apacheserver2 As String = main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\" & "DbWebQ.ini"
                    ' Same DbWebQ.ini rewrites as the archive branch: server name, host and port
                    ' 31491, and document root. A missing ini ends the run.
                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("ServerName=W2K8R2ENX3V6SQL", "ServerName=" & System.Environment.MachineName))


                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("W2K8R2ENX3V6SQL:80", System.Environment.MachineName & ":31491"))
                    ' CHANGE POINT IN DBWEBQ.INI to new Process location
                    System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("D:\SAGE\SAFEX3\WEBSRV\WebTools\SOFTS\HTTPD\ADXDOCS", main.serverlocation.Text & "\Process\EDMAPACHE\htdocs"))
                    ' IMAGE VIEWER LOCALE
                    Dim REGIONALchkdbwebini As String
                    REGIONALchkdbwebini = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchkdbwebini = "United States" Then
                        'default to tradional USD settings

                        System.IO.File.WriteAllText(apacheserver2, System.IO.File.ReadAllText(apacheserver2).Replace("ViewToPDF=1", "ViewToPDF=1" + vbCrLf + "Locale=US"))

                    End If

                    Try
                        'Update profile for DbResources to point to process dbresources
                        If language.languagecb.Text = "English" Then
                        ElseIf language.languagecb.Text = "Français" Then
                            'change to French DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\FRENCH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            'change to German DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\GERMAN\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Español" Then
                            'change to Spanish DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\SPANISH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
                        ElseIf language.languagecb.Text = "Português" Then
                            'change to Portuguese DBREsources.ini
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\Translations\PORTUGUESE\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        End If
                    Catch
                    End Try

                    ' This branch logs two fixed lines; updateresult is never set here, so no
                    ' locale result is written.
                    Try
                        Dim formlogfile1 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                        Dim formfileIntroStrings1(1) As String
                        formfileIntroStrings1(0) = "DBPDF.def updated"
                        formfileIntroStrings1(1) = "EDM Apache installed and applied."
                        Dim formwriteralso1 As New System.IO.StreamWriter(formlogfile1, True)

                        For ic1% = 0 To 1
                            formwriteralso1.WriteLine(formfileIntroStrings1(ic1))
                        Next
                        formwriteralso1.Close()
                    Catch
                    End Try

                End If
                Try
                    ' This copy runs after either branch, so httpPost.exe is overwritten from the
                    ' install source even when the copies inside the branches failed.
                    My.Computer.FileSystem.CopyFile(x3install & "\Process\httpPost.exe", main.serverlocation.Text & "\Process\httpPost.exe", True)
                Catch
                End Try
                System.Threading.Thread.Sleep(500)

                ' GATHER CLIENTS

                Try
                    ' CREATE FIELD FOR CLIENT UPDATE IF EXISTS
                    Dim logfile As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                    ' The client section header is appended after the server lines; the client
                    ' version lines below follow it in the same file.
                    Dim formfileIntroStrings0(3) As String
                    formfileIntroStrings0(0) = "###################################################################"
                    formfileIntroStrings0(1) = "CLIENT COMPONENTS"
                    formfileIntroStrings0(2) = "###################################################################"
                    formfileIntroStrings0(3) = ""
                    Dim formwriteralso0 As New System.IO.StreamWriter(logfile, True)

                    For ic0% = 0 To 3
                        formwriteralso0.WriteLine(formfileIntroStrings0(ic0))
                    Next
                    formwriteralso0.Close()
                Catch

                End Try

                Me.Update()

                'DbLogin admin console
                Dim direxists As Boolean
                ' Each client update below runs only when its folder under the client path exists.
                ' The old version is read before msiexec and the new one after, and both go into
                ' one log line. A missing executable makes GetVersionInfo throw before msiexec, so
                ' that client is skipped entirely.
                direxists = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbLogin Admin Console")
                If direxists = True Then
                    Try
                        ' oldversion must be read before the package runs, because the installer
                        ' replaces this executable in place.
                        Dim oldversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbLogin Admin Console\DbLogin Admin Console.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbLoginAdminConsole.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbLogin Admin Console") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim newversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbLogin Admin Console\DbLogin Admin Console.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings(0) As String
                            ' The line reads "DbLogin Admin Console updated from version X to
                            ' version Y", with X and Y taken from ProductVersion before and after
                            ' the install.
                            formfileIntroStrings(0) = "DbLogin Admin Console updated from version " & oldversion.ProductVersion.ToString() & " to version " & newversion.ProductVersion.ToString()
                            Dim formwriteralso As New System.IO.StreamWriter(formlogfile, True)

                            For ic% = 0 To 0
                                formwriteralso.WriteLine(formfileIntroStrings(ic))
                            Next
                            formwriteralso.Close()
                        Catch
                        End Try

                    Catch
                    End Try

                End If

                'BLOB TYPE MANAGER
                ToolStripToolStripProgressBar1.Value = 65
                ' The progress value jumps from 50 or 45 to 65 here, and the next two steps both
                ' set it to 70.
                Me.Update()

                Dim direxists5 As Boolean
                direxists5 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\Blob Type Manager")
                If direxists5 = True Then
                    Try
                        Dim oldVersion5 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\Blob Type Manager\BLOBTypeManager.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\BLOBTypeManager.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\Blob Type Manager") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim newversion5 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\Blob Type Manager\BLOBTypeManager.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile5 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings5(0) As String
                            formfileIntroStrings5(0) = "BLOB Type Manager updated from version " & oldVersion5.ProductVersion.ToString() & " to version " & newversion5.ProductVersion.ToString()
                            Dim formwriteralso5 As New System.IO.StreamWriter(formlogfile5, True)

                            For ic5% = 0 To 0
                                formwriteralso5.WriteLine(formfileIntroStrings5(ic5))
                            Next
                            formwriteralso5.Close()
                        Catch
                        End Try

                    Catch
                    End Try

                End If

                'DBDEPOSIT CLIENT
                ToolStripToolStripProgressBar1.Value = 70
                Me.Update()

                Dim direxists1 As Boolean
                direxists1 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbDeposit Client")
                If direxists1 = True Then
                    Try
                        Dim oldversion1 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbDeposit Client\DbDeposit.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbDepositClient.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbDeposit Client") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim newversion1 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbDeposit Client\DbDeposit.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile1 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings1(0) As String
                            formfileIntroStrings1(0) = "DbDeposit updated from version " & oldversion1.ProductVersion.ToString() & " to version " & newversion1.ProductVersion.ToString()
                            Dim formwriteralso1 As New System.IO.StreamWriter(formlogfile1, True)

                            For ic1% = 0 To 0
                                formwriteralso1.WriteLine(formfileIntroStrings1(ic1))
                            Next
                            formwriteralso1.Close()
                        Catch
                        End Try

                    Catch
                    End Try

                End If
                Me.Update()
                'DBSCANNER CLIENT
                Dim direxists3 As Boolean
                direxists3 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbScanner")
                If direxists3 = True Then
                    Try
                        Dim oldversion3 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbScanner\DbScanner.exe")

                        ' Updates the scanner client the same way; the two registry writes after
                        ' it run only when the scanner folder exists.
                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbScannerSetup.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbScanner") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim newversion3 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbScanner\DbScanner.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile3 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings3(0) As String
                            formfileIntroStrings3(0) = "DbScanner updated from version " & oldversion3.ProductVersion.ToString() & " to version " & newversion3.ProductVersion.ToString()
                            Dim formwriteralso3 As New System.IO.StreamWriter(formlogfile3, True)

                            For ic3% = 0 To 0
                                formwriteralso3.WriteLine(formfileIntroStrings3(ic3))
                            Next
                            formwriteralso3.Close()
                        Catch
                        End Try

                    Catch
                    End Try

                    ' SET BLACKICE1D OPTION
                    Try
                        ' BlackIce1D="1" is written to both the native and the Wow6432Node
                        ' settings keys under HKLM, which needs administrator rights. Both writes
                        ' share one Try, so a failure on the first skips the second.
                        Dim IN_ScannerCheck As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
                        Dim IN_ScannerKey As Microsoft.Win32.RegistryKey = IN_ScannerCheck.CreateSubKey("SOFTWARE\ElviRa\DbAcquire\Settings")

                        Call IN_ScannerKey.SetValue("BlackIce1D", "1")

                        Dim IN_ScannerCheck64 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
                        Dim IN_ScannerKey64 As Microsoft.Win32.RegistryKey = IN_ScannerCheck64.CreateSubKey("SOFTWARE\Wow6432Node\ElviRa\DbAcquire\Settings")

                        Call IN_ScannerKey64.SetValue("BlackIce1D", "1")

                    Catch
                    End Try
                End If
                ' SOLVIFEN CLIENT
                ToolStripToolStripProgressBar1.Value = 70
                Me.Update()

                Dim direxists2 As Boolean
                ' Same old-version, install, new-version and log sequence for the fax client
                ' folder.
                direxists2 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\SolviFen Client")
                If direxists2 = True Then
                    Try
                        Dim oldversion2 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\SolviFen Client\SolviFen.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\SolviFenClient.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\SolviFen Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        Dim newversion2 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\SolviFen Client\SolviFen.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile2 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings2(0) As String
                            formfileIntroStrings2(0) = "SolviFen Admin Client updated from version " & oldversion2.ProductVersion.ToString() & " to version " & newversion2.ProductVersion.ToString()
                            Dim formwriteralso2 As New System.IO.StreamWriter(formlogfile2, True)

                            For ic2% = 0 To 0
                                formwriteralso2.WriteLine(formfileIntroStrings2(ic2))
                            Next
                            formwriteralso2.Close()
                        Catch
                        End Try
                    Catch
                    End Try

                End If
                Me.Update()
                'DBMAIL ADMIN CLIENT
                Dim direxists4 As Boolean
                direxists4 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbMail Admin Client")
                If direxists4 = True Then
                    Try
                        Dim oldversion4 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbMail Admin Client\DbMailAdmin.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbMailAdmin.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbMail Admin Client") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim newversion4 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbMail Admin Client\DbMailAdmin.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile4 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings4(0) As String
                            formfileIntroStrings4(0) = "DbMail Admin Client updated from version " & oldversion4.ProductVersion.ToString() & " to version " & newversion4.ProductVersion.ToString()
                            Dim formwriteralso4 As New System.IO.StreamWriter(formlogfile4, True)

                            For ic4% = 0 To 0
                                formwriteralso4.WriteLine(formfileIntroStrings4(ic4))
                            Next
                            formwriteralso4.Close()
                        Catch

                        End Try

                    Catch
                    End Try

                End If
                ToolStripToolStripProgressBar1.Value = 75
                Me.Update()
                ' CHECK FOR DBCAPTURE - Must be on Interactive Client machine as well
                Dim direxists6 As Boolean
                direxists6 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbCapture Admin")
                If direxists6 = True Then
                    Try
                        Dim oldversion6 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbCapture Admin\DbCapAdmin.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbCapture\DbCapAdmin.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbCapture Admin") & " /qn", AppWinStyle.MinimizedFocus, True)

                        Dim newversion6 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbCapture Admin\DbCapAdmin.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile6 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings6(0) As String
                            formfileIntroStrings6(0) = "DbCapture Admin Client updated from version " & oldversion6.ProductVersion.ToString() & " to version " & newversion6.ProductVersion.ToString()
                            Dim formwriteralso6 As New System.IO.StreamWriter(formlogfile6, True)

                            For ic6% = 0 To 0
                                formwriteralso6.WriteLine(formfileIntroStrings6(ic6))
                            Next
                            formwriteralso6.Close()
                        Catch
                        End Try
                    Catch
                    End Try

                End If
                ToolStripToolStripProgressBar1.Value = 80
                Me.Update()
                Dim direxists7 As Boolean
                direxists7 = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text & "\DbCapture Client")
                If direxists7 = True Then
                    Try
                        Dim oldversion7 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbCapture Client\DbCapClient.exe")

                        Shell("msiexec /i " & Quote(x3install & "\Clients\DbCapture\DbCapture.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text & "\DbCapture Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        Dim newversion7 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text & "\DbCapture Client\DbCapClient.exe")

                        'APPEND LOGFILE
                        Try
                            Dim formlogfile7 As String = main.serverlocation.Text & "\logs\" & "update_logfile.txt"
                            Dim formfileIntroStrings7(0) As String
                            formfileIntroStrings7(0) = "DbCapture Interactive Client updated from version " & oldversion7.ProductVersion.ToString() & " to version " & newversion7.ProductVersion.ToString()
                            Dim formwriteralso7 As New System.IO.StreamWriter(formlogfile7, True)

                            For ic7% = 0 To 0
                                formwriteralso7.WriteLine(formfileIntroStrings7(ic7))
                            Next
                            formwriteralso7.Close()
                        Catch
                        End Try

                    Catch
                    End Try

                End If
                Me.Update()
                'DBMAIL
                Dim direxistsput As Boolean
                ' This check only repaints the form; the presence of the mail folder changes
                ' nothing else.
                direxistsput = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbMail")
                If direxistsput = True Then
                    Me.Update()
                End If
                Me.Update()

                System.Threading.Thread.Sleep(500)
                ToolStripToolStripProgressBar1.Value = 85
                Me.Update()

                Dim faxserverexists As Boolean
                ' On US-region machines with the fax server folder, the cover default.id is
                ' renamed to default.id.withdate and replaced from the install source. Rename and
                ' copy share one Try, so if the rename fails (missing file or existing target) the
                ' new file is not copied.
                faxserverexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\SolviFen")
                If faxserverexists = True Then
                    Dim REGIONALchkput As String
                    REGIONALchkput = System.Globalization.RegionInfo.CurrentRegion.EnglishName
                    If REGIONALchkput = "United States" Then
                        'RENAME US default.id to default.id.withdate
                        Try
                            My.Computer.FileSystem.RenameFile(main.serverlocation.Text & "\SolviFen\Cover\default.id", "default.id.withdate")
                            My.Computer.FileSystem.CopyFile(x3install & "\SolviFen Files\SolviFen\Cover\default.id", main.serverlocation.Text & "\SolviFen\cover\default.id")
                        Catch ex As Exception
                        End Try
                    End If
                    Me.Update()
                End If
                Me.Update()
                System.Threading.Thread.Sleep(500)
                ' Progress reaches 100 before the success message, and the registry mark below is
                ' written only after the user dismisses that message box.
                ToolStripToolStripProgressBar1.Value = 100
                Me.Update()
                Dim msgr10 As String
                'ENGLISH
                If language.languagecb.Text = "English" Then
                    msgr10 = "All installed components have been updated successfully." & vbCr & vbCr & "Please refer to the instructions for the next steps." & vbCr
                    'FRANAIS
                ElseIf language.languagecb.Text = "Français" Then
                    msgr10 = "Tous les composants installés ont été mis à jour avec succès." & vbCr & vbCr & "S'il vous plaît se référer aux instructions pour les prochaines étapes." & vbCr
                    'DEUTSCH
                ElseIf language.languagecb.Text = "Deutsch" Then
                    msgr10 = "Alle installierten Komponenten wurden erfolgreich aktualisiert." & vbCr & "Bitte beachten Sie die Anleitung für die nächsten Schritte." & vbCr
                    'ESPANOL
                ElseIf language.languagecb.Text = "Español" Then
                    msgr10 = "Todos los componentes se han actualizado correctamente." & vbCr & "Por favor, consulte las instrucciones de los pasos a seguir." & vbCr
                    'PORTUGUESE
                ElseIf language.languagecb.Text = "Português" Then
                    msgr10 = "Todos os componentes instalados foram atualizadas com sucesso." & vbCr & "Por favor, consulte as instruções para os próximos passos." & vbCr

                End If
                ' The success message appears even when inner Try blocks silently skipped steps,
                ' because only exceptions that reach the outer Catch prevent this point.
                MsgBox(msgr10)
                ' UPDATE REGISTRY CHECK
                Try
                    Dim sfustoreup As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                    Dim sfkstoreup As Microsoft.Win32.RegistryKey = sfustoreup.CreateSubKey("Software\ElviRa\X3Integration")
                    ' UPDATED=R10 is the value the early check compares, so any later click on
                    ' Update stops with the already-updated message instead of repeating the file
                    ' changes.
                    Call sfkstoreup.SetValue("UPDATED", "R10")
                    ' APPLICATION INFO

                    Dim appinfo As String
                    appinfo = My.Application.Info.Version.ToString

                    Dim fustoreup As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                    Dim fkstoreup As Microsoft.Win32.RegistryKey = fustoreup.CreateSubKey("Software\ElviRa\X3Integration")
                    ' INSTALLER records this program's assembly version, from My.Application.Info,
                    ' next to the update mark in the same key.
                    Call fkstoreup.SetValue("INSTALLER", appinfo)
                Catch
                End Try
                'WRITE SERVER.TXT FILE IN CASE OF NEED BACK IN SAGEX3_ENTRY PREINSTALL
                Dim dbserv As Boolean
                ' servers.txt is opened with append True, so each run adds its lines after any
                ' already there. dbarchive.key in the archive folder selects the six-line form
                ' with WEB, DBQ and ARC; without it only PRT, PTH and WSP are written.
                dbserv = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\DbArchive\dbarchive.key")
                If dbserv = True Then
                    Try
                        Dim srvfile As String = "c:\temp\servers.txt"
                        Dim srvlinesone(5) As String
                        ' Each line is a tag, "=" and a value, for example DBQ=<this
                        ' machine>:31491 and PRT=<print server>:1890 when solution.xml gave no
                        ' print port. WEB, PRT and WSP come from the values filled while browsing
                        ' solution.xml and from the alias name box.
                        srvlinesone(0) = "WEB=" & x3webservername.Text & ":" & x3webserverport.Text
                        srvlinesone(1) = "DBQ=" & System.Environment.MachineName & ":31491"
                        srvlinesone(2) = "ARC=" & System.Environment.MachineName
                        srvlinesone(3) = "PRT=" & x3printservername.Text & ":" & x3printserverport.Text
                        srvlinesone(4) = "PTH=" & main.serverlocation.Text
                        srvlinesone(5) = "WSP=" & poolaliasname.Text
                        Dim srvwriterfile As New System.IO.StreamWriter(srvfile, True)

                        For i10% = 0 To 5
                            srvwriterfile.WriteLine(srvlinesone(i10))
                        Next
                        srvwriterfile.Close()
                    Catch ex As Exception

                    End Try
                    'FOR EDD SAGE ERP X3 WEB SERVER
                Else
                    Try
                        ' The three-line form keeps the print server, server path and pool alias
                        ' name in the same order as the last three lines of the six-line form.
                        Dim srvfile As String = "c:\temp\servers.txt"
                        Dim srvlinesone(2) As String
                        srvlinesone(0) = "PRT=" & x3printservername.Text & ":" & x3printserverport.Text
                        srvlinesone(1) = "PTH=" & main.serverlocation.Text
                        srvlinesone(2) = "WSP=" & poolaliasname.Text
                        Dim srvwriterfile As New System.IO.StreamWriter(srvfile, True)

                        For i10% = 0 To 2
                            srvwriterfile.WriteLine(srvlinesone(i10))
                        Next
                        srvwriterfile.Close()
                    Catch ex As Exception

                    End Try

                End If
                Dim scwaitdone As String
                If language.languagecb.Text = "English" Then
                    scwaitdone = "Operation complete." & vbCr
                    'FRANAIS
                ElseIf language.languagecb.Text = "Français" Then
                    scwaitdone = "Terminez l'opération." & vbCr
                    'DEUTSCH
                ElseIf language.languagecb.Text = "Deutsch" Then
                    scwaitdone = "Vorgang abzuschließen." & vbCr
                    'ESPANOL
                ElseIf language.languagecb.Text = "Español" Then
                    scwaitdone = "Finalice la operación." & vbCr
                    'PORTUGUESE
                ElseIf language.languagecb.Text = "Português" Then
                    scwaitdone = "Operação concluída." & vbCr
                End If
                ' Advanced is enabled again only when the run reaches this point; Back and Close
                ' are also enabled again by the outer Catch.
                ToolStripStatusLabel1.Text = scwaitdone
                closebutton.Enabled = True
                backbutton.Enabled = True
                advancedbutton.Enabled = True
                Me.Update()
            End If

        Catch ex As Exception
            ' Any exception not absorbed by an inner Try ends here: its message is shown, Update
            ' is enabled so the run can be retried, and UPDATED is not written, so the early check
            ' will not block the retry.
            MsgBox(ex.Message)
            updatebutton.Enabled = True
            backbutton.Enabled = True
            closebutton.Enabled = True
            Me.Update()
        End Try

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, so the confirmation prompt there handles this button as well as
    ''' the window's own close box.
    ''' </summary>
    Private Sub closebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebutton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for confirmation in the chosen language before closing. Yes removes the temporary
    ''' licence folder under the server path, ignoring a missing folder, and disposes this form and
    ''' preconfig. No sets e.Cancel so the form stays open.
    ''' </summary>
    Private Sub updatemode_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'SKIP CONFIRMATION IF FORM NOT VISIBLE
        ' If visible is false it skips.
        If Me.Visible = False Then
            Exit Sub
        End If
        Dim strWaitMsg As String
        Dim msgconfirm As String
        If language.languagecb.Text = "English" Then
            msgconfirm = "This will close the Sage X3 Installer"
            strWaitMsg = "Are you sure?"

        ElseIf language.languagecb.Text = "Français" Then
            msgconfirm = "Ceci fermera le programme d'installation de Sage X3"
            strWaitMsg = "êtes-vous sûr?"

        ElseIf language.languagecb.Text = "Deutsch" Then
            msgconfirm = "Dies schließt den Sage X3 Installer"
            strWaitMsg = "Sind Sie sicher?"

        ElseIf language.languagecb.Text = "Español" Then
            msgconfirm = "Esto cerrará el instalador de Sage X3"
            strWaitMsg = "¿Estás seguro?"

        ElseIf language.languagecb.Text = "Português" Then
            msgconfirm = "Isto irá fechar o Sábio Installer X3"
            strWaitMsg = "você tem certeza?"
        End If
        Dim response As MsgBoxResult
        ' The question text is the body and "Are you sure?" or its translation is the title; YesNo
        ' limits the answers, so only the two branches below can be reached.
        response = MsgBox(msgconfirm, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, strWaitMsg)
        If response = MsgBoxResult.Yes Then
            'DELETE TEMP FOLDER
            Try
                My.Computer.FileSystem.DeleteDirectory(main.serverlocation.Text & "\templic", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
            ' This form is disposed inside its own closing event, then preconfig is disposed too,
            ' so neither can be shown again after a confirmed close.
            Me.Dispose()
            preconfig.Dispose()
        ElseIf response = MsgBoxResult.No Then
            e.Cancel = True

        End If


    End Sub

    Private Sub backbutton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' hide form
        Me.Visible = False
        ' run prerequisites form
        updateorupgradechoice2.Show()

    End Sub

    ''' <summary>
    ''' Lets the user pick solution.xml, reads the web and print server settings from it into hidden
    ''' text boxes, then loads the sibling FOLDERS.xml to fill the pool alias folder list. Any
    ''' failure, including a wrong file name, shows the localized "browse to solution.xml" status
    ''' instead of raising an error.
    ''' </summary>
    Private Sub browseforsollutionsxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseforsollutionsxml.Click
        'OPEN FILE DIALOG TO FIND SOLUTIONS.XML PATH
        OpenFileDialog1.FileName = "*.xml"
        OpenFileDialog1.ShowDialog()
        solutionsxmltb.Text = OpenFileDialog1.FileName
        'CHECK FILE PATH FOR "SOLUTION.xml" OTHERWISE FAIL PATH
        ' GRAB XML INFO AND POPULATE DB INFO FROM SOLUTION.XML
        Try
            ' Contains is a case-sensitive ordinal test on the whole path, so a file named
            ' Solution.xml takes the error branch. The test runs on whatever FileName holds after
            ' the dialog, whether it was confirmed or not.
            If solutionsxmltb.Text.Contains("solution.xml") Then
                Try
                    Dim xdoc As New Xml.XmlDocument
                    xdoc.XmlResolver = Nothing
                    xdoc.Load(solutionsxmltb.Text)

                    ' SERVER NAME
                    Dim xnodelist2 As Xml.XmlNodeList = xdoc.GetElementsByTagName("component.web.servername")
                    ' When several elements share the tag, each one overwrites the box, so the
                    ' last match wins; with no match the box keeps its previous value, which is
                    ' how the empty-value defaults below come into play on a first browse.
                    For Each element2 As Xml.XmlElement In xnodelist2
                        x3webservername.Text = element2.InnerText
                    Next

                    ' SERVER PORT
                    Dim xnodelist22 As Xml.XmlNodeList = xdoc.GetElementsByTagName("web.http.port")
                    For Each element22 As Xml.XmlElement In xnodelist22
                        x3webserverport.Text = element22.InnerText
                    Next

                    ' PRINT SERVER NAME
                    Dim xnodelist3 As Xml.XmlNodeList = xdoc.GetElementsByTagName("component.report.servername")
                    For Each element3 As Xml.XmlElement In xnodelist3

                        x3printservername.Text = element3.InnerText

                    Next

                    ' PRINT SERVER PORT
                    Dim xnodelist32 As Xml.XmlNodeList = xdoc.GetElementsByTagName("report.service.printport")
                    For Each element32 As Xml.XmlElement In xnodelist32

                        x3printserverport.Text = element32.InnerText

                    Next
                    ' An empty print server name defaults to this machine's name and an empty port
                    ' to 1890; these feed the PRT line of servers.txt.
                    If x3printservername.Text = "" Then
                        x3printservername.Text = System.Environment.MachineName
                    End If
                    If x3printserverport.Text = "" Then
                        x3printserverport.Text = "1890"
                    End If
                    If language.languagecb.Text = "Français" Then
                        ToolStripStatusLabel1.Text = "Sage X3 chemin solution.xml confirmé."
                        Me.Update()
                    ElseIf language.languagecb.Text = "English" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml path confirmed."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Español" Then
                        ToolStripStatusLabel1.Text = "Sage X3 camino solution.xml confirmado."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Português" Then
                        ToolStripStatusLabel1.Text = "Sage X3 caminho solution.xml confirmada."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml Pfad bestätigt."
                        Me.Update()
                    End If

                    folderpcd.Enabled = True
                    Me.Update()
                    foldersxmltb.Text = solutionsxmltb.Text
                    ' The folder list is read from FOLDERS.xml in the same place:
                    ' D:\Sol\solution.xml becomes D:\Sol\FOLDERS.xml. Replace changes every
                    ' occurrence of solution.xml in the path, not only the file name.
                    foldersxmltb.Text = foldersxmltb.Text.Replace("solution.xml", "FOLDERS.xml")

                    foldersxmltb.Refresh()
                    foldersxmltb.Update()


                    ' POOL ALIAS FOLDERS
                    Try
                        Dim fdoc As New Xml.XmlDocument
                        fdoc.XmlResolver = Nothing
                        fdoc.Load(foldersxmltb.Text)

                        ' FOLDER ID
                        Dim fnodelist As Xml.XmlNodeList = fdoc.GetElementsByTagName("FOLDER")

                        ' The combo is cleared and refilled with the ID attribute of every FOLDER
                        ' element; a missing FOLDERS.xml leaves it empty, because the Catch
                        ' swallows the load error.
                        poolaliascb.Items.Clear()
                        For Each felement As Xml.XmlElement In fnodelist
                            poolaliascb.Items.Add(felement.GetAttribute("ID"))
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        ' Items.Remove on a value that is not in the list does nothing, so lists
                        ' without X3 come through unchanged.
                        poolaliascb.Items.Remove("X3")
                    Catch ex As Exception

                    End Try
                    Try
                        ' On an empty list SelectedIndex = 0 throws ArgumentOutOfRangeException,
                        ' which is ignored, leaving no folder selected and Update disabled.
                        poolaliascb.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    ' Setting the alias name fires poolaliasname_TextChanged, which re-checks
                    ' whether Update can be enabled.
                    poolaliasname.Text = "WSDEMOPRM"
                    ' This line has no Try of its own: an empty language list throws, the inner
                    ' Catch rethrows, and the outer Catch shows the browse error status even
                    ' though the server values were already filled in.
                    langcbbox.SelectedIndex = 0
                    Me.Update()
                Catch ex As Exception
                    ' Throw without an argument rethrows the same exception with its stack,
                    ' sending every inner failure to the outer Catch below.
                    Throw
                End Try
            Else
                ' A path without solution.xml leaves folderpcd disabled and the folder list
                ' unchanged, and only the status text changes.
                If language.languagecb.Text = "Français" Then
                    ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "English" Then
                    ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Español" Then
                    ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Português" Then
                    ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Deutsch" Then
                    ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                    Me.Update()
                End If
            End If

        Catch ex As Exception
            ' The same error text as the wrong-name branch, so the user sees one message for a bad
            ' name, unreadable XML or an empty language list.
            If language.languagecb.Text = "Français" Then
                ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "English" Then
                ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                Me.Update()
            End If
        End Try
        'END TEST TO SEE SOLUTIONS XML IS ACTUALLY FOUND

    End Sub


    ''' <summary>
    ''' Each of these handlers reruns the enable test, so Update tracks the alias name, user and
    ''' folder after every keystroke or selection change.
    ''' </summary>
    Private Sub poolaliasname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliasname.TextChanged
        Call INSTALLBUTTONFOLDERSETTINGS()

    End Sub

    Private Sub poolaliasuser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliasuser.TextChanged
        Call INSTALLBUTTONFOLDERSETTINGS()

    End Sub

    Private Sub poolaliascb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliascb.SelectedIndexChanged
        Call INSTALLBUTTONFOLDERSETTINGS()

    End Sub


    ''' <summary>
    ''' Hides rather than closes this form, so FormClosing's prompt is skipped, and shows the choice
    ''' form again with Enabled set to True.
    ''' </summary>
    Private Sub backbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backbutton.Click
        Me.Visible = False
        ' run prerequisites form
        updateorupgradechoice2.Show()
        ' Mono enables the forms this dialog disabled only when it closes, and a hidden one stays open.
        updateorupgradechoice2.Enabled = True

    End Sub

    Private Sub poolaliascb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poolaliascb.TextChanged
        Call INSTALLBUTTONFOLDERSETTINGS()

    End Sub

    ''' <summary>
    ''' Hides this form while the advanced mail form is shown modally, then shows it again;
    ''' ShowDialog blocks until mail_advanced closes, so this form's inputs keep their values.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles advancedbutton.Click
        Me.Visible = False

        Dim eImap As mail_advanced

        eImap = New mail_advanced
        ' Because the dialog is modal, the line after it runs only once mail_advanced has closed,
        ' whatever way it was closed.
        eImap.ShowDialog()


        ' provides me.visible true status is not handled 
        ' avoids writing add,update and delete code for text boxes in this form 
        Me.Visible = True

    End Sub
End Class
