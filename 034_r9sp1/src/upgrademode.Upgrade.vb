' Upgrades an existing server and client installation in place from a source folder, then hands
' over to the mail and install dialogs. Paths come from the application's registry key under the
' current user: ServerPath and ClientPath fill main.serverlocation and main.clientlocation, and
' X3Install gives keyvalue, the folder that new files are copied from. The server work splits on
' whether a DbArchive folder exists. Both branches then meet for the client installers, the log
' trailer, the UPDATED marker and servers.txt. Backups are renamed before new copies land and
' services are stopped before files change and started afterwards. The UPDATED marker is written
' only after every upgrade step, so a run that aborts early is not marked done.
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.IO
Imports System.Globalization

Partial Public Class upgrademode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upgrade handler for the Next button. It runs the whole server and client upgrade on the UI
    ''' thread. Afterwards it shows the mail settings dialog and the install dialog, whether the
    ''' upgrade ran or was skipped. Most steps sit in their own Try with an empty Catch, so a
    ''' failing step is passed over and the next one still runs. A step outside an inner Try that
    ''' throws lands in the outer Catch, which shows the error, enables Next, Back and Close again
    ''' and ends the run without the remaining upgrade steps, the UPDATED marker or the dialogs.
    ''' </summary>
    Private Sub upgradenextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upgradenextbutton.Click

        Try


            'check to see if the system was already updated to R10, if so skip the update
            Dim regkey0 As RegistryKey = Registry.CurrentUser
            ' CreateSubKey opens the key, or creates it when it is absent, so regkey1 is never
            ' Nothing here. A missing UPDATED value comes back as Nothing, and assigning that to
            ' the text box leaves it empty. That fails the R10 test below and lets the upgrade
            ' run.
            Dim regkey1 = regkey0.CreateSubKey("Software\ElviRa\X3Integration")
            Dim keyvalue0 As String = regkey1.GetValue("UPDATED")
            updatedtb.Text = keyvalue0

            Dim regkey00 As RegistryKey = Registry.CurrentUser
            Dim regkey11 = regkey00.CreateSubKey("Software\ElviRa\X3Integration")
            ' R10COREINSTALLED is read the same way from the same key. Only the exact text 1 in
            ' the text box counts as already installed.
            Dim keyvalue9 As String = regkey11.GetValue("R10COREINSTALLED")
            r10installedalready.Text = keyvalue9

            ' Or evaluates both sides, and either marker on its own skips the whole upgrade:
            ' UPDATED=R10 with R10COREINSTALLED absent still takes this branch. Skipping only
            ' re-enables Back and Close and then drops to the dialogs after the outer Try, and
            ' Next keeps whatever state it had.
            If updatedtb.Text = "R10" Or r10installedalready.Text = "1" Then
                backbutton.Enabled = True
                closebutton.Enabled = True
                ' Update forces an immediate repaint. The handler runs on the UI thread and blocks
                ' it for the whole run, so without these calls the button states, status text and
                ' progress values would not show until the handler returned.
                Me.Update()

            Else
                ' Navigation is disabled so the form cannot be left or closed during the long
                ' synchronous run. The buttons are re-enabled after the final status text is set,
                ' or by the outer Catch.
                backbutton.Enabled = False
                closebutton.Enabled = False
                upgradenextbutton.Enabled = False
                Me.Update()
                ' The two group boxes are disabled as well, so the controls inside them cannot be
                ' edited while the run reads values from the form.
                folderpcd.Enabled = False
                solugb.Enabled = False
                Me.Update()
                'Start Process
                Dim statusbartxt As String
                ' The status text depends on the exact display name in the language combo box.
                ' When the text matches none of the five names, statusbartxt stays Nothing and the
                ' label below is cleared. The same five-way choice recurs through the method for
                ' status texts, settings markers, translations and profiles.
                If language.languagecb.Text = "English" Then
                    statusbartxt = "Inspecting system ..."
                ElseIf language.languagecb.Text = "Français" Then
                    statusbartxt = "Système d'inspection ..."
                ElseIf language.languagecb.Text = "Español" Then
                    statusbartxt = "Sistema de inspección ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    statusbartxt = "Inspektion System ..."
                ElseIf language.languagecb.Text = "Português" Then
                    statusbartxt = "Sistema de inspeção de ..."
                End If
                ToolStripStatusLabel1.Text = statusbartxt
                Me.Update()
                ' Sleep blocks the UI thread for one and a half seconds. The label was repainted
                ' just before, so the text stays visible during the pause. Progress values set
                ' through the run climb from 10 to 100, mostly in steps of five, on both server
                ' branches.
                System.Threading.Thread.Sleep(1500)
                ToolStripToolStripProgressBar1.Value = 10
                Me.Update()
                Dim regkey1s As RegistryKey = Registry.CurrentUser
                Dim regkey2s = regkey1s.CreateSubKey("Software\ElviRa\X3Integration")
                main.serverlocation.Text = regkey2s.GetValue("ServerPath")
                main.clientlocation.Text = regkey2s.GetValue("ClientPath")
                ' keyvalue, read from X3Install, is the source folder for the copied files,
                ' installer packages and templates used throughout the run.
                Dim keyvalue As String = regkey2s.GetValue("X3Install")
                Dim regkey0a As RegistryKey = Registry.CurrentUser
                Dim regkey00a = regkey0a.CreateSubKey("Software\ElviRa\X3Integration")
                ' Both settings are stored before any upgrade step, so they are saved even when a
                ' later step throws into the outer Catch.
                regkey00a.SetValue("SOLUTIONXML", solutionsxmltb.Text)

                Dim regkey0b As RegistryKey = Registry.CurrentUser
                Dim regkey00b = regkey0b.CreateSubKey("Software\ElviRa\X3Integration")
                regkey00b.SetValue("POOLALIASNAME", poolaliasname.Text)

                System.Threading.Thread.Sleep(1500)
                ToolStripToolStripProgressBar1.Value = 15
                Me.Update()

                Dim statusbartxt1 As String
                If language.languagecb.Text = "English" Then
                    statusbartxt1 = "Performing Update ..."
                ElseIf language.languagecb.Text = "Français" Then
                    statusbartxt1 = "Exécution mise à jour ..."
                ElseIf language.languagecb.Text = "Español" Then
                    statusbartxt1 = "Realización Update ..."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    statusbartxt1 = "Darstellende aktualisieren ..."
                ElseIf language.languagecb.Text = "Português" Then
                    statusbartxt1 = "Realizar Update ..."
                End If
                ToolStripStatusLabel1.Text = statusbartxt1
                Me.Update()

                System.Threading.Thread.Sleep(500)

                ToolStripToolStripProgressBar1.Value = 15
                Me.Update()


                Me.Update()




                ToolStripToolStripProgressBar1.Value = 20
                System.Threading.Thread.Sleep(2000)
                'SERVER CODE UPDATE

                ' deploys license files
                Dim rk As RegistryKey = Registry.CurrentUser
                ' sPath repeats the ServerPath read into a separate variable, and it serves only
                ' as the destination root for the licence copies below.
                Dim srk = rk.CreateSubKey("Software\ElviRa\X3Integration")
                Dim sPath As String
                sPath = srk.GetValue("ServerPath")

                Try
                    Dim arrFiles() As String
                    Dim objFile As String
                    ' Every .cal file directly inside licencelocation is copied into DbLogin\CALS,
                    ' replacing any file of the same name; subfolders are not searched. An empty
                    ' or missing licence folder makes GetFiles throw, and the Catch then skips all
                    ' copies. A failure on one file also stops the files after it.
                    arrFiles = IO.Directory.GetFiles(licencelocation.Text, "*.cal")
                    For Each objFile In arrFiles
                        ' copy file to the licence directory
                        If System.IO.File.Exists(objFile) Then
                            Dim validFileName As String = String.Empty
                            validFileName = System.IO.Path.GetFileName(objFile)
                            Dim strDestination As String = String.Empty
                            ' filename
                            strDestination = sPath & "\DbLogin\CALS\" & validFileName
                            System.IO.File.Copy(objFile, strDestination, True)

                        End If
                    Next

                Catch ex As System.Exception

                End Try
                ToolStripToolStripProgressBar1.Value = 25
                Me.Update()

                'This will stop the DbLoginServer Service
                Try
                    ' The stop and start below restart dbloginserver after the licence files are
                    ' in place. Each waits up to ten seconds. A missing service, a stop on a
                    ' service that is already stopped or a timeout throws and is ignored, and the
                    ' start is still tried.
                    Dim MyService As New ServiceController
                    MyService.ServiceName = "dbloginserver"
                    Dim timeout As New TimeSpan(0, 0, 10)
                    MyService.Stop()
                    MyService.WaitForStatus(ServiceControllerStatus.Stopped, timeout)
                    Me.Update()
                Catch ex As Exception
                End Try
                System.Threading.Thread.Sleep(1000)
                ToolStripToolStripProgressBar1.Value = 30
                Me.Update()
                'This will start the DbLoginServer Service
                Try
                    Dim MyService As New ServiceController
                    MyService.ServiceName = "dbloginserver"
                    Dim timeout As New TimeSpan(0, 0, 10)
                    ' Start is tried even when the stop failed. Starting a service that is already
                    ' running throws and is ignored, so a service that never stopped simply keeps
                    ' running.
                    MyService.Start()
                    MyService.WaitForStatus(ServiceControllerStatus.Running, timeout)
                    Me.Update()
                Catch ex As Exception
                End Try
                System.Threading.Thread.Sleep(1000)
                ToolStripToolStripProgressBar1.Value = 35
                Me.Update()



                System.Threading.Thread.Sleep(1000)
                ToolStripToolStripProgressBar1.Value = 40
                Me.Update()
                Me.Update()


                'Start Installer Log
                Try

                    ' This writer opens without append, so it creates or truncates
                    ' update_logfile.txt and every run starts a fresh log. All later log writes
                    ' open the same file in append mode. If the logs folder does not exist, this
                    ' writer throws and every later log write fails silently in the same way.
                    Dim logfile As String = main.serverlocation.Text + "\logs\" + "update_logfile.txt"
                    Dim mylog() As String = {"###################################################################", "UPDATE Log File", "###################################################################", "SERVER COMPONENTS", ""}

                    Dim objWriter As New System.IO.StreamWriter(logfile)
                    ' The bound 4 matches the five header lines. Adding an element to mylog needs
                    ' the bound raised too, and the same holds for every fixed-bound loop over an
                    ' array in this method.
                    For v = 0 To 4
                        objWriter.WriteLine(mylog(v))
                    Next
                    objWriter.Close()
                Catch ex As Exception
                End Try
                Dim directory_exists As Boolean
                ' The existence check and the create sit outside any inner Try. A failure here
                ' goes straight to the outer Catch and ends the run.
                directory_exists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.text + "\NOTEMAILEDORFAXED")
                If directory_exists = False Then
                    My.Computer.FileSystem.CreateDirectory(main.serverlocation.text + "\NOTEMAILEDORFAXED")

                End If
                Try
                    ' Delete and copy share one Try. When the old folder is absent,
                    ' DeleteDirectory throws and the new folder is not copied either. The copy has
                    ' no overwrite flag, so a destination that already holds the same files also
                    ' makes it throw.
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.text + "\utils\Sage ERP X3 EDM Log Viewer", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CopyDirectory(keyvalue + "\utils\Sage ERP X3 EDD-EDM-PIA Log Viewer", main.serverlocation.text + "\utils\Sage ERP X3 EDD-EDM-PIA Log Viewer")

                Catch ex As Exception
                End Try
                Try
                    ' The patch assistant folder uses the same delete-then-copy pattern with the
                    ' same coupling: the copy runs only when the delete succeeds.
                    My.Computer.FileSystem.DeleteDirectory(main.serverlocation.text + "\utils\Sage X3 ERP EDM Patch Assistant", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    My.Computer.FileSystem.CopyDirectory(keyvalue + "\utils\Sage ERP X3 EDD-EDM-PIA Patch Assistant", main.serverlocation.text + "\utils\Sage ERP X3 EDD-EDM-PIA Patch Assistant")
                Catch ex As Exception
                End Try


                ToolStripToolStripProgressBar1.Value = 45
                Me.Update()

                Dim file_exists0 As Boolean
                Try
                    ' An existing master log CSV is renamed to
                    ' DBPDFMASTERLOGFILE.csv.PRER10UPDATE, and no new CSV is created in that case
                    ' during this run. Only when no CSV exists is a fresh file written with the
                    ' header row. RenameFile takes the new name alone, not a path, so the file
                    ' stays in logs. A backup of that name left by an earlier run makes the rename
                    ' throw, and the current CSV stays.
                    file_exists0 = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\logs\DBPDFMASTERLOGFILE.csv")
                    If file_exists0 = True Then
                        Try
                            My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\logs\DBPDFMASTERLOGFILE.csv", "DBPDFMASTERLOGFILE.csv.PRER10UPDATE")
                        Catch ex As Exception
                        End Try

                    Else
                        Try
                            Dim pdfpatchcsv As String = main.serverlocation.Text + "\logs\DBPDFMASTERLOGFILE.csv"
                            ' OpenTextFileWriter with append False creates or truncates the file.
                            ' The single header row has nine column names, each passed through
                            ' Quote and joined by commas.
                            Dim file0 As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(pdfpatchcsv, False)
                            file0.WriteLine(Quote("Date") + "," + Quote("Time") + "," + Quote("Document Type") + "," + Quote("Document Key") + "," + Quote("BP") + "," + Quote("User") + "," + Quote("Output Type") + "," + Quote("Output Format") + "," + Quote("Archive Status"))
                            file0.Close()
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try


                'copy the new dbform.exe
                Try
                    ' The same source dbform.exe overwrites the copies in DbForm\bin and in DbPDF.
                    ' Both copies share one Try, so if the first copy fails the DbPDF copy is
                    ' skipped.
                    My.Computer.FileSystem.CopyFile(keyvalue & "\DbForm\bin\dbform.exe", main.serverlocation.Text + "\DbForm\bin\dbform.exe", True)
                    My.Computer.FileSystem.CopyFile(keyvalue & "\DbForm\bin\dbform.exe", main.serverlocation.Text + "\DbPDF\dbform.exe", True)
                Catch ex As Exception
                End Try
                'DBARCHIVE DIR EXISTS?
                Dim directory_exists0 As Boolean
                ' The remaining server work splits here. With a DbArchive folder, the archive,
                ' process, web server, cache cleaner and capture steps run. Without one, only the
                ' dbpdf, Process and web server steps run, and dbpdf replaces DBARCHIVE as the
                ' [LOCATION] value.
                directory_exists0 = My.Computer.FileSystem.DirectoryExists(main.serverlocation.text + "\DbArchive")
                If directory_exists0 = True Then
                    Try
                        ' Each copy has its own Try, so a missing dbform.exe source does not stop
                        ' the CacheClean.exe copy.
                        My.Computer.FileSystem.CopyFile(keyvalue & "\DbForm\bin\dbform.exe", main.serverlocation.Text + "\DbArchive\bin\dbform.exe", True)

                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(keyvalue & "\DbArchive\Server\CacheClean.exe", main.serverlocation.Text + "\DbArchive\CacheClean.exe", True)
                    Catch ex As Exception
                    End Try
                    Try
                        ' PermissionsAllFilesInFolder is called on dbpdf both before and after the
                        ' DBPDF.def swap below, and a failure is ignored either time.
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                        System.Threading.Thread.Sleep(500)
                    Catch ex As Exception
                    End Try
                    'DBPDF def file update

                    Try
                        ' The backup copy has no overwrite flag. On a second run the existing
                        ' DBPDF.def.PRER10UPDATE makes it throw, the delete and the fresh copy are
                        ' skipped, and the current DBPDF.def stays. The delete must come before
                        ' the final copy because that copy has no overwrite flag either.
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def.PRER10UPDATE")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\dbpdf\DBPDF.def")
                        My.Computer.FileSystem.CopyFile(keyvalue & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def")
                    Catch ex As Exception
                    End Try

                    System.Threading.Thread.Sleep(500)
                    Me.Update()
                    ToolStripToolStripProgressBar1.Value = 50
                    Me.Update()
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim def_files As String
                        ' Each placeholder pass reads and rewrites the whole file, even when
                        ' nothing matched. [V1PATH] gets the server path with every backslash
                        ' doubled, so D:\App becomes D:\\App, and [LOCATION] becomes DBARCHIVE.
                        ' With a three-letter extension in the pattern, GetFiles also matches
                        ' longer extensions that begin with .def.
                        Dim myNewarray0a() As String = Directory.GetFiles(main.serverlocation.Text + "\dbpdf\", "*.def")
                        For Each def_files In myNewarray0a
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[LOCATION]", "DBARCHIVE"))

                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Without the overwrite flag, an email_trans file that already exists at
                        ' the destination makes the copy throw, and the Catch passes over it.
                        ' GS.ps behaves the same way: an installed GS.ps is kept.
                        My.Computer.FileSystem.CopyDirectory(keyvalue & "\dbpdf\email_trans", main.serverlocation.text + "\dbpdf\email_trans")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(keyvalue & "\dbpdf\gs\GS.ps", main.serverlocation.Text & "\dbpdf\gs\GS.ps")
                    Catch ex As Exception
                    End Try

                    ' This call is outside any inner Try, so if the backup folder cannot be
                    ' created the outer Catch ends the run. A folder that already exists is not an
                    ' error.
                    My.Computer.FileSystem.CreateDirectory(main.serverlocation.text + "\DbArchive\R9BACKUP.defs")
                    'Create the DBARCHIVE backup defs folder and move the installed defs there
                    Try
                        Dim def_files As String
                        ' Every .def directly in DbArchive is moved into R9BACKUP.defs, which
                        ' empties the folder for the new defs copied further down. File.Move
                        ' throws when the backup already holds a file of that name, as on a second
                        ' run, and the Try then stops moving the rest.
                        Dim myNewarray99() As String = Directory.GetFiles(main.serverlocation.text + "\DbArchive\", "*.def")
                        For Each def_files In myNewarray99

                            If System.IO.File.Exists(def_files) Then
                                Dim validFileName As String = String.Empty
                                validFileName = System.IO.Path.GetFileName(def_files)
                                Dim strDestination As String = String.Empty
                                ' filename
                                strDestination = main.serverlocation.text + "\DbArchive\R9BACKUP.defs\" + validFileName
                                System.IO.File.Move(def_files, strDestination)
                            End If
                        Next

                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Me.Update()
                    ToolStripToolStripProgressBar1.Value = 55
                    Me.Update()
                    Try
                        ' The old trans folder is renamed before the copy so that the new one
                        ' lands in a fresh trans folder. If the rename fails, for example because
                        ' R9BACKUP.trans already exists, the copy goes into the existing folder
                        ' and throws on the first file already there.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.text + "\DbArchive\trans", "R9BACKUP.trans")
                    Catch ex As Exception
                    End Try
                    'get the new TRANS folder and copy to install trans
                    Try
                        My.Computer.FileSystem.CopyDirectory(keyvalue & "\DbArchive\Server\trans", main.serverlocation.text + "\DbArchive\trans")
                    Catch ex As Exception
                    End Try

                    'copy the defs files from the installation dbarchive defs to install defs, this will over write the pre existing ones
                    Try
                        Dim def_files As String
                        ' The new defs come from the source DbArchive\Defs folder and overwrite
                        ' any same-named file in DbArchive. On a first run they take the place of
                        ' the files just moved to the backup.
                        Dim defFilePaths() As String = Directory.GetFiles(keyvalue & "\DbArchive\Defs", "*.def")
                        For Each def_files In defFilePaths

                            If System.IO.File.Exists(def_files) Then
                                Dim validFileName As String = String.Empty
                                validFileName = System.IO.Path.GetFileName(def_files)
                                Dim strDestination As String = String.Empty
                                ' filename
                                strDestination = main.serverlocation.Text + "\DbArchive\" & validFileName
                                System.IO.File.Copy(def_files, strDestination, True)
                            End If
                        Next

                    Catch ex As Exception
                    End Try
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\DbArchive")
                    Catch ex As Exception
                    End Try
                    ' actualinstalldir holds the server path with doubled backslashes, so C:\App
                    ' is stored as C:\\App. The loop below uses it for [V1PATH], and [APPSERVER]
                    ' gets the machine name.
                    actualinstalldir.Text = main.serverlocation.text.Replace("\", "\\")
                    ''' change the content of all defs for localised settings in the installation
                    'if found replace with install path ([V1PATH])
                    'if found replace with server name ([APPSERVER])
                    Try
                        Dim def_files As String
                        Dim myNewarray0a() As String = Directory.GetFiles(main.serverlocation.text + "\DbArchive\", "*.def")
                        For Each def_files In myNewarray0a
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[V1PATH]", actualinstalldir.Text))
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[APPSERVER]", System.Environment.MachineName))

                        Next
                    Catch ex As Exception
                    End Try

                    System.Threading.Thread.Sleep(500)
                    Me.Update()
                    ToolStripToolStripProgressBar1.Value = 60
                    Me.Update()

                    Try
                        ' Process follows the same backup-then-copy order as trans: it is renamed
                        ' to Process.PRER10UPDATE, and the new Process folder is copied from the
                        ' source. An existing Process.PRER10UPDATE makes the rename fail, and the
                        ' copy then runs into the old files without overwriting.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.text + "\Process", "Process.PRER10UPDATE")
                    Catch ex As Exception
                    End Try
                    'Copy new process folder 
                    Try
                        My.Computer.FileSystem.CopyDirectory(keyvalue & "\Process", main.serverlocation.text + "\Process")
                    Catch ex As Exception
                    End Try
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim def_files As String
                        Dim myNewarray0b() As String = Directory.GetFiles(main.serverlocation.text + "\Process\", "*.def")
                        For Each def_files In myNewarray0b
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[LOCATION]", "DBARCHIVE"))

                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        'lets write the new install details in the V1_SETTINGS.def

                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                        ' Each of the three placeholders is replaced with its own full read and
                        ' write. [LANGMARKER] gets an upper-case English language name, so Deutsch
                        ' gives GERMAN. If the combo box holds none of the five names, the marker
                        ' stays in the file. A missing V1_SETTINGS.def throws on the first read
                        ' and skips all three replacements.
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[APPSERVER]", System.Environment.MachineName))
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        If language.languagecb.Text = "English" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "ENGLISH"))
                        ElseIf language.languagecb.Text = "Français" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "FRENCH"))
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "GERMAN"))
                        ElseIf language.languagecb.Text = "Español" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "SPANISH"))
                        ElseIf language.languagecb.Text = "Português" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "PORTUGUESE"))
                        End If

                    Catch ex As Exception
                    End Try


                    'Copy httpPost.exe to Process
                    Try
                        ' httpPost.exe is copied with overwrite here, and the same copy runs once
                        ' more after both server branches.
                        My.Computer.FileSystem.CopyFile(keyvalue & "\Process\httpPost.exe", main.serverlocation.Text + "\Process\httpPost.exe", True)
                    Catch ex As Exception
                    End Try

                    System.Threading.Thread.Sleep(500)
                    Me.Update()
                    Try
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                        ' Every occurrence of the letters EDD anywhere in the file becomes EDM,
                        ' including inside longer values. The dbpdf-only branch does the opposite
                        ' replacement on its own V1_SETTINGS.def.
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("EDD", "EDM"))
                    Catch ex As Exception
                    End Try

                    ''check to see if the installation directory has a SOLVIFEN folder, if so then fax is enabled if not then fax is disabled
                    Dim faxfolder_exists As Boolean
                    ' This is outside an inner Try: a missing V1_SETTINGS.def throws here and the
                    ' outer Catch skips the rest of the upgrade. The match is exact, quotes
                    ' included. FAXENABLED,,"YES" becomes FAXENABLED,,"NO" when no SolviFen folder
                    ' exists, and the reverse happens when it does.
                    faxfolder_exists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text + "\SolviFen")
                    If faxfolder_exists = False Then
                        'SolviFen not installed/licensed
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("FAXENABLED,,""YES""", "FAXENABLED,,""NO"""))
                    ElseIf faxfolder_exists = True Then
                        'SolviFen installed/licensed
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("FAXENABLED,,""NO""", "FAXENABLED,,""YES"""))
                    End If
                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 65
                    Me.Update()

                    'Below fix  Fix  dbview locale US,  applied only on the current machine locale US
                    Dim Country As String = RegionInfo.CurrentRegion.EnglishName
                    ' EnglishName of the current region is compared with the exact text United
                    ' States, so only that region triggers the change. Replace turns every EUR in
                    ' the file into US, whether it stands alone or inside a longer word.
                    If Country = "United States" Then
                        Try
                            Dim defsettingsfile1 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("EUR", "US"))
                        Catch ex As Exception
                        End Try

                    End If
                    'Below fix  fix dbview locale in webview DbWebQ.ini, applied only on the current machine locale US
                    Dim dbviewqini As String
                    Dim Country1 As String = RegionInfo.CurrentRegion.EnglishName
                    If Country1 = "United States" Then
                        Try
                            Dim Dbwebqpathinstall As String
                            Dim webstring As String = ""
                            Dim webstring1 As String = ""
                            ' The installation log is scanned line by line for the first line that
                            ' starts with DbWebQ httpd.conf:, and the loop stops there. Any
                            ' failure lands in the Catch and sets the not-found message that is
                            ' later written to the update log. This includes a missing log and a
                            ' missing DbWebQ.ini.
                            Dim reader0 As New System.IO.StreamReader(main.serverlocation.Text + "\logs\x3installation.log")
                            Do While reader0.EndOfStream <> True
                                webstring = reader0.ReadLine
                                If webstring.StartsWith("DbWebQ httpd.conf:") Then
                                    webstring1 = webstring
                                    Exit Do
                                End If
                            Loop
                            reader0.Close()
                            ' The text box serves as the working variable for the path. It
                            ' receives the line that ended the loop and is then edited in place by
                            ' the two replaces.
                            dbwebqdotini.Text = webstring
                            Me.Update()
                            ' The two replaces turn the logged httpd.conf path into the DbWebQ.ini
                            ' path beside it. DbWebQ httpd.conf: D:\Web\conf\httpd.conf gives
                            ' D:\Web\cgi-bin\DbWebQ.ini.
                            dbwebqdotini.Text = dbwebqdotini.Text.Replace("DbWebQ httpd.conf: ", "")
                            dbwebqdotini.Text = dbwebqdotini.Text.Replace("conf\httpd.conf", "cgi-bin\DbWebQ.ini")
                            Me.Update()
                            Dbwebqpathinstall = dbwebqdotini.Text
                            Dim viewerlocale As String = Dbwebqpathinstall
                            ' A Locale=US line is inserted after each ViewToPDF=1. The replace
                            ' does not check for an existing Locale line, so running it again on
                            ' the same file adds a second one.
                            File.WriteAllText(viewerlocale, File.ReadAllText(viewerlocale).Replace("ViewToPDF=1", "ViewToPDF=1" & vbCrLf & "Locale=US"))
                            dbviewqini = "Image viewer locale update successful."
                        Catch ex As Exception
                            dbviewqini = "Installation log file not found, image viewer locale update not possible."
                        End Try

                    Else
                        ' Outside the United States region, dbviewqini is empty and becomes a
                        ' blank line in the update log.
                        dbviewqini = ""
                    End If

                    'EdmApache 
                    Try
                        Dim EdmApache As String = main.serverlocation.Text + "\Process\EDMAPACHE\conf\httpd.conf"
                        ' The trailing Replace applies to the whole file text, not just the
                        ' inserted path, so every backslash in httpd.conf becomes a forward slash.
                        ' With a server path of D:\App, C:/EDMAPACHE becomes
                        ' D:/App/Process/EDMAPACHE. The three rewrites share one Try, so a missing
                        ' file skips all of them.
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("C:/EDMAPACHE", main.serverlocation.Text + "\Process\EDMAPACHE").Replace("\", "/"))
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("c:/axis2c-bin-1.6.0-win32", main.serverlocation.Text + "\Process\axis2c-bin-1.6.0-win32").Replace("\", "/"))
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("c:/axis2.log", main.serverlocation.Text + "\Process\EDMAPACHE\axis.log").Replace("\", "/"))
                    Catch ex As Exception
                    End Try

                    Try
                        ' A three-line batch is built. It changes to the root of the drive, then
                        ' to the web server's bin folder, and then runs httpd.exe with -n EDM
                        ' Apache -k install. Dim with size 2 gives indices 0 to 2, which the loop
                        ' bound matches.
                        Dim apacheInstallLines(2) As String
                        apacheInstallLines(0) = "cd\"
                        apacheInstallLines(1) = "cd /d " + Quote(main.serverlocation.Text + "\Process\EDMAPACHE\bin")
                        apacheInstallLines(2) = "httpd.exe -n " + Quote("EDM Apache") + " -k install"

                        ' The StreamWriter replaces any earlier EDMAPACHE.bat. If writing fails,
                        ' the Shell below is still tried, fails on the missing batch, and its own
                        ' Catch ignores that.
                        Dim xobjWriter0 As New System.IO.StreamWriter(main.serverlocation.Text + "\EDMAPACHE.bat")
                        For k = 0 To 2
                            xobjWriter0.WriteLine(apacheInstallLines(k))
                        Next
                        xobjWriter0.Close()
                        System.Threading.Thread.Sleep(500)
                    Catch ex As Exception
                    End Try
                    Try
                        ' Shell runs the batch in a hidden window and waits for it to finish, so
                        ' the batch is deleted only after it has run.
                        Shell(Quote(main.serverlocation.Text + "\EDMAPACHE.bat"), vbHide, True)

                    Catch ex As Exception
                    End Try
                    Me.Update()
                    System.Threading.Thread.Sleep(2000)
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\EDMAPACHE.bat")
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    ' This Shell is not waited on, so only the three-second sleep after it
                    ' separates the service start from the file rewrites. A Shell failure here
                    ' reaches the outer Catch.
                    Shell("net start " + Quote("EDM Apache"), vbMinimizedFocus)
                    System.Threading.Thread.Sleep(3000)
                    Dim Files As String
                    ' Every file directly inside Process, not in subfolders, is rewritten once per
                    ' placeholder, which makes six full read-write passes per file. [PROCESSPATH]
                    ' keeps single backslashes while [V1PATH] doubles them: with D:\App,
                    ' [PROCESSPATH] gives D:\App\Process and [V1PATH] gives D:\\App.
                    ' [APPSERVERPORT] is the fixed text 31491, the same number written into
                    ' DbWebQ.ini below. These loops sit outside any inner Try, so one unreadable
                    ' or locked file sends the run to the outer Catch.
                    Dim myNewarray As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.*")
                    For Each Files In myNewarray
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[PROCESSPATH]", main.serverlocation.Text + "\Process"))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[APPSERVER]", System.Environment.MachineName))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[APPSERVERPORT]", "31491"))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[WEBSERVER]", x3webservername.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[WEBSERVERPORT]", x3webserverport.Text))
                    Next

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 70
                    Me.Update()
                    Dim myNewarray1 As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.soap")

                    For Each Files In myNewarray1
                        ' Only .soap files get the pool placeholders. The values are taken as
                        ' typed from langcbbox, poolaliasuser, poolaliaspass and poolaliasname.
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLLANG]", langcbbox.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLUSER]", poolaliasuser.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLPASS]", poolaliaspass.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLALIAS]", poolaliasname.Text))
                    Next

                    Dim myNewarray2 As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.bat")
                    For Each Files In myNewarray2
                        ' The .bat files received doubled backslashes from [V1PATH] in the pass
                        ' above. Turning every double backslash back into one restores plain
                        ' paths, so D:\\App becomes D:\App. This pass must follow the *.* pass.
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("\\", "\"))
                    Next

                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin")
                    Catch ex As Exception
                    End Try

                    Dim EdmApachedbwebqini As String = main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbWebQ.ini"
                    ' DbWebQ.ini is patched outside any Try, so a missing file sends the run to
                    ' the outer Catch. The ServerName value shipped in the file becomes the
                    ' machine name, and its :80 form becomes the machine name with :31491. The
                    ' fixed document path becomes the htdocs folder under Process\EDMAPACHE.
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("ServerName=W2K8R2ENX3V6SQL", "ServerName=" + System.Environment.MachineName))
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("W2K8R2ENX3V6SQL:80", System.Environment.MachineName + ":31491"))
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("D:\SAGE\SAFEX3\WEBSRV\WebTools\SOFTS\HTTPD\ADXDOCS", main.serverlocation.Text + "\Process\EDMAPACHE\htdocs"))

                    Dim Country2 As String = RegionInfo.CurrentRegion.EnglishName
                    If Country2 = "United States" Then
                        ' This DbWebQ.ini, under the new Process folder, gets its own Locale=US
                        ' line in the US region, apart from the one found through the installation
                        ' log.
                        File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("ViewToPDF=1", "ViewToPDF=1" & vbCrLf & "Locale=US"))
                    End If
                    Try
                        ' The English choice copies nothing. The other languages copy a translated
                        ' DbResource.ini from Translations without the overwrite flag, so if
                        ' cgi-bin already holds a DbResource.ini the copy throws and the Catch
                        ' ignores it.
                        If language.languagecb.Text = "English" Then

                        ElseIf language.languagecb.Text = "Français" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\FRENCH\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Deutsch" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\GERMAN\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Español" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\SPANISH\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Português" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\PORTUGUESE\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Each empty cclean.txt is written with append False, which creates or
                        ' empties it. The temp and htdocs\v1images folders are the ones listed as
                        ' CACHEDIR2 and CACHEDIR3 in cacheclean.ini below. A missing folder skips
                        ' only that one file.
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\DbArchive\cache\cclean.txt", "", False)
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\temp\cclean.txt", "", False)
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.WriteAllText(main.serverlocation.Text + "\Process\EDMAPACHE\htdocs\v1images\cclean.txt", "", False)
                    Catch ex As Exception
                    End Try

                    Try

                        Dim objFile1 As String = main.serverlocation.Text + "\" + "DbArchive\cacheclean.ini"
                        ' cacheclean.ini is written fresh with six lines: the section header,
                        ' HOMEDIR and two cache folders, each ending in a backslash, and fixed
                        ' CACHEPOLLTIME and CACHEMAXAGE values. The loop bound 5 must track the
                        ' array length.
                        Dim aLines1() As String = {"[SETTINGS]", "HOMEDIR=" + main.serverlocation.Text + "\DbArchive\", "CACHEDIR2=" + main.serverlocation.Text + "\temp\", "CACHEDIR3=" + main.serverlocation.Text + "\Process\EDMAPACHE\htdocs\v1images\", "CACHEPOLLTIME=60", "CACHEMAXAGE=7200"}
                        Dim oFile1 As New System.IO.StreamWriter(objFile1)
                        For z = 0 To 5
                            oFile1.WriteLine(aLines1(z))
                        Next
                        oFile1.Close()
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Try
                        Dim comp_name As String = System.Environment.MachineName
                        Dim bfile1 As String = main.serverlocation.Text + "\" + "installcc.bat"
                        ' The batch changes to DbArchive and runs CacheClean.exe -install with a
                        ' display name and the full path of the ini written just above, so the ini
                        ' must be written first.
                        Dim aTemp1() As String = {"cd\", "cd /d " + Quote(main.serverlocation.Text + "\" + "DbArchive\"), "CacheClean.exe -install ""DbArchive: Cache Cleaner"" " + Quote(main.serverlocation.Text + "\DbArchive\cacheclean.ini")}
                        Dim bfile2 As New System.IO.StreamWriter(bfile1)
                        For k = 0 To 2
                            bfile2.WriteLine(aTemp1(k))
                        Next
                        bfile2.Close()
                        ' Waited on, so the registry write, the service start and the batch
                        ' delete follow only after the batch has finished.
                        Shell(Quote(main.serverlocation.Text + "\" + "installcc.bat"), vbHide, True)
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Try
                        ' Writing under LocalMachine needs rights to the services key. Without
                        ' them, CreateSubKey or SetValue throws and the description is simply not
                        ' set. If the install step did not create the service key, CreateSubKey
                        ' creates it here.
                        Dim regkey42 As RegistryKey = Registry.LocalMachine
                        Dim regkey43 = regkey42.CreateSubKey("SYSTEM\CurrentControlSet\services\CacheClean")
                        regkey43.SetValue("description", "Periodically polling pre designated cache areas and clearing them of files")

                    Catch ex As Exception
                    End Try
                    Try
                        ' The service is started by its key name CacheClean and waited on for up
                        ' to ten seconds. A missing service or a timeout is ignored.
                        Dim csMyService As New ServiceController
                        csMyService.ServiceName = "CacheClean"
                        Dim timeout1 As New TimeSpan(0, 0, 10)
                        csMyService.Start()
                        csMyService.WaitForStatus(ServiceControllerStatus.Running, timeout1)
                    Catch ex As Exception
                    End Try
                    Try
                        ' The batch is deleted only after the install, registry and start steps
                        ' above, whether those succeeded or not.
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\" + "installcc.bat")
                    Catch ex As Exception
                    End Try

                    'install dbcapture
                    Dim directory_exists1 As Boolean
                    directory_exists1 = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text + "\DbCapture")
                    ' Each stop has its own Try, so a capture service that is missing or already
                    ' stopped is skipped and the next one is stopped. DbCapComms is stopped first
                    ' and started last.
                    If directory_exists1 = True Then

                        'SHUT THE CAPTURE SERVICES .
                        Dim capserviceName As New ServiceController
                        capserviceName.ServiceName = "DbCapComms"
                        Dim timeout1 As New TimeSpan(0, 0, 10)
                        Try
                            capserviceName.Stop()
                            capserviceName.WaitForStatus(ServiceControllerStatus.Stopped, timeout1)
                        Catch ex As Exception
                        End Try
                        Me.Update()
                        Dim capserviceNameDbCSCaptureServer As New ServiceController
                        capserviceNameDbCSCaptureServer.ServiceName = "DbCSCaptureServer"
                        Dim timeout1DbCSCaptureServer As New TimeSpan(0, 0, 10)
                        Try
                            capserviceNameDbCSCaptureServer.Stop()
                            capserviceNameDbCSCaptureServer.WaitForStatus(ServiceControllerStatus.Stopped, timeout1DbCSCaptureServer)
                        Catch ex As Exception
                        End Try
                        Me.Update()
                        Dim capserviceNameDbCSCaptureServerExport As New ServiceController
                        capserviceNameDbCSCaptureServerExport.ServiceName = "DbCSCaptureServerExport"
                        Dim timeout1DbCSCaptureServerExport As New TimeSpan(0, 0, 10)
                        Try
                            capserviceNameDbCSCaptureServerExport.Stop()
                            capserviceNameDbCSCaptureServerExport.WaitForStatus(ServiceControllerStatus.Stopped, timeout1DbCSCaptureServerExport)
                        Catch ex As Exception
                        End Try
                        Me.Update()
                        Dim capserviceNameDbCapturePDFFileWatcher As New ServiceController
                        capserviceNameDbCapturePDFFileWatcher.ServiceName = "DbCapturePDFFileWatcher"
                        Dim timeout1DbCapturePDFFileWatcher As New TimeSpan(0, 0, 10)
                        Try
                            capserviceNameDbCapturePDFFileWatcher.Stop()
                            capserviceNameDbCapturePDFFileWatcher.WaitForStatus(ServiceControllerStatus.Stopped, timeout1DbCapturePDFFileWatcher)
                        Catch ex As Exception
                        End Try
                        Me.Update()
                        Dim capserviceNameDbCSCaptureServerUnpack As New ServiceController
                        capserviceNameDbCSCaptureServerUnpack.ServiceName = "DbCSCaptureServerUnpack"
                        Dim timeout1DbCSCaptureServerUnpack As New TimeSpan(0, 0, 10)
                        Try
                            capserviceNameDbCSCaptureServerUnpack.Stop()
                            capserviceNameDbCSCaptureServerUnpack.WaitForStatus(ServiceControllerStatus.Stopped, timeout1DbCSCaptureServerUnpack)
                        Catch ex As Exception
                        End Try
                        Me.Update()
                        System.Threading.Thread.Sleep(1000)

                        'Install DBCAPBACKGROUND
                        Try
                            ' Three packages are installed quietly with /qn into folders under the
                            ' server path. Each is waited on before the next starts. Shell with
                            ' Wait True has no timeout, so an msiexec run that does not end holds
                            ' the whole upgrade.
                            Shell("msiexec /i " + Quote(keyvalue + "\DbCapture\DbCapBackground.msi") + " TARGETDIR=" + Quote(main.serverlocation.Text + "\DbCapBackground") + " /qn", vbMinimizedFocus, True)
                        Catch ex As Exception
                        End Try
                        Try
                            Shell("msiexec /i " + Quote(keyvalue + "\DbCapture\DbCapUtil.msi") + " TARGETDIR=" + Quote(main.serverlocation.Text + "\DbCapture Util") + " /qn", vbMinimizedFocus, True)
                        Catch ex As Exception
                        End Try
                        Try
                            Shell("msiexec /i " + Quote(keyvalue + "\DbCapture\DbCapComms.msi") + " TARGETDIR=" + Quote(main.serverlocation.Text + "\DbCapture Communications Server") + " /qn", vbMinimizedFocus, True)
                        Catch ex As Exception
                        End Try
                        'Lets copy the exe
                        Try

                            ' Each of the three copies overwrites its target. They share one Try,
                            ' so the first failed copy skips those after it.
                            My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text + "\DbCapBackground\DbCSCaptureServer.exe", True)
                            My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\DbCSCaptureServerExport.exe", main.serverlocation.Text + "\DbCapBackground\DbCSCaptureServerExport.exe", True)
                            My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text + "\DbCapBackground\DbCSCaptureServerUnpack.exe", True)

                        Catch ex As Exception
                        End Try
                        'copy profile with selected langauge and overwrite
                        Try
                            ' Only the profile for the chosen language is replaced. Delete and
                            ' copy share a Try, so if the installed profile is absent, DeleteFile
                            ' throws and the new profile is not copied.
                            If language.languagecb.Text = "English" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbCapture\Profile\ENG_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\Profile\ENG_DbCapture.DBCP", main.serverlocation.Text + "\DbCapture\Profile\ENG_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Français" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbCapture\Profile\FRA_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\Profile\FRA_DbCapture.DBCP", main.serverlocation.Text + "\DbCapture\Profile\FRA_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Español" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbCapture\Profile\SPA_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\Profile\SPA_DbCapture.DBCP", main.serverlocation.Text + "\DbCapture\Profile\SPA_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Português" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbCapture\Profile\POR_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\Profile\POR_DbCapture.DBCP", main.serverlocation.Text + "\DbCapture\Profile\POR_DbCapture.DBCP", True)
                            ElseIf language.languagecb.Text = "Deutsch" Then
                                My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\DbCapture\Profile\GER_DbCapture.DBCP")
                                My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\Profile\GER_DbCapture.DBCP", main.serverlocation.Text + "\DbCapture\Profile\GER_DbCapture.DBCP", True)
                            End If
                        Catch ex As Exception
                        End Try

                        'Register DbCapComms
                        Try
                            ' DbCapComms.exe is started hidden with the fixed arguments shown and
                            ' is not waited on. After four seconds, killprocess is called with the
                            ' same name. If the executable is missing, Start throws and the Catch
                            ' skips it, but the sleep and killprocess still follow.
                            Dim RegisterServer As New ProcessStartInfo
                            RegisterServer.FileName = main.serverlocation.Text + "\DbCapture Communications Server\DbCapComms.exe"

                            RegisterServer.Arguments = "-debug 31450@any -queueupdate"
                            RegisterServer.WindowStyle = ProcessWindowStyle.Hidden
                            System.Diagnostics.Process.Start(RegisterServer)

                        Catch ex As Exception
                        End Try
                        System.Threading.Thread.Sleep(4000)

                        Try
                            killprocess("DbCapComms")
                        Catch ex As Exception
                        End Try
                        System.Threading.Thread.Sleep(1000)
                        'start back the services and check they are running
                        Try
                            'Start DbCSCaptureServer

                            Dim capserviceNameDbCSCaptureServer1 As New ServiceController
                            ' The order here is capture server, export, PDF file watcher and
                            ' unpack. Each waits up to ten seconds for Running and has its own
                            ' Try, so one failure does not stop the rest.
                            capserviceNameDbCSCaptureServer1.ServiceName = "DbCSCaptureServer"
                            Dim timeout1DbCSCaptureServer1 As New TimeSpan(0, 0, 10)
                            capserviceNameDbCSCaptureServer1.Start()
                            capserviceNameDbCSCaptureServer1.WaitForStatus(ServiceControllerStatus.Running, timeout1DbCSCaptureServer1)
                            Me.Update()
                        Catch ex As Exception
                        End Try
                        Try
                            'Start DbCSCaptureServerExport
                            Dim capserviceNameDbCSCaptureServerExport1 As New ServiceController
                            capserviceNameDbCSCaptureServerExport1.ServiceName = "DbCSCaptureServerExport"
                            Dim timeout1DbCSCaptureServerExport1 As New TimeSpan(0, 0, 10)
                            capserviceNameDbCSCaptureServerExport1.Start()
                            capserviceNameDbCSCaptureServerExport1.WaitForStatus(ServiceControllerStatus.Running, timeout1DbCSCaptureServerExport1)
                            Me.Update()
                        Catch ex As Exception
                        End Try
                        Try
                            'Start DbCapturePDFFileWatcher
                            Dim capserviceNameDbCapturePDFFileWatcher1 As New ServiceController
                            capserviceNameDbCapturePDFFileWatcher1.ServiceName = "DbCapturePDFFileWatcher"
                            Dim timeout1DbCapturePDFFileWatcher1 As New TimeSpan(0, 0, 10)
                            capserviceNameDbCapturePDFFileWatcher1.Start()
                            capserviceNameDbCapturePDFFileWatcher1.WaitForStatus(ServiceControllerStatus.Running, timeout1DbCapturePDFFileWatcher1)
                            Me.Update()
                        Catch ex As Exception
                        End Try
                        Try
                            'Start DbCSCaptureServerUnpack
                            Dim capserviceNameDbCSCaptureServerUnpack1 As New ServiceController
                            capserviceNameDbCSCaptureServerUnpack1.ServiceName = "DbCSCaptureServerUnpack"
                            Dim timeout1DbCSCaptureServerUnpack1 As New TimeSpan(0, 0, 10)
                            capserviceNameDbCSCaptureServerUnpack1.Start()
                            capserviceNameDbCSCaptureServerUnpack1.WaitForStatus(ServiceControllerStatus.Running, timeout1DbCSCaptureServerUnpack1)
                            Me.Update()
                        Catch ex As Exception
                        End Try
                        Try
                            'Start DbCapComms Service
                            Dim capserviceNameDbCapComms As New ServiceController
                            capserviceNameDbCapComms.ServiceName = "DbCapComms"
                            Dim timeout1DbCapComms As New TimeSpan(0, 0, 10)
                            capserviceNameDbCapComms.Start()
                            capserviceNameDbCapComms.WaitForStatus(ServiceControllerStatus.Running, timeout1DbCapComms)
                            Me.Update()
                        Catch ex As Exception
                        End Try
                        ' These five calls have no inner Try. A missing OCR def, or a backup left
                        ' in PRER10UPDATE by an earlier run, makes MoveFile throw into the outer
                        ' Catch, and the client installers and the UPDATED marker never run. The
                        ' moves must come before the copies, which overwrite.
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text + "\DbCapture\defs\PRER10UPDATE")
                        My.Computer.FileSystem.MoveFile(main.serverlocation.Text + "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", main.serverlocation.Text + "\DbCapture\defs\PRER10UPDATE\X3EDM_DBC_OCRVALIDATE.def")
                        My.Computer.FileSystem.MoveFile(main.serverlocation.Text + "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", main.serverlocation.Text + "\DbCapture\defs\PRER10UPDATE\X3EDM_DBC_OCREXPORT.def")
                        My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", main.serverlocation.Text + "\DbCapture\defs\X3EDM_DBC_OCRVALIDATE.def", True)
                        My.Computer.FileSystem.CopyFile(keyvalue + "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", main.serverlocation.Text + "\DbCapture\defs\X3EDM_DBC_OCREXPORT.def", True)
                        Try
                            Dim capfiles As String
                            ' Every capture def, including the two just copied, gets [V1PATH] with
                            ' doubled backslashes.
                            Dim capdefiles As String() = Directory.GetFiles(main.serverlocation.Text + "\DbCapture\defs\", "*.def")
                            For Each capfiles In capdefiles
                                File.WriteAllText(capfiles, File.ReadAllText(capfiles).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))

                            Next
                        Catch ex As Exception
                        End Try


                    End If
                    Try

                        Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                        ' Four lines are appended to the log. dbviewqini holds one of the two
                        ' messages set above, or is empty outside the US region, which writes a
                        ' blank line.
                        Dim aLines() As String = {"DBPDF.def updated", "All definition files updated in the " + main.serverlocation.Text + "\DbArchive folder", "EDM Apache installed and applied", dbviewqini}

                        Dim oFile As New System.IO.StreamWriter(objFile, True)
                        For v = 0 To 3
                            oFile.WriteLine(aLines(v))
                        Next
                        oFile.Close()
                    Catch ex As Exception
                    End Try

                Else
                    '#########################NOTE VERSIONS OF THE DEF FILES AND SETTINGS (DBPDF DIR) ARE DIFFERNT THAN INTEGRATION SOLUTION METHODS ###################################################################################################################################
                    '#########################################################################################################################################################################################################################################
                    'DBPDF ONLY, NO DBARCHIVE DIR
                    Try
                        ' This is the dbpdf-only branch. It repeats the dbpdf, Process and web
                        ' server steps of the other branch, with dbpdf as [LOCATION] and
                        ' V1_SETTINGS.def read from dbpdf. It has no archive, capture, cache
                        ' cleaner or installation-log steps, and it sets different progress
                        ' values.
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                        System.Threading.Thread.Sleep(500)
                    Catch ex As Exception
                    End Try
                    'DBPDF def file update
                    Try
                        ' The same backup rule applies as in the other branch: a
                        ' DBPDF.def.PRER10UPDATE left by an earlier run stops the whole swap.
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def.PRER10UPDATE")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\dbpdf\DBPDF.def")
                        My.Computer.FileSystem.CopyFile(keyvalue & "\dbpdf\DBPDF.def", main.serverlocation.Text & "\dbpdf\DBPDF.def")
                    Catch ex As Exception
                    End Try

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 50
                    Me.Update()
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\dbpdf")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim def_files As String
                        Dim myNewarray0a() As String = Directory.GetFiles(main.serverlocation.Text + "\dbpdf\", "*.def")
                        For Each def_files In myNewarray0a
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            ' [LOCATION] becomes dbpdf here, in lower case, where the other branch
                            ' writes DBARCHIVE.
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[LOCATION]", "dbpdf"))

                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.CopyDirectory(keyvalue & "\dbpdf\email_trans", main.serverlocation.text + "\dbpdf\email_trans")
                    Catch ex As Exception
                    End Try
                    Try
                        My.Computer.FileSystem.CopyFile(keyvalue & "\dbpdf\gs\GS.ps", main.serverlocation.Text & "\dbpdf\gs\GS.ps")
                    Catch ex As Exception
                    End Try

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 55
                    Me.Update()

                    Try
                        ' Process is backed up and replaced exactly as in the DbArchive branch,
                        ' with the same failure behaviour on an existing backup.
                        My.Computer.FileSystem.RenameDirectory(main.serverlocation.text + "\Process", "Process.PRER10UPDATE")
                    Catch ex As Exception
                    End Try
                    'Copy new process folder 
                    Try
                        My.Computer.FileSystem.CopyDirectory(keyvalue & "\Process", main.serverlocation.text + "\Process")
                    Catch ex As Exception
                    End Try
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process")
                    Catch ex As Exception
                    End Try
                    Try
                        Dim def_files As String
                        Dim myNewarray0b() As String = Directory.GetFiles(main.serverlocation.text + "\Process\", "*.def")
                        For Each def_files In myNewarray0b
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                            File.WriteAllText(def_files, File.ReadAllText(def_files).Replace("[LOCATION]", "dbpdf"))

                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' update the V1_SETTINGS.DEF file new processpath
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                        ' V1_SETTINGS.def here is the one in dbpdf, not in DbArchive, and the same
                        ' three placeholders are filled.
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[APPSERVER]", System.Environment.MachineName))
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        If language.languagecb.Text = "English" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "ENGLISH"))
                        ElseIf language.languagecb.Text = "Français" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "FRENCH"))
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "GERMAN"))
                        ElseIf language.languagecb.Text = "Español" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "SPANISH"))
                        ElseIf language.languagecb.Text = "Português" Then
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("[LANGMARKER]", "PORTUGUESE"))
                        End If

                    Catch ex As Exception
                    End Try


                    'Copy httpPost.exe to Process
                    Try
                        My.Computer.FileSystem.CopyFile(keyvalue & "\Process\httpPost.exe", main.serverlocation.Text + "\Process\httpPost.exe", True)
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 60
                    Me.Update()
                    Try
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                        ' This branch turns every EDM in its V1_SETTINGS.def into EDD, the reverse
                        ' of the other branch.
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("EDM", "EDD"))
                    Catch ex As Exception
                    End Try

                    ''check to see if the installation directory has a SOLVIFEN folder, if so then fax is enabled if not then fax is disabled
                    Dim faxfolder_exists As Boolean
                    ' The fax toggle matches the other branch and is also outside an inner Try, so
                    ' a missing dbpdf\V1_SETTINGS.def ends the run in the outer Catch.
                    faxfolder_exists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text + "\SolviFen")
                    If faxfolder_exists = False Then
                        'SolviFen not installed/licensed
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("FAXENABLED,,""YES""", "FAXENABLED,,""NO"""))
                    ElseIf faxfolder_exists = True Then
                        'SolviFen installed/licensed
                        Dim defsettingsfile1 As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                        File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("FAXENABLED,,""NO""", "FAXENABLED,,""YES"""))
                    End If
                    System.Threading.Thread.Sleep(500)
                    'Below fix  Fix  dbview locale US,  applied only on the current machine locale US
                    Dim Country As String = RegionInfo.CurrentRegion.EnglishName
                    If Country = "United States" Then
                        Try
                            Dim defsettingsfile1 As String = main.serverlocation.Text + "\dbpdf\V1_SETTINGS.def"
                            File.WriteAllText(defsettingsfile1, File.ReadAllText(defsettingsfile1).Replace("EUR", "US"))
                        Catch ex As Exception
                        End Try

                    End If
                    Try
                        Dim EdmApache As String = main.serverlocation.Text + "\Process\EDMAPACHE\conf\httpd.conf"
                        ' The httpd.conf rewrite matches the other branch, including the
                        ' conversion of every backslash in the file to a forward slash.
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("C:/EDMAPACHE", main.serverlocation.Text + "\Process\EDMAPACHE").Replace("\", "/"))
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("c:/axis2c-bin-1.6.0-win32", main.serverlocation.Text + "\Process\axis2c-bin-1.6.0-win32").Replace("\", "/"))
                        File.WriteAllText(EdmApache, File.ReadAllText(EdmApache).Replace("c:/axis2.log", main.serverlocation.Text + "\Process\EDMAPACHE\axis.log").Replace("\", "/"))
                    Catch ex As Exception
                    End Try
                    'EdmApache install

                    Try
                        Dim apacheInstallLines(2) As String
                        apacheInstallLines(0) = "cd\"
                        apacheInstallLines(1) = "cd /d " + Quote(main.serverlocation.Text + "\Process\EDMAPACHE\bin")
                        apacheInstallLines(2) = "httpd.exe -n " + Quote("EDM Apache") + " -k install"

                        Dim xobjWriter0 As New System.IO.StreamWriter(main.serverlocation.Text + "\EDMAPACHE.bat")
                        For k = 0 To 2
                            xobjWriter0.WriteLine(apacheInstallLines(k))
                        Next
                        xobjWriter0.Close()
                        System.Threading.Thread.Sleep(500)
                    Catch ex As Exception
                    End Try
                    Try
                        Shell(Quote(main.serverlocation.Text + "\EDMAPACHE.bat"), vbHide, True)

                    Catch ex As Exception
                    End Try
                    Me.Update()
                    System.Threading.Thread.Sleep(2000)
                    Try
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text + "\EDMAPACHE.bat")
                    Catch ex As Exception
                    End Try
                    System.Threading.Thread.Sleep(500)
                    Shell("net start " + Quote("EDM Apache"), vbMinimizedFocus)
                    System.Threading.Thread.Sleep(3000)
                    Dim Files As String
                    Dim myNewarray As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.*")
                    ' These loops are outside any Try, as in the other branch. A locked or
                    ' unreadable Process file ends the run in the outer Catch.
                    For Each Files In myNewarray
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[PROCESSPATH]", main.serverlocation.Text + "\Process"))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[APPSERVER]", System.Environment.MachineName))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[APPSERVERPORT]", "31491"))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[WEBSERVER]", x3webservername.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[WEBSERVERPORT]", x3webserverport.Text))
                    Next

                    System.Threading.Thread.Sleep(500)
                    ToolStripToolStripProgressBar1.Value = 65
                    Me.Update()
                    Dim myNewarray1 As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.soap")

                    For Each Files In myNewarray1
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLLANG]", langcbbox.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLUSER]", poolaliasuser.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLPASS]", poolaliaspass.Text))
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("[POOLALIAS]", poolaliasname.Text))
                    Next

                    Dim myNewarray2 As String() = Directory.GetFiles(main.serverlocation.Text + "\Process\", "*.bat")
                    For Each Files In myNewarray2
                        File.WriteAllText(Files, File.ReadAllText(Files).Replace("\\", "\"))
                    Next
                    Try
                        Call PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin")
                    Catch ex As Exception
                    End Try

                    ' This file is also patched outside any Try: a new Process folder without
                    ' cgi-bin\DbWebQ.ini sends the run to the outer Catch.
                    Dim EdmApachedbwebqini As String = main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbWebQ.ini"
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("ServerName=W2K8R2ENX3V6SQL", "ServerName=" + System.Environment.MachineName))
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("W2K8R2ENX3V6SQL:80", System.Environment.MachineName + ":31491"))
                    File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("D:\SAGE\SAFEX3\WEBSRV\WebTools\SOFTS\HTTPD\ADXDOCS", main.serverlocation.Text + "\Process\EDMAPACHE\htdocs"))

                    Dim Country2 As String = RegionInfo.CurrentRegion.EnglishName
                    If Country2 = "United States" Then
                        File.WriteAllText(EdmApachedbwebqini, File.ReadAllText(EdmApachedbwebqini).Replace("ViewToPDF=1", "ViewToPDF=1" & vbCrLf & "Locale=US"))
                    End If
                    Try
                        If language.languagecb.Text = "English" Then

                        ElseIf language.languagecb.Text = "Français" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\FRENCH\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Deutsch" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\GERMAN\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Español" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\SPANISH\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        ElseIf language.languagecb.Text = "Português" Then
                            My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\Translations\PORTUGUESE\DbResource.ini", main.serverlocation.Text + "\Process\EDMAPACHE\cgi-bin\DbResource.ini")

                        End If
                    Catch ex As Exception
                    End Try
                    Try

                        Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                        ' This branch appends only two lines, and it has no archive or image
                        ' viewer message.
                        Dim aLines() As String = {"DBPDF.def updated", "EDM Apache installed and applied."}

                        Dim oFile As New System.IO.StreamWriter(objFile, True)
                        For v = 0 To 1
                            oFile.WriteLine(aLines(v))
                        Next
                        oFile.Close()
                    Catch ex As Exception
                    End Try
                End If
                'Copy httpPost.exe to Process
                Try
                    ' This copy runs for both branches and overwrites, so after it succeeds
                    ' httpPost.exe in Process comes from the source folder.
                    My.Computer.FileSystem.CopyFile(keyvalue & "\Process\httpPost.exe", main.serverlocation.Text + "\Process\httpPost.exe", True)
                Catch ex As Exception
                End Try
                System.Threading.Thread.Sleep(500)
                Try

                    Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                    ' The client section header is appended to the same log that the server steps
                    ' wrote to.
                    Dim aLines() As String = {"###################################################################", "CLIENT COMPONENTS", "###################################################################", ""}

                    Dim oFile As New System.IO.StreamWriter(objFile, True)
                    For v = 0 To 3
                        oFile.WriteLine(aLines(v))
                    Next
                    oFile.Close()
                Catch ex As Exception
                End Try
                Me.Update()
                ' Each client is upgraded only when its folder exists under the client path. The
                ' executable's version is read before and after a quiet, waited msiexec run into
                ' that folder, and one line with both versions is appended to the server's update
                ' log. GetVersionInfo throws when the executable is missing, and that skips the
                ' install itself, not just the log line.
                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbLogin Admin Console") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbLogin Admin Console\DbLogin Admin Console.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\DbLoginAdminConsole.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbLogin Admin Console") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbLogin Admin Console\DbLogin Admin Console.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            ' ProductVersion is Nothing for a file without version data, and
                            ' ToString on it then throws. The inner Catch drops only the log line,
                            ' because msiexec has already run.
                            Dim aLines() As String = {"DbLogin Admin Console updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try

                End If
                ToolStripToolStripProgressBar1.Value = 70
                Me.Update()

                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\Blob Type Manager") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\Blob Type Manager\BLOBTypeManager.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\BLOBTypeManager.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\Blob Type Manager") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\Blob Type Manager\BLOBTypeManager.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"BLOB Type Manager updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try
                End If


                ToolStripToolStripProgressBar1.Value = 75
                Me.Update()

                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbDeposit Client") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbDeposit Client\DbDeposit.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\DbDepositClient.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbDeposit Client") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbDeposit Client\DbDeposit.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"DbDeposit updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try
                End If
                Me.Update()
                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbScanner") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbScanner\DbScanner.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\DbScannerSetup.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbScanner") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbScanner\DbScanner.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"DbScanner updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try
                    ' BlackIce1D is set to 1 under both the plain and the Wow6432Node SOFTWARE
                    ' paths, covering both registry views on 64-bit Windows. It is written
                    ' whenever the DbScanner folder exists, whether or not the package installed.
                    Try
                        Dim regkey34 As RegistryKey = Registry.LocalMachine
                        Dim regkey35 = regkey34.CreateSubKey("SOFTWARE\ElviRa\DbAcquire\Settings")
                        regkey35.SetValue("BlackIce1D", "1")

                        Dim regkey34a As RegistryKey = Registry.LocalMachine
                        Dim regkey35a = regkey34a.CreateSubKey("SOFTWARE\Wow6432Node\ElviRa\DbAcquire\Settings")
                        regkey35a.SetValue("BlackIce1D", "1")
                    Catch ex As Exception
                    End Try
                End If

                ToolStripToolStripProgressBar1.Value = 80
                Me.Update()
                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\SolviFen Client") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\SolviFen Client\SolviFen.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\SolviFenClient.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\SolviFen Client") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\SolviFen Client\SolviFen.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"SolviFen Admin Client updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                End If
                Me.Update()
                If My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbMail Admin Client") = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbMail Admin Client\DbMailAdmin.exe")

                        Shell("msiexec /i " + Quote(keyvalue + "\Clients\DbMailAdmin.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbMail Admin Client") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbMail Admin Client\DbMailAdmin.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"DbMail Admin Client updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try


                    Catch ex As Exception
                    End Try
                End If

                ToolStripToolStripProgressBar1.Value = 85
                Me.Update()
                Dim dbcapadmin As Boolean
                ' DbCapture Admin and DbCapture Client take their packages from Clients\DbCapture
                ' in the source, not from Clients directly.
                dbcapadmin = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbCapture Admin")

                If dbcapadmin = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbCapture Admin\DbCapAdmin.exe")

                        Shell("msiexec /i " + Quote(keyvalue & "\Clients\DbCapture\DbCapAdmin.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbCapture Admin") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbCapture Admin\DbCapAdmin.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"DbCapture Admin Client updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try
                End If

                ToolStripToolStripProgressBar1.Value = 90
                Me.Update()
                Dim dbcapture As Boolean
                dbcapture = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbCapture Client")

                If dbcapture = True Then
                    Try
                        Dim versionInstalled0 As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbCapture Client\DbCapClient.exe")

                        Shell("msiexec /i " + Quote(keyvalue & "\Clients\DbCapture\DbCapture.msi") + " TARGETDIR=" + Quote(main.clientlocation.Text + "\DbCapture Client") + " /qn", vbMinimizedFocus, True)
                        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(main.clientlocation.Text + "\DbCapture Client\DbCapClient.exe")
                        Try

                            Dim objFile As String = main.serverlocation.Text + "\" + "logs\" + "update_logfile.txt"
                            Dim aLines() As String = {"DbCapture Interactive Client updated from version " + versionInstalled0.ProductVersion.ToString + " to version " + version.ProductVersion.ToString}

                            Dim oFile As New System.IO.StreamWriter(objFile, True)
                            For v = 0 To 0
                                oFile.WriteLine(aLines(v))
                            Next
                            oFile.Close()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                    End Try
                End If
                Me.Update()
                Dim dbmailbool As Boolean
                dbmailbool = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text + "\DbMail")
                If dbmailbool = True Then
                    Me.Update()

                End If
                Me.Update()
                System.Threading.Thread.Sleep(500)
                ToolStripToolStripProgressBar1.Value = 95
                Me.Update()
                Dim solvifen_exists As Boolean
                ' This checks the fax folder under the server path, not the client path. In the US
                ' region, default.id is renamed to default.id.withdate and the source template is
                ' copied in without overwrite. If the rename throws, for example because the
                ' backup exists, the copy is skipped. Windows paths ignore case, so cover and
                ' Cover name the same folder.
                solvifen_exists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text + "\SolviFen")
                If solvifen_exists = True Then
                    'get fax cover latter template and overwrite
                    Dim Country As String = RegionInfo.CurrentRegion.EnglishName
                    If Country = "United States" Then
                        Try
                            My.Computer.FileSystem.RenameFile(main.serverlocation.Text + "\SolviFen\Cover\default.id", "default.id.withdate")
                            My.Computer.FileSystem.CopyFile(keyvalue + "\SolviFen Files\SolviFen\Cover\default.id", main.serverlocation.Text + "\SolviFen\cover\default.id")

                        Catch ex As Exception
                        End Try
                    End If
                    Me.Update()

                End If
                Me.Update()
                ToolStripToolStripProgressBar1.Value = 100
                System.Threading.Thread.Sleep(500)
                Me.Update()
                Try
                    ' UPDATED=R10 is the value the test at the top checks, so once it is written
                    ' the next click skips the upgrade. INSTALLER records this assembly's version.
                    ' Both writes share a Try, so if the first write fails the version is not
                    ' written either.
                    Dim regkey18 As RegistryKey = Registry.CurrentUser
                    Dim regkey19 = regkey18.CreateSubKey("Software\ElviRa\X3Integration")
                    regkey19.SetValue("UPDATED", "R10")
                    '#########################################################################################################################
                    Dim installerversion0 As String = My.Application.Info.Version.ToString
                    Dim regkey1a As RegistryKey = Registry.CurrentUser
                    Dim regkey2a = regkey1a.CreateSubKey("Software\ElviRa\X3Integration")
                    regkey2a.SetValue("INSTALLER", installerversion0)
                    '##########################################################################################################################
                Catch ex As Exception
                End Try

                Dim file_exists1 As Boolean
                ' The key file in DbArchive decides what goes into servers.txt. With it, six lines
                ' are written: WEB, DBQ, ARC, PRT, PTH and WSP. A print server named srv1 on port
                ' 1234 gives PRT=srv1:1234.
                file_exists1 = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\DbArchive\dbarchive.key")

                If file_exists1 = True Then
                    'eManager
                    Try
                        Dim xfilepath As String = "c:\temp\servers.txt"
                        Dim xmyArray As String() = {"WEB=" + x3webservername.Text + ":" + x3webserverport.Text, "DBQ=" + System.Environment.MachineName + ":31491", "ARC=" + System.Environment.MachineName, "PRT=" + x3printservername.Text + ":" + x3printserverport.Text, "PTH=" + main.serverlocation.Text, "WSP=" + poolaliasname.Text}
                        ' The writer appends, so each run adds its lines after any already in the
                        ' file. A missing c:\temp folder makes it throw, and nothing is written.
                        Dim xobjWriter As New System.IO.StreamWriter(xfilepath, True)
                        For k = 0 To 5
                            xobjWriter.WriteLine(xmyArray(k))
                        Next
                        xobjWriter.Close()
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        Dim xfilepath As String = "c:\temp\servers.txt"
                        ' Without the key file, only the PRT, PTH and WSP lines are appended.
                        Dim xmyArray As String() = {"PRT=" + x3printservername.Text + ":" + x3printserverport.Text, "PTH=" + main.serverlocation.Text, "WSP=" + poolaliasname.Text}

                        Dim xobjWriter As New System.IO.StreamWriter(xfilepath, True)
                        For k = 0 To 2
                            xobjWriter.WriteLine(xmyArray(k))
                        Next

                        xobjWriter.Close()

                    Catch ex As Exception

                    End Try
                End If
                Dim closerrep As String
                ' closerrep ends with a carriage return. As with the first status text, a language
                ' name outside the five leaves it Nothing and the label empty.
                If language.languagecb.Text = "English" Then
                    closerrep = "Operation complete." + vbCr
                ElseIf language.languagecb.Text = "Français" Then
                    closerrep = "Terminez l'opération." + vbCr
                ElseIf language.languagecb.Text = "Deutsch" Then
                    closerrep = "Vorgang abzuschließen." + vbCr
                ElseIf language.languagecb.Text = "Español" Then
                    closerrep = "Finalice la operación." + vbCr
                ElseIf language.languagecb.Text = "Português" Then
                    closerrep = "Operação concluída." + vbCr
                End If

                ' This text is set only after every step has run. Close and Back are enabled again
                ' here, while Next is left disabled.
                ToolStripStatusLabel1.Text = closerrep
                closebutton.Enabled = True
                backbutton.Enabled = True
                Me.Update()

            End If

        Catch ex As Exception
            ' Any exception not caught by an inner Try lands here. Steps already done stay done
            ' and UPDATED is not set, so a second click on Next runs the whole upgrade again over
            ' files the first attempt already changed.
            MsgBox(ex.Message)
            upgradenextbutton.Enabled = True
            backbutton.Enabled = True
            closebutton.Enabled = True
            Me.Update()
            Exit Sub
        End Try

        ' Reached after a full or skipped upgrade alike. The form is hidden while the
        ' modal mail dialog runs, and it ends hidden.
        Me.Visible = False
        ' The mail_advanced dialog is shown modally, so the tab setup below waits until it closes.
        Dim m As New mail_advanced
        m.ShowDialog()
        Me.Visible = True
        Me.Hide()
        Dim statusbartxt2 As String
        Dim maillicencefound As String
        Dim dbarchivetab1 As String
        Dim faxinglicencefound As String
        ' faxinglicencefound holds the localized word for Found, for example Gefunden for Deutsch.
        ' Every licence text box below is compared against it, so those boxes must show the same
        ' word in the same language for the match to succeed.
        If language.languagecb.Text = "English" Then
            statusbartxt2 = "Analysing system ..."
            dbarchivetab1 = "Installed"
            maillicencefound = "Not Found"
            faxinglicencefound = "Found"
        ElseIf language.languagecb.Text = "Français" Then
            statusbartxt2 = "L'analyse de système ..."
            dbarchivetab1 = "Installé"
            maillicencefound = "Non trouvé"
            faxinglicencefound = "Trouvé"
        ElseIf language.languagecb.Text = "Español" Then
            statusbartxt2 = "Sistema de análisis de ..."
            dbarchivetab1 = "Instalado"
            maillicencefound = "No se encuentra"
            faxinglicencefound = "Encuentra"
        ElseIf language.languagecb.Text = "Deutsch" Then
            statusbartxt2 = "Analyse-System ..."
            dbarchivetab1 = "Installierte"
            maillicencefound = "Nicht gefunden"
            faxinglicencefound = "Gefunden"
        ElseIf language.languagecb.Text = "Português" Then
            statusbartxt2 = "Sistema de Análise ..."
            dbarchivetab1 = "Instalado"
            maillicencefound = "Não encontrado"
            faxinglicencefound = "Encontrado"
        End If
        Dim regkey2 As RegistryKey = Registry.CurrentUser
        Dim regkey3 = regkey2.CreateSubKey("Software\ElviRa\X3Integration")
        ' The server path is read from the registry again. When the upgrade was skipped, this
        ' handler never filled main.serverlocation, and this value comes from the same ServerPath
        ' entry.
        Dim serverlocation0 As String = regkey3.GetValue("ServerPath")
        Dim regkey4 As RegistryKey = Registry.CurrentUser
        Dim regkey5 = regkey4.CreateSubKey("Software\ElviRa\X3Integration")
        Dim keyvalue1 As String = regkey5.GetValue("X3Install")
        Dim mail_exists As Boolean
        ' Each optional tab follows one rule. If the component's folder already exists under the
        ' server path, the tab is removed. If it does not exist, the tab stays only when the
        ' matching licence text box holds the Found word. In English with no DbMail folder,
        ' MailSettings stays when maillicencefoundtb shows Found and is removed when it shows Not
        ' Found.
        mail_exists = My.Computer.FileSystem.DirectoryExists(serverlocation0 + "\DbMail")
        If mail_exists = False Then
            If maillicencefoundtb.Text = faxinglicencefound Then
                'Do nothing we should not remove the maikl tab
            Else
                install.subtabcontrol.TabPages.RemoveByKey("MailSettings")
            End If
        Else
            install.subtabcontrol.TabPages.RemoveByKey("MailSettings")
        End If
        ' FaxSettings follows the same rule, keyed on the SolviFen folder and
        ' faxinglicencefoundtb.
        Dim solvifen_exists0 As Boolean
        solvifen_exists0 = My.Computer.FileSystem.DirectoryExists(serverlocation0 + "\SolviFen")
        If solvifen_exists0 = False Then
            If faxinglicencefoundtb.Text = faxinglicencefound Then
                'Do nothing we should not remove the fax tab
            Else
                install.subtabcontrol.TabPages.RemoveByKey("FaxSettings")
            End If
        Else
            install.subtabcontrol.TabPages.RemoveByKey("FaxSettings")
        End If

        ' The Database tab follows the same rule, keyed on the DbArchive folder and
        ' dbarchivelicencefoundtb.
        Dim dbarchive_exists As Boolean
        dbarchive_exists = My.Computer.FileSystem.DirectoryExists(serverlocation0 + "\DbArchive")
        If dbarchive_exists = False Then
            If dbarchivelicencefoundtb.Text = faxinglicencefound Then
                'do nothing we should not remove the database tab
            Else
                install.subtabcontrol.TabPages.RemoveByKey("Database")

            End If
        Else
            install.subtabcontrol.TabPages.RemoveByKey("Database")
        End If
        ' PIASettings follows the same rule, keyed on the DbCapture folder and
        ' dbcapturelicencefound.
        Dim dbcapture_exists As Boolean
        dbcapture_exists = My.Computer.FileSystem.DirectoryExists(serverlocation0 + "\DbCapture")
        If dbcapture_exists = False Then
            If dbcapturelicencefound.Text = faxinglicencefound Then
                'do nothing
            Else
                install.subtabcontrol.TabPages.RemoveByKey("PIASettings")
            End If
        Else

            install.subtabcontrol.TabPages.RemoveByKey("PIASettings")
        End If
        ' ServerSettings and FolderSettings are removed in every case. RemoveByKey does nothing
        ' for a key that is absent, so a tab already removed raises no error.
        install.subtabcontrol.TabPages.RemoveByKey("ServerSettings")
        install.subtabcontrol.TabPages.RemoveByKey("FolderSettings")
        ' The install dialog opens modally with only the remaining tabs, so every removal must
        ' happen before this call.
        install.ShowDialog()
    End Sub


End Class
