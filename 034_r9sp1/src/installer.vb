#Region "Imports"
Imports Microsoft.Win32
Imports System.IO
Imports System.Math
Imports System.Data
Imports System.Net.Sockets
Imports System.ServiceProcess
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.sqlserver.management.Common
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Threading
#End Region
Partial Public Class install
    ''' <summary>
    ''' Runs the OCR server install from one click, entirely on the UI thread. It first requires the
    ''' .NET 3.5 SP1 registry flag and skips everything if the OCR engine folder already exists
    ''' under the server location. It then clears msiexec, runs the engine setup and an SQL dialog,
    ''' installs MSI packages, and writes and runs batch files that register services. Next it
    ''' rewrites tokens in .def files, fills registry settings, builds four PDF import batches with
    ''' tag files and a watcher ini, and starts five services. The language combo on the language
    ''' form selects every message, profile and tag word.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ocrinstallbutton.Click
        ' OCRBUTTONINSTALL is called before the framework check, so it runs on every click,
        ' whichever branch follows.
        OCRBUTTONINSTALL()

        Dim frameworkkey1 As Microsoft.Win32.RegistryKey
        Dim frameworkmykey1 As Microsoft.Win32.RegistryKey
        Dim frameworkstring1 As String
        frameworkkey1 = Microsoft.Win32.Registry.LocalMachine
        ' CreateSubKey opens the key for writing and creates it when it is absent, so a missing
        ' key does not throw here; a failure to get write access to HKLM would throw outside any
        ' Try.
        frameworkmykey1 = frameworkkey1.CreateSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5")
        ' GetValue returns Nothing when SP is absent, and Nothing never equals "1", so such a
        ' machine takes the framework-missing branch; a numeric value of 1 becomes the string "1"
        ' on assignment.
        frameworkstring1 = frameworkmykey1.GetValue("SP")
        If frameworkstring1 = "1" Then
            Dim opermessagebox, operinterrupted As String

            ' Install, close and procexp are locked for the run; each exit path below re-enables
            ' its own set, and the end label always re-enables close.
            ocrinstallbutton.Enabled = False
            ocrclosebutton.Enabled = False
            procexp.Enabled = False
            ' The whole handler blocks the message loop, so Me.Update is called after each visible
            ' change to force a repaint; without it, the labels and bar would not redraw until the
            ' handler returns.
            Me.Update()
            ToolStripStatusLabel1.Text = installingmessage.Text
            ' The bar moves through fixed values: 10 here, then 20, 30, 40, 60, 75 and 80, then 83
            ' to 92 as services start, and 100 at the end.
            Me.ToolStripToolStripProgressBar1.Value = 10
            Me.Update()

            Dim x3IntegrationRoot, x3IntegrationKey As Microsoft.Win32.RegistryKey
            Dim x3InstallFolder As String
            Dim ocrdistexists As Boolean
            x3IntegrationRoot = Microsoft.Win32.Registry.CurrentUser
            ' The media folder is read from the current user's integration key. Every source path
            ' below is built from it, while every destination path is built from the server
            ' location on the main form.
            x3IntegrationKey = x3IntegrationRoot.CreateSubKey("Software\ElviRa\X3Integration")
            x3InstallFolder = x3IntegrationKey.GetValue("X3Install")
            ' Sleeps like this one run on the UI thread and freeze the form for their whole
            ' length.
            Thread.Sleep(500)
            ' The engine's install directory under the server location is the marker of a finished
            ' install; if it exists, nothing below runs.
            ocrdistexists = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbCapture\ABBYY")
            Try
                If ocrdistexists = True Then

                    ' Jumps to the end label, which re-enables only the close button; the install
                    ' button stays disabled from the lock above.
                    GoTo DoNotInstallY11
                Else

                End If
                'Begin by killing off MSIEXEC
                Try
                    ' killprocess is called for both msiexec names with a half-second pause after
                    ' each. Exceptions are swallowed, so the process check that follows decides
                    ' whether to go on.
                    killprocess("msiexec.exe*32")
                    Thread.Sleep(500)
                Catch ex As Exception
                End Try
                Try
                    killprocess("msiexec.exe")
                    Thread.Sleep(500)
                Catch ex As Exception
                End Try
                'run a Process Check on MSIEXEC to catch next stage
                If Process.GetProcessesByName("msiexec").Length > 0 Then
                    ' Each message is picked by an exact match on the combo text; for text outside
                    ' the five listed, the variable stays Nothing.
                    If language.languagecb.Text = "English" Then
                        opermessagebox = "ERROR: Another installation process is running (MSIEXEC), this will prevent the OCR module from installing. Please stop this process and retry the OCR installation."
                    ElseIf language.languagecb.Text = "Français" Then
                        opermessagebox = "ERREUR: Une autre installation est en cours d'exécution (MSIEXEC), cela empêchera le module OCR de l'installation. S'il vous plaît arrêter ce processus et relancez l'installation OCR."
                    ElseIf language.languagecb.Text = "Español" Then
                        opermessagebox = "ERROR: Otro proceso de instalación está en funcionamiento (MSIEXEC), esto evitará que el módulo OCR de la instalación. Por favor, deje este proceso y vuelva a intentar la instalación de OCR."
                    ElseIf language.languagecb.Text = "Português" Then
                        opermessagebox = "ERRO: Outro processo de instalação está em execução (MSIEXEC), isso vai evitar que o módulo OCR de instalar. Por favor, pare o processo e tente novamente a instalação OCR."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        opermessagebox = "ERROR: Ein weiterer Installations läuft (MSIEXEC), dafür wird die OCR-Modul von der Installation verhindern. Bitte beenden Sie diesen Vorgang und wiederholen Sie den OCR-Installation."
                    End If
                    ' After the error, the procexp button is shown and focused, and close and
                    ' install are re-enabled below, so the user can stop msiexec and click install
                    ' again.
                    MsgBox(opermessagebox)
                    procexp.Visible = True
                    procexp.Enabled = True
                    procexp.Focus()
                    Me.Update()
                    If language.languagecb.Text = "English" Then
                        operinterrupted = "Operation Interrupted."
                    ElseIf language.languagecb.Text = "Français" Then
                        operinterrupted = "Opération interrompu."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        operinterrupted = "Betrieb unterbrochen."
                    ElseIf language.languagecb.Text = "Español" Then
                        operinterrupted = "Operación interrumpida."
                    ElseIf language.languagecb.Text = "Português" Then
                        operinterrupted = "Operação interrompida."
                    End If
                    ocrclosebutton.Enabled = True
                    ocrinstallbutton.Enabled = True
                    Me.Update()
                    ' The status text and a bar of 0 mark the abort; control then leaves the Try
                    ' and reaches the end label.
                    ToolStripStatusLabel1.Text = operinterrupted
                    Me.ToolStripToolStripProgressBar1.Value = 0
                    Me.Update()
                Else
                    ' These buttons are already disabled from the start of the handler; the long
                    ' install begins only on this branch.
                    ocrclosebutton.Enabled = False
                    ocrinstallbutton.Enabled = False
                    procexp.Enabled = False
                    Me.Update()
                    Try
                        ' Runs setup.exe from the media with /qb and a /v string carrying
                        ' INSTALLDIR and MODULES, hidden and waited on (Wait True). The handler
                        ' blocks until setup exits, and the engine lands in the folder tested
                        ' above.
                        Shell(Quote(x3InstallFolder & "\DbCapture\ABBYY10DistribDisk\setup.exe") & " /qb /v INSTALLDIR=" & Quote(main.serverlocation.Text & "\DbCapture\ABBYY") & " MODULES=all", AppWinStyle.Hide, True)
                    Catch ex As Exception
                        ' Shell throws when setup.exe cannot be found or started. The message says
                        ' the install continues without the engine, and it does: the catch ends
                        ' and the next step runs.
                        Dim ocrERRORMESSAGEAPPEND As String
                        If language.languagecb.Text = "English" Then
                            ocrERRORMESSAGEAPPEND = "ERROR: ABBYY has not been found on this distribution. The installation will continue without the ABBYY module."
                        ElseIf language.languagecb.Text = "Français" Then
                            ocrERRORMESSAGEAPPEND = "ERREUR: ABBYY n'a pas été trouvé sur cette distribution. L'installation se poursuit sans le module ABBYY."
                        ElseIf language.languagecb.Text = "Español" Then
                            ocrERRORMESSAGEAPPEND = "ERROR: ABBYY no se ha encontrado en esta distribución. La instalación continuará sin el módulo de ABBYY."
                        ElseIf language.languagecb.Text = "Português" Then
                            ocrERRORMESSAGEAPPEND = "ERRO: ABBYY não foi encontrado neste distribuição. A instalação continuará sem o módulo ABBYY."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            ocrERRORMESSAGEAPPEND = "FEHLER: ABBYY hat nicht auf dieser Verteilung gefunden worden. Die Installation wird ohne die ABBYY-Modul weiter."
                        End If
                        MsgBox(ocrERRORMESSAGEAPPEND)

                    End Try
                    ' The bar reaches 20 whether the engine setup ran or failed.
                    Me.ToolStripToolStripProgressBar1.Value = 20
                    Me.Update()

                    ' After a two-second pause the main form is hidden. ocr_sql is shown modally,
                    ' and ShowDialog blocks until it closes, so every step after it waits for the
                    ' SQL dialog.
                    Thread.Sleep(2000)
                    Me.Visible = False
                    ocr_sql.ShowDialog()
                    Me.Visible = True
                    Me.Update()
                    Thread.Sleep(1000)
                    Try
                        ' Installs the background MSI silently (/qn) into its own folder under the
                        ' server location and waits. The bar moves to 30 only when Shell does not
                        ' throw.
                        Shell("msiexec /i " & Quote(x3InstallFolder & "\DbCapture\DbCapBackground.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapBackground") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Me.ToolStripToolStripProgressBar1.Value = 30
                    Catch ex As Exception
                    End Try
                    Try
                        ' Creates the import folder typed on this form. CreateDirectory also makes
                        ' missing parents and does nothing if the folder exists; the PDF folders
                        ' later go inside it.
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text)
                    Catch ex As Exception

                    End Try
                    Try
                        ' The server executables are copied into the background folder the MSI
                        ' just created. CopyFile without the overwrite flag throws if a target
                        ' exists, and the first failure skips the copies after it.
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServer.exe")
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCSCaptureServerExport.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServerExport.exe")
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCSCaptureServer.exe", main.serverlocation.Text & "\DbCapBackground\DbCSCaptureServerUnpack.exe")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Ensures the capture folder exists before files and the install batch are
                        ' written into it, whether or not the engine setup created it.
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Copies the query, maintenance and list-building tools; as above, an
                        ' existing target stops the rest of this block.
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\Build_DL_List.bat", main.serverlocation.Text & "\DbCapture\Build_DL_List.bat")
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCapQuery.exe", main.serverlocation.Text & "\DbCapture\DbCapQuery.exe")
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCapMaint.exe", main.serverlocation.Text & "\DbCapture\DbCapMaint.exe")
                    Catch ex As Exception

                    End Try
                    ' The batch below installs the three background executables as services, each
                    ' with a display name, a role switch and a log file under the capture folder.
                    Dim myline59(), mystring58 As String
                    Dim counter58 As Integer
                    mystring58 = main.serverlocation.Text & "\DbCapture\dbcapinstall.bat"
                    ' cd /d switches drive and folder together, so the executables run by bare
                    ' name. start /WAIT makes each -install finish before the next begins.
                    myline59 = New String() {"cd\", "cd /d " & main.serverlocation.Text & "\DbCapBackground", "start /WAIT DbCSCaptureServer.exe -install ""DbCapture: Capture Service"" -CAPTURE -SERVERLOG" & Quote(main.serverlocation.Text & "\DbCapture\DbCapCapture.lg"), "start /WAIT DbCSCaptureServerExport.exe -install ""DbCapture: Export Service"" -EXPORT -SERVERLOG" & Quote(main.serverlocation.Text & "\DbCapture\DbCapExport.lg"), "start /WAIT DbCSCaptureServerUnpack.exe -install ""DbCapture: Unpacking Service"" -UNPACK -SERVERLOG" & Quote(main.serverlocation.Text & "\DbCapture\DbCapUnpack.lg")}
                    ' Without the append flag, StreamWriter truncates any earlier copy. This
                    ' writer is outside any Try, so a failure here goes to the outer catch and
                    ' aborts all later steps.
                    Dim mywriter59 As New IO.StreamWriter(mystring58)
                    ' The bound 4 must match the five array entries; adding a line means raising
                    ' it.
                    For counter58 = 0 To 4
                        mywriter59.WriteLine(myline59(counter58))
                    Next
                    Me.ToolStripToolStripProgressBar1.Value = 40
                    ' Close flushes the buffered lines before cmd reads the file; running the
                    ' batch before this would risk an empty or partial script.
                    mywriter59.Close()
                    Try
                        ' cmd /c runs the batch and exits, and the wait keeps the service installs
                        ' ahead of the descriptions and the service starts below.
                        Shell("cmd /c " & Quote(main.serverlocation.Text & "\DbCapture\dbcapinstall.bat"), AppWinStyle.MinimizedFocus, True)
                    Catch ex As Exception
                    End Try
                    Me.Update()
                    Try
                        Dim exQuery As String
                        Dim dbLoginRoot As Microsoft.Win32.RegistryKey
                        Dim dbLoginKey As Microsoft.Win32.RegistryKey
                        ' Reads the DbLogin value of the vendor key in HKLM as a string.
                        exQuery = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\ElviRa", "DbLogin", Nothing)
                        ' When the value is missing, GetValue returns its Nothing default, and VB
                        ' string comparison treats Nothing as equal to "". The server name from
                        ' this form and port 32000 are then written to the DbLogin subkey; any
                        ' existing value leaves both untouched.
                        If exQuery = "" Then
                            dbLoginRoot = Microsoft.Win32.Registry.LocalMachine
                            dbLoginRoot = Microsoft.Win32.Registry.LocalMachine
                            dbLoginKey = dbLoginRoot.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                            dbLoginKey.SetValue("ServerName", ocrappsservertb.Text)
                            dbLoginRoot = Microsoft.Win32.Registry.LocalMachine
                            dbLoginKey = dbLoginRoot.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                            dbLoginKey.SetValue("ServerPort", "32000")
                        Else

                        End If

                    Catch ex As Exception

                    End Try
                    Me.ToolStripToolStripProgressBar1.Value = 60
                    Me.Update()
                    Try
                        ' Installs the communications MSI silently and waits for it. Its
                        ' executable is then registered as a service with port 31450 and a display
                        ' name; Process.Start does not wait for that.
                        Shell("msiexec /i " & Quote(x3InstallFolder & "\DbCapture\DbCapComms.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapture Communications Server") & " /qn", AppWinStyle.MinimizedFocus, True)
                        Dim fileName As String = main.serverlocation.Text & "\DbCapture Communications Server\DbCapComms.exe"
                        Dim args As String = "-install 31450 " & Quote("DbCapture: Communication Service")
                        Dim psi As New ProcessStartInfo()
                        psi.FileName = fileName
                        psi.Arguments = args
                        psi.WindowStyle = ProcessWindowStyle.Hidden
                        ' Because this start is not waited on, the service registration may still
                        ' be running while the utility MSI installs next.
                        Process.Start(psi)
                    Catch ex As Exception

                    End Try
                    Try
                        ' The utility MSI installs into the folder that every generated import
                        ' batch later changes into to run the deposit tool.
                        Shell("msiexec /i " & Quote(x3InstallFolder & "\DbCapture\DbCapUtil.msi") & " TARGETDIR=" & Quote(main.serverlocation.Text & "\DbCapture Util") & " /qn", AppWinStyle.MinimizedFocus, True)
                    Catch ex As Exception

                    End Try
                    Dim servicesRoot As Microsoft.Win32.RegistryKey
                    Dim serviceKey As Microsoft.Win32.RegistryKey
                    Try
                        servicesRoot = Microsoft.Win32.Registry.LocalMachine
                        ' Descriptions are written straight to each service's key under Services.
                        ' CreateSubKey creates the key even when the service was never registered,
                        ' and one failure skips the remaining descriptions.
                        serviceKey = servicesRoot.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSCaptureServerUnpack")
                        serviceKey.SetValue("description", "This service controls the main DbCapture PDF Unpacking process")
                        serviceKey = servicesRoot.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSCaptureServer")
                        serviceKey.SetValue("description", "This service controls the main DbCapture process")
                        serviceKey = servicesRoot.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCSCaptureServerExport")
                        serviceKey.SetValue("description", "This service controls the main DbCapture Export process")
                        serviceKey = servicesRoot.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCapComms")
                        serviceKey.SetValue("description", "This service controls the main DbCapture Communication process on port 31450")
                    Catch ex As Exception

                    End Try

                    Try
                        ' Copies the file-watcher folder from the media; CopyDirectory without
                        ' overwrite throws if a target file already exists.
                        My.Computer.FileSystem.CopyDirectory(x3InstallFolder & "\DbCapture\DbCaptureFileWatcher", main.serverlocation.Text & "\DbCapture\DbCaptureFileWatcher")
                    Catch ex As Exception
                    End Try
                    Try
                        ' Creates defs and Queue first; the later defs copy then merges into the
                        ' existing folder.
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture\defs")
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture\Queue")
                        My.Computer.FileSystem.CopyDirectory(x3InstallFolder & "\DbCapture\Profile", main.serverlocation.Text & "\DbCapture\Profile")
                        ' PermissionsAllFilesInFolder is called right after each copy, so it sees
                        ' the files that were just copied.
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\DbCapture\Profile")
                        My.Computer.FileSystem.CopyDirectory(x3InstallFolder & "\DbCapture\defs", main.serverlocation.Text & "\DbCapture\defs")
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\DbCapture\defs")
                        My.Computer.FileSystem.CopyDirectory(x3InstallFolder & "\DbCapture\trans", main.serverlocation.Text & "\DbCapture\trans")
                        PermissionsAllFilesInFolder(main.serverlocation.Text & "\DbCapture\trans")

                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture\Template")
                        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\DbCapture\Exported")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Only the selected language's profile stays; the other four .DBCP files
                        ' are deleted. DeleteFile throws for a missing file, so one absent profile
                        ' stops the remaining deletes in this block.
                        If language.languagecb.Text = "English" Then
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP")
                        ElseIf language.languagecb.Text = "Français" Then
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP")
                        ElseIf language.languagecb.Text = "Español" Then
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP")
                        ElseIf language.languagecb.Text = "Português" Then
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\GER_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP")
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\ENG_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\SPA_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\POR_DbCapture.DBCP")
                            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\Profile\FRA_DbCapture.DBCP")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim profilefiles As String
                        For Each profilefiles In Directory.GetFiles(main.serverlocation.Text & "\DbCapture\defs\", "*.def")
                            ' Each .def file gets [V1PATH] replaced by the server location with
                            ' its backslashes doubled, so C:\Apps becomes C:\\Apps in the file.
                            File.WriteAllText(profilefiles, File.ReadAllText(profilefiles).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                        Next profilefiles
                        Dim oraclesettingfiles As String
                        For Each oraclesettingfiles In Directory.GetFiles(main.serverlocation.Text & "\DbCapture\defs\", "*.def")
                            ' A second pass over the same files replaces a fixed server-name token
                            ' with the apps server name entered on this form. Both passes read and
                            ' write whole files, so a failure in the first stops the second.
                            File.WriteAllText(oraclesettingfiles, File.ReadAllText(oraclesettingfiles).Replace("W2K8R2ENX3V6SQL", ocrappsservertb.Text))
                        Next oraclesettingfiles
                    Catch ex As Exception

                    End Try
                    Try
                        Dim myopenfile As String
                        myopenfile = main.serverlocation.Text & "\DbCapture\defs\V1_SETTINGS_OCR.def"
                        ' [LANGMARKER] in the OCR settings file becomes the chosen language's name
                        ' in upper-case English; Français gives FRENCH. Other combo text leaves
                        ' the marker unchanged.
                        If language.languagecb.Text = "English" Then
                            File.WriteAllText(myopenfile, File.ReadAllText(myopenfile).Replace("[LANGMARKER]", "ENGLISH"))
                        ElseIf language.languagecb.Text = "Français" Then
                            File.WriteAllText(myopenfile, File.ReadAllText(myopenfile).Replace("[LANGMARKER]", "FRENCH"))
                        ElseIf language.languagecb.Text = "Español" Then
                            File.WriteAllText(myopenfile, File.ReadAllText(myopenfile).Replace("[LANGMARKER]", "SPANISH"))
                        ElseIf language.languagecb.Text = "Português" Then
                            File.WriteAllText(myopenfile, File.ReadAllText(myopenfile).Replace("[LANGMARKER]", "PORTUGUESE"))
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            File.WriteAllText(myopenfile, File.ReadAllText(myopenfile).Replace("[LANGMARKER]", "GERMAN"))
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim applicationoraiceservername As String
                        applicationoraiceservername = main.serverlocation.Text & "\DbCapture\defs\V1_SETTINGS_OCR.def"
                        ' A fixed pool token in the same settings file is replaced by the pool
                        ' alias from this form. This runs after the language pass, and each pass
                        ' rereads the file from disk.
                        File.WriteAllText(applicationoraiceservername, File.ReadAllText(applicationoraiceservername).Replace("WSDEMOPRM", poolaliasname.Text))
                    Catch ex As Exception

                    End Try
                    Me.ToolStripToolStripProgressBar1.Value = 75
                    Me.Update()

                    Try
                        ' Registry.SetValue with a full path creates the Default key if needed.
                        ' These folder values match the Profile, Queue, Template, Exported and
                        ' defs folders created above.
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "ProfileDir", main.serverlocation.Text & "\DbCapture\Profile")
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "QueueDir", main.serverlocation.Text & "\DbCapture\Queue")
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "TemplateDir", main.serverlocation.Text & "\DbCapture\Template")
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "ExportedDir", main.serverlocation.Text & "\DbCapture\Exported")
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "DbFormCMD", main.serverlocation.Text & "\DbForm\bin\dbform.exe")
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "DbFormDir", main.serverlocation.Text & "\DbCapture\defs")
                        ' All values here are written as strings, including numbers such as the
                        ' idle time 10, the level filter 200 and the 1 flags below.
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "Background_Idle_Time", "10")
                        Dim abbyyRoot, abbyyKey As Microsoft.Win32.RegistryKey
                        abbyyRoot = Microsoft.Win32.Registry.LocalMachine
                        abbyyKey = abbyyRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\ABBYY")
                        ' The engine folder is the install directory given to setup.exe above plus
                        ' bin, the same folder tested before the licence prompt at the end.
                        abbyyKey.SetValue("EngineDir", main.serverlocation.Text & "\DbCapture\ABBYY\bin")
                        abbyyRoot = Microsoft.Win32.Registry.LocalMachine
                        abbyyKey = abbyyRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\ABBYY")
                        abbyyKey.SetValue("ProjectID", "YOUR-ABBYY-PROJECT-ID")
                        Dim serverDefaultRoot, serverDefaultKey As Microsoft.Win32.RegistryKey
                        serverDefaultRoot = Microsoft.Win32.Registry.LocalMachine
                        serverDefaultKey = serverDefaultRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Default")
                        ' Each SetValue below reopens the same Default key through CreateSubKey.
                        ' One failure anywhere in this block skips every value after it.
                        serverDefaultKey.SetValue("docaccesslevelfilter", "200")
                        serverDefaultRoot = Microsoft.Win32.Registry.LocalMachine
                        serverDefaultKey = serverDefaultRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Default")
                        serverDefaultKey.SetValue("OCRAlwaysLoaded", "1")
                        serverDefaultRoot = Microsoft.Win32.Registry.LocalMachine
                        serverDefaultKey = serverDefaultRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Default")
                        serverDefaultKey.SetValue("OCRDefer", "1")
                        serverDefaultRoot = Microsoft.Win32.Registry.LocalMachine
                        serverDefaultKey = serverDefaultRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Default")
                        serverDefaultKey.SetValue("OCRLog", "1")
                        serverDefaultRoot = Microsoft.Win32.Registry.LocalMachine
                        serverDefaultKey = serverDefaultRoot.CreateSubKey("SOFTWARE\ElviRa\DbCapture Server\Default")
                        serverDefaultKey.SetValue("ProcessorLog", "1")
                    Catch ex As Exception

                    End Try
                    Me.ToolStripToolStripProgressBar1.Value = 80
                    Me.Update()
                    'Begin automatic registration of PDF Template
                    Try
                        ' Runs the communications executable once with -debug 31450@any
                        ' -queueupdate, hidden and not waited on.
                        Dim pintheappath As String = main.serverlocation.Text & "\DbCapture Communications Server\DbCapComms.exe"
                        Dim pintheargs As String = "-debug 31450@any -queueupdate"
                        Dim pintheapst As New ProcessStartInfo()
                        pintheapst.FileName = pintheappath
                        pintheapst.Arguments = pintheargs
                        pintheapst.WindowStyle = ProcessWindowStyle.Hidden
                        ' Process.Start returns at once. The four-second sleep below is the only
                        ' time this run gets before killprocess is called with its name.
                        Process.Start(pintheapst)

                    Catch ex As Exception

                    End Try
                    'wait a little for the register service to kick in
                    Thread.Sleep(4000)

                    Try
                        ' This runs before the DbCapComms service is started below, so the debug
                        ' run is asked to end before the service starts.
                        killprocess("DbCapComms")
                    Catch ex As Exception

                    End Try
                    Thread.Sleep(1000)
                    'automatically create PDF Dirs
                    Try
                        ' CreateDirectory makes parents, so the PDF root is created by the first
                        ' call anyway. Each of the four subfolders gets one import batch, one tag
                        ' file and one watcher entry.
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text & "\PDF")
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text & "\PDF\POP_INVOICE")
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text & "\PDF\POP_CREDIT")
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text & "\PDF\DIRECT_INVOICE")
                        My.Computer.FileSystem.CreateDirectory(importfolder.Text & "\PDF\DIRECT_CREDIT")
                    Catch ex As Exception

                    End Try
                    'import pop invoice bat file
                    Dim myline5(17), mystring4 As String
                    Dim counter4 As Integer
                    Try
                        ' Generates the POP invoice import batch. It refreshes the date line in
                        ' the folder's tag file, then deposits the PDF given as %1 through the
                        ' utility, passing that tag file.
                        mystring4 = main.serverlocation.Text & "\DbCapture\PDFIMPORT_POP_INVOICE.bat"
                        myline5(0) = "@echo off"
                        myline5(1) = "setlocal"
                        myline5(2) = "set PDF_path=" & importfolder.Text & "\PDF\POP_INVOICE\"
                        myline5(3) = "set DBCU_path=" & main.serverlocation.Text & "\DbCapture Util\"
                        myline5(4) = ""
                        ' find /v copies every tag line without ARCH_DATE into test.tag, and echo
                        ' appends ARCH_DATE with today's %date%. del and rename then restore the
                        ' INVOICEPDF.tag name, so each import leaves one ARCH_DATE line, at the
                        ' end.
                        myline5(5) = "find /v ""ARCH_DATE"" <%PDF_path%INVOICEPDF.tag> %PDF_path%test.tag"
                        myline5(6) = "echo ARCH_DATE:%date% >> %PDF_path%test.tag"
                        myline5(7) = "del %PDF_path%INVOICEPDF.tag"
                        myline5(8) = "rename %PDF_path%test.tag INVOICEPDF.tag"
                        myline5(9) = ""
                        ' The deposit target is the machine running this installer, on port 31450,
                        ' the port the communications service was installed with above.
                        myline5(10) = "set DbC_server=" & System.Environment.MachineName
                        myline5(11) = "set DbC_port=" & "31450"
                        myline5(12) = "set DbC_user=" & "administrator"
                        myline5(13) = "set DbC_pass=" & "administrator"
                        ' The profile name matches the one .DBCP file kept by the deletes above.
                        ' For other combo text, element 14 stays Nothing and WriteLine writes an
                        ' empty line.
                        If language.languagecb.Text = "English" Then
                            Dim langstring As String
                            langstring = "ENG_DbCapture.DBCP"
                            myline5(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Français" Then
                            Dim langstring As String
                            langstring = "FRA_DbCapture.DBCP"
                            myline5(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Español" Then
                            Dim langstring As String
                            langstring = "SPA_DbCapture.DBCP"
                            myline5(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Português" Then
                            Dim langstring As String
                            langstring = "POR_DbCapture.DBCP"
                            myline5(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            Dim langstring As String
                            langstring = "GER_DbCapture.DBCP"
                            myline5(14) = "set DbC_dbcp=" & langstring
                        End If
                        ' A fixed .dbcs name is used for every language and every folder.
                        myline5(15) = "set DbC_dbcs=" & "DbCapture1.dbcs"
                        myline5(16) = "cd /d %dbcu_path%"
                        ' cmd variable names ignore case, so %dbcu_path% reads DBCU_path. %1 is
                        ' the PDF path that the watcher passes to the batch.
                        myline5(17) = "DbCapUtil.exe" & " DEPOSIT -s %DbC_server% -o %DbC_port% -u %DbC_user% -p %DbC_pass% -dbcp %DbC_dbcp% -dbcs %DbC_dbcs% -y PDF -doc %1 -t %PDF_path%INVOICEPDF.tag"
                        Dim mywriter5 As New IO.StreamWriter(mystring4)
                        ' The bound 17 matches the 18 slots declared as myline5(17); a failure in
                        ' this Try skips the whole batch, and the import for that folder has
                        ' nothing to run.
                        For counter4 = 0 To 17
                            mywriter5.WriteLine(myline5(counter4))
                        Next
                        mywriter5.Close()
                    Catch ex As Exception

                    End Try
                    Try
                        ' Now.Date drops the time. This first ARCH_DATE line is replaced by the
                        ' batch on every import.
                        Dim pdftodaydate As DateTime : pdftodaydate = DateTime.Now.Date
                        Dim tagfileString As String
                        tagfileString = importfolder.Text & "\PDF\POP_INVOICE\INVOICEPDF.tag"
                        Dim tagWriter As StreamWriter
                        Dim tagLines(3) As String
                        tagLines(0) = "ARCH_USER:administrator"
                        ' In this custom format the slash is the current culture's date separator,
                        ' so the file can show another separator on some locales; day and month
                        ' are always two digits.
                        tagLines(1) = "ARCH_DATE:" & pdftodaydate.ToString("dd/MM/yy")
                        tagLines(2) = "V1_INVOICE_TYPE:POP"
                        If language.languagecb.Text = "English" Then
                            tagLines(3) = "TRANSACTION_TYPE:INVOICE"
                        ElseIf language.languagecb.Text = "Français" Then
                            tagLines(3) = "TRANSACTION_TYPE:FACTURE"
                        ElseIf language.languagecb.Text = "Español" Then
                            tagLines(3) = "TRANSACTION_TYPE:FACTURA"
                        ElseIf language.languagecb.Text = "Português" Then
                            tagLines(3) = "TRANSACTION_TYPE:FATURA"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            tagLines(3) = "TRANSACTION_TYPE:RECHNUNG"
                        End If
                        ' Opened in append mode, so rerunning the install adds four more lines to
                        ' an existing tag file instead of replacing it.
                        tagWriter = New StreamWriter(tagfileString, True)
                        For lineIndex = 0 To 3
                            tagWriter.WriteLine(tagLines(lineIndex))
                        Next
                        tagWriter.Close()
                    Catch ex As Exception

                    End Try
                    ' Same 18-line layout as the POP invoice batch, pointed at POP_CREDIT. The tag
                    ' file is named INVOICEPDF.tag in every folder.
                    Dim myline02(17), mystring02 As String
                    Dim counter02 As Integer
                    Try
                        mystring02 = main.serverlocation.Text & "\DbCapture\PDFIMPORT_POP_CREDIT.bat"
                        myline02(0) = "@echo off"
                        myline02(1) = "setlocal"
                        myline02(2) = "set PDF_path=" & importfolder.Text & "\PDF\POP_CREDIT\"
                        myline02(3) = "set DBCU_path=" & main.serverlocation.Text & "\DbCapture Util\"
                        myline02(4) = ""
                        myline02(5) = "find /v ""ARCH_DATE"" <%PDF_path%INVOICEPDF.tag> %PDF_path%test.tag"
                        myline02(6) = "echo ARCH_DATE:%date% >> %PDF_path%test.tag"
                        myline02(7) = "del %PDF_path%INVOICEPDF.tag"
                        myline02(8) = "rename %PDF_path%test.tag INVOICEPDF.tag"
                        myline02(9) = ""
                        myline02(10) = "set DbC_server=" & System.Environment.MachineName
                        myline02(11) = "set DbC_port=" & "31450"
                        myline02(12) = "set DbC_user=" & "administrator"
                        myline02(13) = "set DbC_pass=" & "administrator"
                        If language.languagecb.Text = "English" Then
                            Dim langstring As String
                            langstring = "ENG_DbCapture.DBCP"
                            myline02(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Français" Then
                            Dim langstring As String
                            langstring = "FRA_DbCapture.DBCP"
                            myline02(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Español" Then
                            Dim langstring As String
                            langstring = "SPA_DbCapture.DBCP"
                            myline02(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Português" Then
                            Dim langstring As String
                            langstring = "POR_DbCapture.DBCP"
                            myline02(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            Dim langstring As String
                            langstring = "GER_DbCapture.DBCP"
                            myline02(14) = "set DbC_dbcp=" & langstring
                        End If
                        myline02(15) = "set DbC_dbcs=" & "DbCapture1.dbcs"
                        myline02(16) = "cd /d %dbcu_path%"
                        myline02(17) = "DbCapUtil.exe" & " DEPOSIT -s %DbC_server% -o %DbC_port% -u %DbC_user% -p %DbC_pass% -dbcp %DbC_dbcp% -dbcs %DbC_dbcs% -y PDF -doc %1 -t %PDF_path%INVOICEPDF.tag"
                        Dim mywriter02 As New IO.StreamWriter(mystring02)
                        For counter02 = 0 To 17
                            mywriter02.WriteLine(myline02(counter02))
                        Next
                        mywriter02.Close()
                    Catch ex As Exception

                    End Try
                    ' Credit tags differ from invoice tags only in the transaction word, which is
                    ' CREDIT for both English and French.
                    Try
                        Dim pdftodaydate As DateTime : pdftodaydate = DateTime.Now.Date
                        Dim tagfileString As String
                        tagfileString = importfolder.Text & "\PDF\POP_CREDIT\INVOICEPDF.tag"
                        Dim tagWriter As StreamWriter
                        Dim tagLines(3) As String
                        tagLines(0) = "ARCH_USER:administrator"
                        tagLines(1) = "ARCH_DATE:" & pdftodaydate.ToString("dd/MM/yy")
                        tagLines(2) = "V1_INVOICE_TYPE:POP"
                        If language.languagecb.Text = "English" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDIT"
                        ElseIf language.languagecb.Text = "Français" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDIT"
                        ElseIf language.languagecb.Text = "Español" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDITO"
                        ElseIf language.languagecb.Text = "Português" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDITO"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            tagLines(3) = "TRANSACTION_TYPE:KREDIT"
                        End If
                        tagWriter = New StreamWriter(tagfileString, True)
                        For lineIndex = 0 To 3
                            tagWriter.WriteLine(tagLines(lineIndex))
                        Next
                        tagWriter.Close()
                    Catch ex As Exception

                    End Try
                    ' Direct invoice batch, identical apart from the DIRECT_INVOICE folder in
                    ' PDF_path and in the output file name.
                    Dim myline03(17), mystring03 As String
                    Dim counter03 As Integer
                    Try
                        mystring03 = main.serverlocation.Text & "\DbCapture\PDFIMPORT_DIRECT_INVOICE.bat"
                        myline03(0) = "@echo off"
                        myline03(1) = "setlocal"
                        myline03(2) = "set PDF_path=" & importfolder.Text & "\PDF\DIRECT_INVOICE\"
                        myline03(3) = "set DBCU_path=" & main.serverlocation.Text & "\DbCapture Util\"
                        myline03(4) = ""
                        myline03(5) = "find /v ""ARCH_DATE"" <%PDF_path%INVOICEPDF.tag> %PDF_path%test.tag"
                        myline03(6) = "echo ARCH_DATE:%date% >> %PDF_path%test.tag"
                        myline03(7) = "del %PDF_path%INVOICEPDF.tag"
                        myline03(8) = "rename %PDF_path%test.tag INVOICEPDF.tag"
                        myline03(9) = ""
                        myline03(10) = "set DbC_server=" & System.Environment.MachineName
                        myline03(11) = "set DbC_port=" & "31450"
                        myline03(12) = "set DbC_user=" & "administrator"
                        myline03(13) = "set DbC_pass=" & "administrator"
                        If language.languagecb.Text = "English" Then
                            Dim langstring As String
                            langstring = "ENG_DbCapture.DBCP"
                            myline03(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Français" Then
                            Dim langstring As String
                            langstring = "FRA_DbCapture.DBCP"
                            myline03(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Español" Then
                            Dim langstring As String
                            langstring = "SPA_DbCapture.DBCP"
                            myline03(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Português" Then
                            Dim langstring As String
                            langstring = "POR_DbCapture.DBCP"
                            myline03(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            Dim langstring As String
                            langstring = "GER_DbCapture.DBCP"
                            myline03(14) = "set DbC_dbcp=" & langstring
                        End If
                        myline03(15) = "set DbC_dbcs=" & "DbCapture1.dbcs"
                        myline03(16) = "cd /d %dbcu_path%"
                        myline03(17) = "DbCapUtil.exe" & " DEPOSIT -s %DbC_server% -o %DbC_port% -u %DbC_user% -p %DbC_pass% -dbcp %DbC_dbcp% -dbcs %DbC_dbcs% -y PDF -doc %1 -t %PDF_path%INVOICEPDF.tag"
                        Dim mywriter03A As New IO.StreamWriter(mystring03)
                        For counter03 = 0 To 17
                            mywriter03A.WriteLine(myline03(counter03))
                        Next
                        mywriter03A.Close()
                    Catch ex As Exception

                    End Try
                    ' Direct tags set V1_INVOICE_TYPE to DIRECT and reuse the invoice transaction
                    ' words of the POP tag.
                    Try
                        Dim pdftodaydate As DateTime : pdftodaydate = DateTime.Now.Date
                        Dim tagfileString As String
                        tagfileString = importfolder.Text & "\PDF\DIRECT_INVOICE\INVOICEPDF.tag"
                        Dim tagWriter As StreamWriter
                        Dim tagLines(3) As String
                        tagLines(0) = "ARCH_USER:administrator"
                        tagLines(1) = "ARCH_DATE:" & pdftodaydate.ToString("dd/MM/yy")
                        tagLines(2) = "V1_INVOICE_TYPE:DIRECT"
                        If language.languagecb.Text = "English" Then
                            tagLines(3) = "TRANSACTION_TYPE:INVOICE"
                        ElseIf language.languagecb.Text = "Français" Then
                            tagLines(3) = "TRANSACTION_TYPE:FACTURE"
                        ElseIf language.languagecb.Text = "Español" Then
                            tagLines(3) = "TRANSACTION_TYPE:FACTURA"
                        ElseIf language.languagecb.Text = "Português" Then
                            tagLines(3) = "TRANSACTION_TYPE:FATURA"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            tagLines(3) = "TRANSACTION_TYPE:RECHNUNG"
                        End If
                        tagWriter = New StreamWriter(tagfileString, True)
                        For lineIndex = 0 To 3
                            tagWriter.WriteLine(tagLines(lineIndex))
                        Next
                        tagWriter.Close()
                    Catch ex As Exception

                    End Try
                    ' The last of the four batches, for DIRECT_CREDIT; the watcher ini below lists
                    ' all four in the same order.
                    Dim myline04(17), mystring04 As String
                    Dim counter04 As Integer
                    Try
                        mystring04 = main.serverlocation.Text & "\DbCapture\PDFIMPORT_DIRECT_CREDIT.bat"
                        myline04(0) = "@echo off"
                        myline04(1) = "setlocal"
                        myline04(2) = "set PDF_path=" & importfolder.Text & "\PDF\DIRECT_CREDIT\"
                        myline04(3) = "set DBCU_path=" & main.serverlocation.Text & "\DbCapture Util\"
                        myline04(4) = ""
                        myline04(5) = "find /v ""ARCH_DATE"" <%PDF_path%INVOICEPDF.tag> %PDF_path%test.tag"
                        myline04(6) = "echo ARCH_DATE:%date% >> %PDF_path%test.tag"
                        myline04(7) = "del %PDF_path%INVOICEPDF.tag"
                        myline04(8) = "rename %PDF_path%test.tag INVOICEPDF.tag"
                        myline04(9) = ""
                        myline04(10) = "set DbC_server=" & System.Environment.MachineName
                        myline04(11) = "set DbC_port=" & "31450"
                        myline04(12) = "set DbC_user=" & "administrator"
                        myline04(13) = "set DbC_pass=" & "administrator"
                        If language.languagecb.Text = "English" Then
                            Dim langstring As String
                            langstring = "ENG_DbCapture.DBCP"
                            myline04(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Français" Then
                            Dim langstring As String
                            langstring = "FRA_DbCapture.DBCP"
                            myline04(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Español" Then
                            Dim langstring As String
                            langstring = "SPA_DbCapture.DBCP"
                            myline04(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Português" Then
                            Dim langstring As String
                            langstring = "POR_DbCapture.DBCP"
                            myline04(14) = "set DbC_dbcp=" & langstring
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            Dim langstring As String
                            langstring = "GER_DbCapture.DBCP"
                            myline04(14) = "set DbC_dbcp=" & langstring
                        End If
                        myline04(15) = "set DbC_dbcs=" & "DbCapture1.dbcs"
                        myline04(16) = "cd /d %dbcu_path%"
                        myline04(17) = "DbCapUtil.exe" & " DEPOSIT -s %DbC_server% -o %DbC_port% -u %DbC_user% -p %DbC_pass% -dbcp %DbC_dbcp% -dbcs %DbC_dbcs% -y PDF -doc %1 -t %PDF_path%INVOICEPDF.tag"
                        Dim mywriter04 As New IO.StreamWriter(mystring04)
                        For counter04 = 0 To 17
                            mywriter04.WriteLine(myline04(counter04))
                        Next
                        mywriter04.Close()
                    Catch ex As Exception

                    End Try
                    ' Last tag file: DIRECT type with the credit words.
                    Try
                        Dim pdftodaydate As DateTime : pdftodaydate = DateTime.Now.Date
                        Dim tagfileString As String
                        tagfileString = importfolder.Text & "\PDF\DIRECT_CREDIT\INVOICEPDF.tag"
                        Dim tagWriter As StreamWriter
                        Dim tagLines(3) As String
                        tagLines(0) = "ARCH_USER:administrator"
                        tagLines(1) = "ARCH_DATE:" & pdftodaydate.ToString("dd/MM/yy")
                        tagLines(2) = "V1_INVOICE_TYPE:DIRECT"
                        If language.languagecb.Text = "English" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDIT"
                        ElseIf language.languagecb.Text = "Français" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDIT"
                        ElseIf language.languagecb.Text = "Español" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDITO"
                        ElseIf language.languagecb.Text = "Português" Then
                            tagLines(3) = "TRANSACTION_TYPE:CREDITO"
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            tagLines(3) = "TRANSACTION_TYPE:KREDIT"
                        End If
                        tagWriter = New StreamWriter(tagfileString, True)
                        For lineIndex = 0 To 3
                            tagWriter.WriteLine(tagLines(lineIndex))
                        Next
                        tagWriter.Close()
                    Catch ex As Exception

                    End Try
                    'create the ini file and install the service which watches this ini file in the windows directory
                    Dim systemdrive As String = System.Environment.GetEnvironmentVariable("SystemRoot")
                    Dim myline0A(), mystring0A As String
                    Dim counter0A As Integer
                    ' The watcher ini goes into the Windows folder read from SystemRoot; the same
                    ' path is passed to the watcher's -install below.
                    mystring0A = systemdrive & "\dbcapturepdffilewatcher.ini"
                    ' 22 entries: a [dbcheck] header, debug-mode, then five keys for each of cmd1
                    ' to cmd4. Each maps a *.pdf mask in one import subfolder to its batch with %1
                    ' as the file, and uses the polling value from this form as the wait time.
                    myline0A = New String() {"[dbcheck]", "debug-mode=0", "cmd1-name=" & importfolder.Text & "\PDF\POP_INVOICE\*.pdf", "cmd1-cmd=" & main.serverlocation.Text & "\DbCapture\PDFIMPORT_POP_INVOICE.bat " & Quote("%1"), "cmd1-Delete-file=1", "cmd1-wait-finish=1", "cmd1-wait-time=" & pdfpollingtb.Text & "", "cmd2-name=" & importfolder.Text & "\PDF\POP_CREDIT\*.pdf", "cmd2-cmd=" & main.serverlocation.Text & "\DbCapture\PDFIMPORT_POP_CREDIT.bat " & Quote("%1"), "cmd2-Delete-file=2", "cmd2-wait-finish=2", "cmd2-wait-time=" & pdfpollingtb.Text & "", "cmd3-name=" & importfolder.Text & "\PDF\DIRECT_INVOICE\*.pdf", "cmd3-cmd=" & main.serverlocation.Text & "\DbCapture\PDFIMPORT_DIRECT_INVOICE.bat " & Quote("%1"), "cmd3-Delete-file=3", "cmd3-wait-finish=3", "cmd3-wait-time=" & pdfpollingtb.Text & "", "cmd4-name=" & importfolder.Text & "\PDF\DIRECT_CREDIT\*.pdf", "cmd4-cmd=" & main.serverlocation.Text & "\DbCapture\PDFIMPORT_DIRECT_CREDIT.bat " & Quote("%1"), "cmd4-Delete-file=4", "cmd4-wait-finish=4", "cmd4-wait-time=" & pdfpollingtb.Text & ""}
                    ' Opened with append, so a second install adds another [dbcheck] block to an
                    ' existing ini. The writer is outside any inner Try, so a failure here reaches
                    ' the outer catch.
                    Dim mywriter0A As New IO.StreamWriter(mystring0A, True)
                    ' The bound 21 must equal the entry count minus one; adding a key means
                    ' raising it.
                    For counter0A = 0 To 21
                        mywriter0A.WriteLine(myline0A(counter0A))
                    Next
                    mywriter0A.Close()
                    Try
                        ' Copied with overwrite into the capture folder, because the batch below
                        ' runs the watcher by bare name from there.
                        My.Computer.FileSystem.CopyFile(x3InstallFolder & "\DbCapture\DbCaptureFileWatcher\DbCapturePDFFileWatcher.exe", main.serverlocation.Text & "\DbCapture\DbCapturePDFFileWatcher.exe", True)
                    Catch ex As Exception
                    End Try
                    Try
                        Dim mystring05, myline05(2) As String
                        Dim counter05 As Integer
                        mystring05 = main.serverlocation.Text & "\DbCapture\dbcapinstallpdfwatcher.bat"
                        ' A three-line batch installs the watcher as a service, passing a display
                        ' name and the ini path as arguments.
                        myline05 = New String() {"cd\", "cd /d " & main.serverlocation.Text & "\DbCapture", "start /WAIT DbCapturePDFFileWatcher.exe -install ""DbCapture: PDF File Watcher"" " & systemdrive & "\dbcapturepdffilewatcher.ini"}
                        Dim mywriter05 As New IO.StreamWriter(mystring05)
                        For counter05 = 0 To 2
                            mywriter05.WriteLine(myline05(counter05))
                        Next
                        mywriter05.Close()

                        Try
                            ' Waited on, so the watcher service exists before its description is
                            ' written and before its Start call below.
                            Shell("cmd /c " & Quote(main.serverlocation.Text & "\DbCapture\dbcapinstallpdfwatcher.bat"), AppWinStyle.MinimizedNoFocus, True)
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception

                    End Try
                    Dim pdfWatcherRoot As Microsoft.Win32.RegistryKey
                    Dim pdfWatcherServiceKey As Microsoft.Win32.RegistryKey
                    pdfWatcherRoot = Microsoft.Win32.Registry.LocalMachine
                    ' This registry write sits outside any Try; a failure here also goes to the
                    ' outer catch and skips the service starts.
                    pdfWatcherServiceKey = pdfWatcherRoot.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbCapturePDFFileWatcher")
                    pdfWatcherServiceKey.SetValue("description", "Periodically polls the " & importfolder.Text & " directory for PDF files that meet the requirements of the integration. When found they are processed and added to the DbCapture system.")

                    Thread.Sleep(1000)
                    Try
                        ' The two install batches are removed after use. The four import batches
                        ' stay because the watcher ini points at them.
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\dbcapinstall.bat")
                        My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\DbCapture\dbcapinstallpdfwatcher.bat")


                    Catch ex As Exception

                    End Try
                    Thread.Sleep(1000)
                    Try
                        ' dbcapture.key from templic is copied with overwrite into the capture,
                        ' background and communications folders before any service starts. One
                        ' failed copy skips the ones after it.
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\templic\dbcapture.key", main.serverlocation.Text & "\DbCapture\dbcapture.key", True)
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\templic\dbcapture.key", main.serverlocation.Text & "\DbCapBackground\dbcapture.key", True)
                        My.Computer.FileSystem.CopyFile(main.serverlocation.Text & "\templic\dbcapture.key", main.serverlocation.Text & "\DbCapture Communications Server\dbcapture.key", True)
                    Catch ex As Exception

                    End Try
                    'create a service controller class
                    Try
                        ' Five services start in a fixed order, each waited on for up to ten
                        ' seconds. Start throws for an unknown service or one that fails to start,
                        ' and WaitForStatus throws on timeout; all five share one Try, so the
                        ' first failure leaves the later ones unstarted.
                        Dim myservicecontroller As New ServiceProcess.ServiceController
                        myservicecontroller.ServiceName = "DbCSCaptureServer"
                        ' TimeSpan(0, 0, 10) is hours, minutes, seconds: a ten-second limit.
                        Dim myservicestring As New TimeSpan(0, 0, 10)
                        myservicecontroller.Start()
                        myservicecontroller.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, myservicestring)
                        Me.Update()
                        Me.ToolStripToolStripProgressBar1.Value = 83
                        Me.Update()

                        ' The communications service starts second, after the debug run above was
                        ' stopped.
                        Dim myservicecontroller2 As New ServiceProcess.ServiceController
                        myservicecontroller2.ServiceName = "DbCapComms"
                        Dim myservicestring2 As New TimeSpan(0, 0, 10)
                        myservicecontroller2.Start()
                        myservicecontroller2.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, myservicestring2)
                        Me.Update()
                        Me.ToolStripToolStripProgressBar1.Value = 86
                        Me.Update()

                        Dim myservicecontroller3 As New ServiceProcess.ServiceController
                        myservicecontroller3.ServiceName = "DbCSCaptureServerExport"
                        Dim myservicestring3 As New TimeSpan(0, 0, 10)
                        myservicecontroller3.Start()
                        myservicecontroller3.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, myservicestring3)
                        Me.Update()
                        Me.ToolStripToolStripProgressBar1.Value = 89
                        Me.Update()

                        Dim myservicecontroller4 As New ServiceProcess.ServiceController
                        myservicecontroller4.ServiceName = "DbCSCaptureServerUnpack"
                        Dim myservicestring4 As New TimeSpan(0, 0, 10)
                        myservicecontroller4.Start()
                        myservicecontroller4.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, myservicestring4)
                        Me.Update()
                        Me.ToolStripToolStripProgressBar1.Value = 92
                        Me.Update()

                        ' The watcher starts last, after the ini, batches and import folders it
                        ' reads are all in place; the bar is not advanced after it.
                        Dim myservicecontroller5 As New ServiceProcess.ServiceController
                        myservicecontroller5.ServiceName = "DbCapturePDFFileWatcher"
                        Dim myservicestring5 As New TimeSpan(0, 0, 10)
                        myservicecontroller5.Start()
                        myservicecontroller5.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, myservicestring5)
                        Me.Update()


                    Catch ex As Exception

                    End Try
                    ' Reached even when a service failed to start, because that Try swallowed the
                    ' error. The install button stays disabled while close and procexp are
                    ' re-enabled.
                    maintabcontrol.Enabled = True
                    ocrclosebutton.Enabled = True
                    ocrinstallbutton.Enabled = False
                    procexp.Enabled = True
                    Dim ocrConfigRoot, ocrConfigKey As Microsoft.Win32.RegistryKey
                    ocrConfigRoot = Microsoft.Win32.Registry.CurrentUser
                    ocrConfigKey = ocrConfigRoot.CreateSubKey("Software\ElviRa\X3Integration")
                    ' OCRServerConfig 1 is written to the current user's integration key on this
                    ' path, even if steps in swallowed Try blocks failed.
                    ocrConfigKey.SetValue("OCRServerConfig", "1")
                    Dim ocrinstallcompletestring As String
                    If language.languagecb.Text = "English" Then
                        ocrinstallcompletestring = "Operation complete."
                    ElseIf language.languagecb.Text = "Français" Then
                        ocrinstallcompletestring = "Opération terminée."
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        ocrinstallcompletestring = "Vorgang abzuschließen."
                    ElseIf language.languagecb.Text = "Español" Then
                        ocrinstallcompletestring = "Operación completada."
                    ElseIf language.languagecb.Text = "Português" Then
                        ocrinstallcompletestring = "Operação completa."
                    End If
                    ToolStripStatusLabel1.Text = ocrinstallcompletestring
                    ' 100 is set here whether or not every service started.
                    Me.ToolStripToolStripProgressBar1.Value = 100
                    Me.Update()
                    Thread.Sleep(1000)
                    Dim exQuery00 As Boolean
                    ' The licence prompt is offered only when the engine's bin folder exists,
                    ' which requires the engine setup above to have created it.
                    exQuery00 = My.Computer.FileSystem.DirectoryExists(main.serverlocation.Text & "\DbCapture\ABBYY\bin")
                    If exQuery00 = True Then
                        'start selection messagebox
                        Dim msg03 As MsgBoxResult
                        Dim cap003, msg003, licerror, licnote As String
                        If language.languagecb.Text = "English" Then
                            msg003 = "Do you wish to now run the ABBYY License Manager?"
                            cap003 = "Recommended"
                            licerror = "ERROR: Cannot find LicenseManager.exe."
                            licnote = "NOTE: You cannot use PIA without a valid ABBYY License."
                        ElseIf language.languagecb.Text = "Français" Then
                            msg003 = "Voulez-vous exécuter le gestionnaire de licence ABBYY?"
                            cap003 = "Recommandé"
                            licerror = "ERREUR: Impossible de trouver le fichier LicenceManager.exe."
                            licnote = "NOTE: Il est impossible d’utiliser la PIA sans une licence ABBYY valide."
                        ElseIf language.languagecb.Text = "Español" Then
                            msg003 = "¿Desea ejecutar ahora el Administrador de licencias de ABBYY?"
                            cap003 = "Recomendado"
                            licerror = "ERROR: No puede encontrar LicenseManager.exe."
                            licnote = "NOTA: No puede utilizar PIA sin licencia ABBYY válida."
                        ElseIf language.languagecb.Text = "Português" Then
                            msg003 = "Você deseja agora executar o Gerenciador de Licença ABBYY?"
                            cap003 = "Recomendado"
                            licerror = "Erro: Não foi possível encontrar LicenseManager.exe."
                            licnote = "NOTA: Você não pode usar PIA sem licença ABBYY válido."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            msg003 = "Wollen Sie nun das ABBYY License Manager?"
                            cap003 = "Empfohlen"
                            licerror = "FEHLER: Kann nicht finden LicenseManager.exe"
                            licnote = "Hinweis: Sie können nicht PIA ohne gültige Lizenz ABBYY."
                        End If

                        ' Chr(13) appends a carriage return to the text. Yes launches the manager,
                        ' No shows the note, and closing the box returns neither, so nothing
                        ' happens.
                        msg03 = MsgBox(msg003 & Chr(13), MsgBoxStyle.YesNo + MsgBoxStyle.Question, cap003)
                        If msg03 = MsgBoxResult.Yes Then
                            Try
                                Me.Update()
                                ' Started without waiting (Wait False), so the handler finishes
                                ' while the manager stays open. If the file is missing, Shell
                                ' throws and the status strip shows the error text.
                                Shell(Quote(main.serverlocation.Text & "\DbCapture\ABBYY\bin\LicenseManager.exe"), AppWinStyle.NormalFocus, False)

                            Catch ex As Exception
                                ToolStripStatusLabel1.Text = licerror
                                Me.Update()
                            End Try

                        ElseIf msg03 = MsgBoxResult.No Then
                            MsgBox(licnote & Chr(13))
                            Me.Update()
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Catches failures from steps outside inner Try blocks. It shows and displays the
                ' message, resets the bar and re-enables install and procexp, then falls through
                ' to the end label, which re-enables close.
                MsgBox(ex.Message)
                ocrinstallbutton.Enabled = True
                procexp.Enabled = True
                ToolStripStatusLabel1.Text = ex.Message
                Me.ToolStripToolStripProgressBar1.Value = 0
                Me.Update()
            End Try

        Else
            ' The framework-missing branch only informs the user; no install step runs.
            Dim requires3 As String
            If language.languagecb.Text = "English" Then
                requires3 = "ERROR: Microsoft.NET Framework 3.5 SP1 has not been detected on this system and is a requirement for PIA." & vbCr & vbCr & "Please close the installer, visit the Windows update website, install .NET 3.5 SP1 then re-try to install PIA."
                MsgBox(requires3)
                ' The install button is disabled, leaving close, re-enabled at the end label, as
                ' the only action.
                ocrinstallbutton.Enabled = False
                Me.Update()
            ElseIf language.languagecb.Text = "Français" Then
                requires3 = "ERREUR: Microsoft .NET Framework 3.5 SP1 n'a pas été détecté sur ce système et est une condition nécessaire à l'utilisation de la PIA." & vbCr & vbCr & "Merci de fermer l'installateur, de vous rendre sur le site de mises à jour Windows et d'installer le framework .NET 3.5 SP1. Vous pourrez ensuite installer le module de PIA."
                MsgBox(requires3)
                ocrinstallbutton.Enabled = False
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                requires3 = "ERROR: Microsoft.NET Framework 3.5 SP1 no se ha detectado en este sistema y es un requisito para el PIA." & vbCr & vbCr & "Por favor, cierre la instalación, visite el sitio Web de actualización de Windows, instalar. NET 3.5 SP1 y vuelva a intentar instalar PIA."
                MsgBox(requires3)
                ocrinstallbutton.Enabled = False
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                requires3 = "ERRO: Microsoft.NET Framework 3.5 SP1 não foi detectado neste sistema e é uma exigência para PIA." & vbCr & vbCr & "Por favor, feche o instalador, visite o site de atualização do Windows, instalar. NET 3.5 SP1, em seguida, voltar a tentar instalar o PIA."
                MsgBox(requires3)
                ocrinstallbutton.Enabled = False
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                requires3 = "FEHLER: Microsoft.NET Framework 3.5 SP1 ist auf diesem System nicht erkannt und ist eine Voraussetzung für PIA." & vbCr & vbCr & "Bitte schließen Sie das Installationsprogramm finden Sie auf der Windows-Update-Website zu installieren. NET 3.5 SP1 dann erneut versuchen, PIA installieren."
                MsgBox(requires3)
                ocrinstallbutton.Enabled = False
                Me.Update()
            End If

        End If
' Every path reaches this label: the skip jump, the framework branch, the msiexec abort, success
' and the outer catch. Each of them ends with close enabled.
DoNotInstallY11:
        ocrclosebutton.Enabled = True
        Me.Update()
    End Sub
End Class
