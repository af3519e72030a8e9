' Runs the client-side part of the installer from one button handler on the install form. It reads
' the package source folder from the current user's registry and takes the target folder, OS text
' and server folder from the main form. It takes the message language from the language form and
' the server name from appsserver. Control runs from a check for leftover msiexec processes,
' through shared server settings and the documentation and viewer packages, to one block per
' TreeView node in a fixed order. It ends by unlocking the form and reporting.
Imports System.Management
Imports System.Net.Mail
Imports System.Threading
Imports System.Security.Permissions
Imports System.ServiceProcess
Imports System.Data.sqlclient
Imports System.IO
Imports Microsoft.Win32
Imports System.IO.Directory
Imports System.IO.Path
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Environment
Imports SkinSoft.VisualStyler

Partial Public Class install
    Inherits System.Windows.Forms.Form


    'Client Section

    Private Sub Button18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles clientconfiginstallbutton.Click
        'Check for existing clients
        Dim clientfolder As Boolean
        ' Installs every client ticked in TreeView1 one after another on the UI thread and points
        ' each one at the server typed in appsserver. Each package sits in its own Try, so a
        ' failure in one (missing node, registry access, msiexec) does not stop the next package.
        ' A failed registry write, msiexec call, folder or file copy keeps its error in
        ' clienterror, which is shown at the end instead of the success text; a missing node, a
        ' desktop shortcut or a log line that cannot be written is passed over. The progress bar steps through 5, 10, 15, 20, 25, 30 or 35, 50, 70,
        ' 80, 95 and 100; with only the mail node ticked it reads 5, 70, then 100.
        Dim clientsfound, stopmsg, installstopped, clienterror As String


        ' Only the DbLogin Admin Console folder under the client location is probed. That same
        ' folder is the install target further down, so its presence stands for any earlier client
        ' install. The notice only informs, and the run continues either way.
        clientfolder = My.Computer.FileSystem.DirectoryExists(main.clientlocation.Text + "\DbLogin Admin Console")
        If clientfolder = True Then
            ' Each user-facing text is picked by comparing the language form's combo text with
            ' five exact names. Any other text leaves the variable unassigned, so the message box
            ' shows an empty prompt rather than falling back to English.
            If language.languagecb.Text = "English" Then
                clientsfound = "One or more clients found on this PC. Those found will be updated." + vbCr
            ElseIf language.languagecb.Text = "Français" Then
                clientsfound = "Un ou plusieurs clients ont trouvé sur ce PC. Ceux qui sont reconnus seront mis à jour." + vbCr
            ElseIf language.languagecb.Text = "Deutsch" Then
                clientsfound = "Ein oder mehrere Clients auf diesem PC gefunden. Diejenigen gefunden werden aktualisiert." + vbCr
            ElseIf language.languagecb.Text = "Español" Then
                clientsfound = "Uno o más clientes se encuentra en este PC. Las personas declaradas se actualizarán." + vbCr
            ElseIf language.languagecb.Text = "Português" Then
                clientsfound = "Um ou mais clientes encontrado neste PC. Aqueles encontrados serão atualizados." + vbCr

            End If
            ' The message box is modal, so nothing below runs until the user dismisses the notice.
            MsgBox(clientsfound)
            ' Update repaints the form at once. The handler runs on the UI thread, so without
            ' these calls the status label and progress bar would not redraw until the whole
            ' handler returns.
            Update()
        End If

        Try

            ' Both process names are tried, each in its own Try so that a failure with the first
            ' still lets the second run. Each call is followed by a half-second pause before the
            ' process count below is taken.
            killprocess("msiexec.exe*32")
            System.Threading.Thread.Sleep(500)
        Catch ex As Exception
        End Try

        Try
            killprocess("msiexec.exe")
            System.Threading.Thread.Sleep(500)
        Catch ex As Exception
        End Try

        ' GetProcessesByName takes the name without the .exe extension and counts every process of
        ' that name on the machine. A single survivor is enough to abort the run before any
        ' registry value is written or any package is started.
        If System.Diagnostics.Process.GetProcessesByName("msiexec").Length > 0 Then

            If language.languagecb.Text = "English" Then
                stopmsg = "ERROR: Another installation process is running (MSIEXEC), this will prevent the Clients from installing. Please stop this process and retry the Client installation."
            ElseIf language.languagecb.Text = "Français" Then
                stopmsg = "ERREUR: Une autre installation est en cours d'exécution (MSIEXEC), cela empêchera le module OCR de l'installation. S'il vous plaît arrêter ce processus et relancez l'installation OCR."
            ElseIf language.languagecb.Text = "Deutsch" Then
                stopmsg = "FEHLER: Eine weitere Installation ist (MSIEXEC) läuft, wird diese von der Installation der Clients zu verhindern. Bitte beenden Sie diesen Vorgang und wiederholen Sie die Client-Installation."
            ElseIf language.languagecb.Text = "Español" Then
                stopmsg = "ERROR: Otro proceso de instalación se está ejecutando (MSIEXEC), esto evitará que los clientes instalen. Por favor, deja este proceso y vuelva a intentar la instalación del cliente."
            ElseIf language.languagecb.Text = "Português" Then
                stopmsg = "ERRO: Outro processo de instalação está em execução (MSIEXEC), isso vai evitar que os clientes instalem. Por favor, pare o processo e tente novamente a instalação do cliente."

            End If

            ' The error is shown before the form changes, so the user reads it while the install
            ' button is still disabled from the click.
            MsgBox(stopmsg)

            ' On this path procexpclients is made visible as well as enabled. The closing block of
            ' any run that passes this check re-enables it only when it is already visible, so it
            ' stays hidden until an abort like this one has happened.
            procexpclients.Visible = True
            procexpclients.Enabled = True
            Update()

            If language.languagecb.Text = "English" Then
                installstopped = "Operation Interrupted."
            ElseIf language.languagecb.Text = "Français" Then
                installstopped = "Opération interrompu."
            ElseIf language.languagecb.Text = "Deutsch" Then
                installstopped = "Betrieb unterbrochen."
            ElseIf language.languagecb.Text = "Español" Then
                installstopped = "Operación interrumpida."
            ElseIf language.languagecb.Text = "Português" Then
                installstopped = "Operação Interrompida."

            End If
            ' On abort only the two buttons need restoring, because the selection and input
            ' controls are disabled only on the install path below.
            clientconfiginstallbutton.Enabled = True
            clientconfigclosebutton.Enabled = True
            Update()

            ' The interruption text replaces the status label and the bar is reset to 0, so an
            ' abort never leaves a partial percentage showing.
            ToolStripStatusLabel1.Text = installstopped
            ToolStripToolStripProgressBar1.Value = 0
            Update()
        Else

            ' The inputs are locked for the run. The closing block re-enables the buttons,
            ' TreeView1 and clientcb, but not appsserver or mailsystemcb, so those two stay
            ' disabled after a run until something else enables them.
            TreeView1.Enabled = False
            clientconfiginstallbutton.Enabled = False
            clientconfigclosebutton.Enabled = False
            clientcb.Enabled = False
            clientcheckbutton.Enabled = False
            appsserver.Enabled = False
            mailsystemcb.Enabled = False
            procexpclients.Enabled = False
            Update()

            ' The status label takes its running text from the installingmessage control rather
            ' than a literal, and every package step below reuses that same text.
            ToolStripStatusLabel1.Text = installingmessage.Text
            ToolStripToolStripProgressBar1.Value = 5
            Update()


            ' dirx3install is the root of the package source, and every msi, the plugins folder
            ' and the documentation are found under it. For example, a stored value of D:\Setup
            ' gives D:\Setup\Clients\DbLoginAdminConsole.msi for the admin console.
            Dim dirx3install As String
            Dim x3keys As RegistryKey = Registry.CurrentUser
            Dim x3key As RegistryKey
            Dim x3 As String
            Dim dirkey As RegistryKey


            'Check existing x3key

            x3key = x3keys.CreateSubKey("Software\ElviRa\X3Integration")
            ' CreateSubKey opens the key and creates it when it is absent, so this read does not
            ' throw on a first run. GetValue returns Nothing for a missing value, and CStr turns
            ' that into a String.
            x3 = CStr(x3key.GetValue("X3Install"))
            dirx3install = x3

            'Create Registry Key for DbLogin connection to Server

            Try

                ' The server name and the fixed port 32000 go to the native path and to the
                ' Wow6432Node path under HKLM. A 32-bit reader redirected to Wow6432Node on 64-bit
                ' Windows therefore finds the same values. Writing HKLM needs administrative
                ' rights, and a refusal throws and skips every later write in this block.
                dirkey = Registry.LocalMachine
                x3key = dirkey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                x3key.SetValue("ServerName", appsserver.Text)
                dirkey = Registry.LocalMachine
                x3key = dirkey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                x3key.SetValue("ServerPort", "32000")
                dirkey = Registry.LocalMachine
                x3key = dirkey.CreateSubKey("SOFTWARE\Wow6432Node\ElviRa\DbLogin")
                x3key.SetValue("ServerName", appsserver.Text)
                dirkey = Registry.LocalMachine
                x3key = dirkey.CreateSubKey("SOFTWARE\Wow6432Node\ElviRa\DbLogin")
                x3key.SetValue("ServerPort", "32000")

            Catch ex As Exception
                ' Each Catch overwrites clienterror, so only the message of the last failing step
                ' survives to the end of the run.
                clienterror = ex.Message
            End Try

            'Create Registry Key for DbConsole connection to Server

            Try

                ' The console's server settings live under the current user with port 31417. The
                ' same port is later written for the BLOB Type Manager, DbDeposit and DbScanner
                ' settings. Because they sit under HKCU, they apply only to the account running
                ' the installer.
                dirkey = Registry.CurrentUser
                x3key = dirkey.CreateSubKey("Software\ElviRa\DbConsole\Server")
                x3key.SetValue("name", appsserver.Text)
                dirkey = Registry.CurrentUser
                x3key = dirkey.CreateSubKey("Software\ElviRa\DbConsole\Server")
                x3key.SetValue("port", "31417")


            Catch ex As Exception
                clienterror = ex.Message
            End Try

            'install DbDocumentation

            If language.languagecb.Text = "English" Then

                Dim filedocmsi As Boolean
                Dim filedocfolder As Boolean
                Dim docinstall As String
                ' The msi is looked for inside the Documentation folder, so when it exists the
                ' folder test below also passes. Both tests must succeed before the install flag
                ' is read.
                filedocmsi = My.Computer.FileSystem.FileExists(dirx3install + "\Documentation\V1Documentation.msi")

                If filedocmsi = True Then
                    filedocfolder = My.Computer.FileSystem.DirectoryExists(dirx3install + "\Documentation")

                    'Copy Folder Documentation To Program Files Version One Shared Help

                    If filedocfolder = True Then

                        x3keys = Registry.CurrentUser
                        x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
                        ' x3keys is reset to HKCU here because the later flag write reuses x3keys,
                        ' so the read and the write hit the same key. Registry paths ignore case,
                        ' so SOFTWARE and Software name the same key.
                        docinstall = CStr(x3key.GetValue("DocumentationInstalled"))


                        ' The flag passes through the docinstalled control. A value of 1 means the
                        ' documentation is already installed and nothing happens, an empty text
                        ' leads to the install, and any other stored value skips the install
                        ' without notice.
                        docinstalled.Text = docinstall

                        If docinstalled.Text = "1" Then

                            'Documentation already installed

                        ElseIf docinstalled.Text = "" Then

                            ' Repaint before the blocking msiexec call so the form does not look
                            ' frozen with a stale display.
                            Update()
                            Try

                                ' /qn runs msiexec with no user interface, and Shell's third
                                ' argument makes the call wait until msiexec exits. Shell does not
                                ' read the exit code, so only a failure to start the process
                                ' reaches clienterror.
                                Shell("msiexec /i " & Quote(dirx3install & "\Documentation\V1Documentation.msi") & " /qn" _
                                    , AppWinStyle.MinimizedFocus, True)

                            Catch ex As Exception
                                clienterror = ex.Message
                            End Try

                            ' The folder copy is a separate step from the msi. Even if msiexec
                            ' failed, the Documentation folder is still copied into a Help folder
                            ' under Common Program Files, and files of the same name are
                            ' overwritten.
                            Try
                                Dim dirdocpath As Object
                                Dim dirdoc As Object = [Environment].GetFolderPath([Environment].SpecialFolder.CommonProgramFiles)
                                dirdocpath = Path.Combine(dirdoc, "Version One Shared\Help\")

                                ' For example, with Common Program Files at C:\Program
                                ' Files\Common Files, the target is that folder plus the shared
                                ' Help subfolder joined by Path.Combine.
                                My.Computer.FileSystem.CopyDirectory(dirx3install & "\Documentation", dirdocpath, True)
                                x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\X3Integration")
                                ' The flag is set only after the copy succeeds. A failed copy
                                ' leaves it unset, so the next run tries the whole block again.
                                x3key.SetValue("DocumentationInstalled", "1")
                                ToolStripStatusLabel1.Text = installingmessage.Text
                                ' Progress step 10 is reached only on this path. On runs that skip
                                ' the documentation, the bar jumps from 5 to the first ticked
                                ' package's value.
                                ToolStripToolStripProgressBar1.Value = 10
                                Update()

                            Catch ex As Exception
                                clienterror = ex.Message
                            End Try

                        End If

                    End If
                End If
            End If

            'install DbWebQ Viewer

            Try

                ' This viewer has no TreeView node and is installed on every run that gets past
                ' the msiexec check. Its msi comes from the htdocs folder of the DbArchive source,
                ' and it goes into a DbWebQViewer folder under the client location.
                Shell("msiexec /i " & Quote(dirx3install & "\DbArchive\DbWebQ\htdocs\DbWebQViewer.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbWebQViewer") & " /qn", AppWinStyle.MinimizedFocus, True)

                'Add To Log

                Try

                    ' Log lines are appended to x3installation.log in the logs folder under the
                    ' client location. StreamWriter does not create that folder, so if the folder
                    ' is missing the constructor throws and the empty Catch drops the line.
                    Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                    ' New String(0) declares upper bound 0, which is one element, so the loop
                    ' below runs from 0 to 0. The six-line header further down uses New String(5)
                    ' and 0 To 5 in the same way.
                    Dim strx3installlogtext As String() = New String(0) _
                    {"DbWebQ Viewer: " + Quote(main.clientlocation.Text + "\DbWebQViewer")}

                    ' The True argument opens the file in append mode, so each run adds to the log
                    ' rather than replacing it.
                    Dim objwriter9 As New System.IO.StreamWriter(logfile, True)

                    For ctr9 = 0 To 0
                        objwriter9.WriteLine(strx3installlogtext(ctr9))
                    Next
                    ' Close flushes the buffered line to disk and releases the file, so the next
                    ' block can open the same log.
                    objwriter9.Close()

                Catch ex As Exception
                End Try

            Catch ex As Exception
                clienterror = ex.Message
            End Try

            'install DbLoginAdminConsole

            Try

                ' The string indexer of a TreeNodeCollection finds a node by its key, which is the
                ' node's Name and not its label. With no such key it returns Nothing, the Checked
                ' access throws, and the outer empty Catch skips the package.
                If TreeView1.Nodes("DbLogin Admin Console").Checked = True Then

                    Try

                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ' Progress is set before the registry writes and the msi, so the bar shows
                        ' which package is running during the long msiexec wait.
                        ToolStripToolStripProgressBar1.Value = 15
                        Update()

                        'Create Registry Key for DbLogin connection to Server

                        Try
                            ' ServerName is written to the HKLM key again and ServerPort to the
                            ' matching path under HKCU, just before this package is installed. A
                            ' failure here is recorded but does not stop the install.
                            dirkey = Registry.LocalMachine
                            x3key = dirkey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                            x3key.SetValue("ServerName", appsserver.Text)
                            dirkey = Registry.CurrentUser
                            x3key = dirkey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
                            x3key.SetValue("ServerPort", "32000")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        ' The target folder is the one tested at the top of the handler, so after
                        ' this install every later run shows the existing-clients notice.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbLoginAdminConsole.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbLogin Admin Console") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Copy plugins

                        Try

                            ' Plugins are copied after msiexec has created the target folder. The
                            ' True flag overwrites existing files, so a repeat run refreshes them.
                            My.Computer.FileSystem.CopyDirectory(dirx3install & "\Clients\plugins", main.clientlocation.Text + "\DbLogin Admin Console\plugins", True)

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        'Remove DbLoginAdminConsole from desktop if desktop icons not selected

                        x3keys = Registry.LocalMachine
                        ' Shell Folders is opened through CreateSubKey, which asks for write
                        ' access under HKLM. If that is refused, the exception skips the shortcut
                        ' and log steps and is recorded by the package's outer Catch.
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopclient As String
                        ' Common Desktop holds the all-users desktop path, and the shortcut to
                        ' remove is looked for there.
                        dirdesktopclient = x3key.GetValue("Common Desktop")

                        ' The shortcut is kept only when clientcb is fully Checked, so Unchecked
                        ' and Indeterminate both delete it. A missing shortcut throws and the
                        ' error is ignored.
                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopclient + "\DbLogin Admin Console.lnk")

                            Catch ex As Exception
                            End Try


                        End If

                        'Add To Log

                        Try

                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            ' The header block is written only here, so it appears in the log only
                            ' when this node is ticked. The viewer line above always comes before
                            ' it, and the lines of later packages follow it.
                            Dim strx3installlogtext As String() = New String(5) _
                            {"", _
                             "##############################################", _
                             "Clients Log", _
                             "##############################################", _
                             "", _
                             "DbLogin Admin Console: " & Quote(main.clientlocation.Text + "\DbLogin Admin Console")}

                            ' Each package opens and closes its own writer on the same file. The
                            ' writers never overlap because the steps run one after another.
                            Dim objwriter7 As New System.IO.StreamWriter(logfile, True)

                            For ctr7 = 0 To 5
                                objwriter7.WriteLine(strx3installlogtext(ctr7))
                            Next
                            objwriter7.Close()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try

                End If

            Catch ex As Exception
            End Try

            'install DbBlobTypeManager

            Try

                ' BLOB Type Manager and the next two packages are children of the DbArchive node,
                ' so both lookups must find their keys. A missing parent also ends in the silent
                ' outer Catch.
                If TreeView1.Nodes("DbArchive").Nodes("BLOB Type Manager").Checked = True Then

                    Try
                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ToolStripToolStripProgressBar1.Value = 20
                        Update()

                        'Create Registry Key for DbConsole connection to Server

                        Try

                            ' Registry.SetValue with a full path creates the key when it is
                            ' missing. These settings go under the VB and VBA Program Settings
                            ' tree, with the same server and port 31417 as the console settings
                            ' above.
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\DbConsole\Server", "Name", appsserver.Text)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\DbConsole\Server", "Port", "31417")

                        Catch ex As Exception
                            clienterror = ex.Message

                        End Try

                        ' The package is installed into Blob Type Manager under the client
                        ' location. Like every msi here, it runs quietly and blocks until msiexec
                        ' exits.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\BLOBTypeManager.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\Blob Type Manager") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove BLOB Type Manager from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopwebclient As String
                        dirdesktopwebclient = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopwebclient + "\BLOB Type Manager.lnk")

                            Catch ex As Exception
                            End Try

                        End If

                        'Add To Log

                        Try

                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            Dim strx3installlogtext As String() = New String(0) _
                            {"BLOB Type Manager: " + Quote(main.clientlocation.Text + "\Blob Type Manager")}

                            Dim objwriter6 As New System.IO.StreamWriter(logfile, True)

                            For ctr6 = 0 To 0
                                objwriter6.WriteLine(strx3installlogtext(ctr6))

                            Next
                            objwriter6.Close()


                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try
                End If

            Catch ex As Exception
            End Try

            'install DbDeposit

            Try

                ' Here the registry writes share the package's Try, so a failed write skips the
                ' msi and the shortcut step. No log line is written for this package.
                If TreeView1.Nodes("DbArchive").Nodes("DbDeposit").Checked = True Then

                    Try

                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ToolStripToolStripProgressBar1.Value = 25
                        Update()

                        'Create Registry Key for DbDeposit  to set server and port

                        x3keys = Registry.CurrentUser
                        x3key = x3keys.CreateSubKey("Software\ElviRa\DbDeposit\Settings")
                        x3key.SetValue("servername", appsserver.Text)

                        x3keys = Registry.CurrentUser
                        ' serverport goes into the dbclient Default Server key, which the SolviFen
                        ' block later writes with the value names Name and Port. Those are
                        ' separate values, so neither block overwrites the other.
                        x3key = x3keys.CreateSubKey("Software\VB and VBA Program Settings\dbclient\Default Server")
                        x3key.SetValue("serverport", "31417")


                        ' The package goes into DbDeposit Client under the client location, after
                        ' both keys are written, so its settings are in place before msiexec runs.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbDepositClient.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbDeposit Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove Dbdepositclient from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopsdownload As String
                        dirdesktopsdownload = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopsdownload + "\DbDeposit Client.lnk")

                            Catch ex As Exception
                            End Try

                        End If

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try
                End If

            Catch ex As Exception
            End Try

            'Install DbScanner

            Try
                If TreeView1.Nodes("DbArchive").Nodes("DbScanner").Checked = True Then

                    Dim dotnetframeworkversion As String

                    x3keys = Registry.LocalMachine
                    ' Framework 3.5 is detected from the SP value of its setup key under HKLM, and
                    ' the value is converted to text. For example, a service-pack level of 1 gives
                    ' "1" and takes the install branch.
                    x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5")
                    dotnetframeworkversion = x3key.GetValue("SP")

                    ' A missing value leaves the string as Nothing, and VB compares Nothing as
                    ' different from "1". An absent framework, or any other service-pack level,
                    ' therefore takes the skip branch.
                    If dotnetframeworkversion <> "1" Then

                        Dim dotneterrormessage, scanningtempmsg As String


                        If language.languagecb.Text = "English" Then
                            ' The message includes the package source's Clients folder path, so it
                            ' tells the user where to find the msi to run by hand.
                            dotneterrormessage = "Microsoft .NET 3.5 is a requirement of DbScanner. It has not been detected on this machine." & vbCr & vbCr & "Please run the DbScanner MSi manually from " + dirx3install & "\Clients and when prompted install .NET 3.5 SP1." & vbCr
                            scanningtempmsg = "DbScanner installation skipped ..."
                        ElseIf language.languagecb.Text = "Français" Then
                            dotneterrormessage = "DBScanner a besoin de Microsoft .NET 3.5. Il n'a pas été détecté sur cette machine." & vbCr & vbCr & "Veuillez exécuter DbScanner MSi manuellement à partir de " + dirx3install & "\Clients et installer .NET 3.5 SP1. quand vous y serez invité." & vbCr
                            scanningtempmsg = "Installation DbScanner sautée ..."
                        ElseIf language.languagecb.Text = "Deutsch" Then
                            dotneterrormessage = "Microsoft. NET 3.5 ist eine Anforderung von DbScanner. Es hat nicht an dieser Maschine festgestellt." & vbCr & vbCr & "Bitte starten Sie das DbScanner MSi manuell von" + dirx3install & "\Clients und wenn dazu aufgefordert werden .NET 3.5 SP1." & vbCr
                            scanningtempmsg = "DbScanner Installation übersprungen ..."
                        ElseIf language.languagecb.Text = "Español" Then
                            dotneterrormessage = "Microsoft .NET 3.5 es un requisito de DbScanner. No se ha detectado en esta máquina." & vbCr & vbCr & "Ejecute DbScanner MSi manualmente desde " + dirx3install & "\Clients y cuando se le pida, instale .NET 3.5 SP1." & vbCr
                            scanningtempmsg = "instalación DbScanner saltado ..."
                        ElseIf language.languagecb.Text = "Português" Then
                            dotneterrormessage = "Microsoft. NET 3.5 é uma exigência do DbScanner. Não foi detectado nesta máquina." & vbCr & vbCr & "Por favor, execute o MSI DbScanner manualmente" + dirx3install & "\Clients e, quando solicitado NET instalação .3.5 SP1." & vbCr
                            scanningtempmsg = "instalação DbScanner ignorado ..."


                        End If

                        ' Without the framework the msi is not run. The status text, progress step
                        ' 30, folder permissions, scanner folders, scanner registry settings and
                        ' log line below are all still produced.
                        MsgBox(dotneterrormessage)

                        ToolStripStatusLabel1.Text = scanningtempmsg
                        ToolStripToolStripProgressBar1.Value = 30
                        Update()

                        Dim dirscansrc As String
                        Dim dirscan = [Environment].GetFolderPath([Environment].SpecialFolder.CommonProgramFiles)
                        dirscansrc = Path.Combine(dirscan, "Version One Shared\ScanSources")

                        ' SetAllFolderPerms is called outside any inner Try. If it throws, the
                        ' outer empty Catch ends the whole scanner step with no entry in
                        ' clienterror, and the same holds in the install branch.
                        SetAllFolderPerms(dirscansrc)

                        'Create Copy of DbScanner Folders if windows 7 and installed in its Program Files directory ...
                        'because of new win seven security with Program Files folders

                        Try

                            ' The layout depends on two text tests: the OS text contains Windows 7
                            ' and the client location contains Program Files. For example, Windows
                            ' 7 with C:\Program Files\Clients uses
                            ' C:\ProgramData\DbScanner\Batches, and the same OS with D:\Clients
                            ' uses D:\Clients\DbScanner\Batches.
                            If main.osversion.Text.Contains("Windows 7") And main.clientlocation.Text.Contains("Program Files") Then

                                'create folders for DbScanner
                                Try
                                    ' CreateDirectory also creates missing parent folders and does
                                    ' nothing for folders that already exist, so a rerun does not
                                    ' fail here.
                                    My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Batches")
                                    My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Deleted")
                                    My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Export")
                                    My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Exported")

                                Catch ex As Exception
                                    clienterror = ex.Message

                                End Try
                                'Modify the permissions of the dbscanner folders within programdata
                                Try
                                    ' Permissions are changed on the parent DbScanner folder only
                                    ' after all four subfolders exist. A failure here is swallowed
                                    ' and not recorded.
                                    PermissionsAllFilesInFolder("C:\ProgramData\DbScanner")

                                Catch ex As Exception
                                End Try
                                Try
                                    ' The registry points the scanner at the four folders just
                                    ' created, so these paths must stay in step with the
                                    ' CreateDirectory calls above.
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchiveServer", appsserver.Text)
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchivePort", "31417")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchScanningFolder", "C:\ProgramData\DbScanner\Batches")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchDeletedFolder", "C:\ProgramData\DbScanner\Deleted")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbArchiveFolder", "C:\ProgramData\DbScanner\Export")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbArchiveFolder", "C:\ProgramData\DbScanner\Exported")

                                Catch ex As Exception
                                    clienterror = ex.Message

                                End Try

                            Else

                                'create folders for DbScanner
                                Try
                                    ' When either test fails, the same four folders are built
                                    ' under the client location instead of the fixed ProgramData
                                    ' path.
                                    My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Batches")
                                    My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Deleted")
                                    My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Export")
                                    My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Exported")

                                Catch ex As Exception
                                    clienterror = ex.Message

                                End Try
                                'Modify the permissions of the dbscanner folders within the client location
                                Try
                                    PermissionsAllFilesInFolder(main.clientlocation.Text + "\DbScanner")

                                Catch ex As Exception
                                End Try
                                Try
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchiveServer", appsserver.Text)
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchivePort", "31417")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchScanningFolder", main.clientlocation.Text + "\DbScanner\Batches")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchDeletedFolder", main.clientlocation.Text + "\DbScanner\Deleted")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbArchiveFolder", main.clientlocation.Text + "\DbScanner\Export")
                                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbArchiveFolder", main.clientlocation.Text + "\DbScanner\Exported")

                                Catch ex As Exception
                                    clienterror = ex.Message

                                End Try
                            End If

                            'Add To Log
                            Try

                                Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                                Dim strx3installlogtext As String() = New String(0) _
                                {"Scanning Client: " + Quote(main.clientlocation.Text + "\DbScanner")}

                                Dim objwriter8 As New System.IO.StreamWriter(logfile, True)

                                For ctr8 = 0 To 0
                                    objwriter8.WriteLine(strx3installlogtext(ctr8))

                                Next
                                objwriter8.Close()
                            Catch ex As Exception
                            End Try

                        Catch ex As Exception
                        End Try

                        ' The 2.5-second pause keeps the skipped-install status text on screen
                        ' before the next package overwrites the label.
                        System.Threading.Thread.Sleep(2500)

                    Else

                        Dim dirscansrc As String
                        Dim dirscan = [Environment].GetFolderPath([Environment].SpecialFolder.CommonProgramFiles)
                        dirscansrc = Path.Combine(dirscan, "Version One Shared\ScanSources")

                        SetAllFolderPerms(dirscansrc)

                        Dim dotnetfile As Boolean
                        ' If DbScannerSetup.msi is absent from the Clients folder, nothing else in
                        ' this branch runs: no install, folders, settings, message or recorded
                        ' error.
                        dotnetfile = My.Computer.FileSystem.FileExists(dirx3install + "\Clients\DbScannerSetup.msi")

                        If dotnetfile = True Then

                            Try

                                ToolStripStatusLabel1.Text = installingmessage.Text
                                ' Step 35 replaces the 30 used in the skip branch, so the bar
                                ' tells the two scanner paths apart.
                                ToolStripToolStripProgressBar1.Value = 35
                                Update()

                                ' The install target is the DbScanner folder under the client
                                ' location, which is the same folder the non-ProgramData layout
                                ' below fills with subfolders.
                                Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbScannerSetup.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbScanner") & " /qn", AppWinStyle.MinimizedFocus, True)
                                'Turn off Black Ice 1D Drivers

                                Try

                                    ' The DbAcquire Settings value is set to 1 under both the
                                    ' native and the Wow6432Node HKLM paths after the install. A
                                    ' refusal is recorded but does not stop the shortcut step.
                                    x3keys = Registry.LocalMachine
                                    x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbAcquire\Settings")
                                    x3key.SetValue("BlackIce1D", "1")
                                    x3keys = Registry.LocalMachine
                                    x3key = x3keys.CreateSubKey("SOFTWARE\Wow6432Node\ElviRa\DbAcquire\Settings")
                                    x3key.SetValue("BlackIce1D", "1")

                                Catch ex As Exception
                                    clienterror = ex.Message
                                End Try
                                'Remove DbScanner from desktop if Desktop icons not selected

                                x3keys = Registry.LocalMachine
                                ' As in the other blocks, a refused open of Shell Folders throws
                                ' into this package's Catch. The folder and settings steps below
                                ' still run because they sit after that Catch.
                                x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                                Dim dirdesktopocr As String
                                dirdesktopocr = x3key.GetValue("Common Desktop")

                                If clientcb.CheckState <> CheckState.Checked Then
                                    Try
                                        My.Computer.FileSystem.DeleteFile(dirdesktopocr + "\DbScanner.lnk")

                                    Catch ex As Exception
                                    End Try

                                End If

                            Catch ex As Exception
                                clienterror = ex.Message
                            End Try
                            'Create DbScanner folders and settings

                            System.Threading.Thread.Sleep(1500)

                            ' The folder and settings steps repeat the skip branch's logic with
                            ' the same choice between C:\ProgramData and the client location. A
                            ' change to one copy must be made to the other.
                            Try

                                If main.osversion.Text.Contains("Windows 7") And main.clientlocation.Text.Contains("Program Files") Then

                                    'create folders for DbScanner
                                    Try
                                        My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Batches")
                                        My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Deleted")
                                        My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Export")
                                        My.Computer.FileSystem.CreateDirectory("C:\ProgramData\DbScanner\Exported")

                                    Catch ex As Exception
                                        clienterror = ex.Message

                                    End Try
                                    'Modify the permissions of the dbscanner folders within programdata
                                    Try
                                        PermissionsAllFilesInFolder("C:\ProgramData\DbScanner")

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchiveServer", appsserver.Text)
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchivePort", "31417")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchScanningFolder", "C:\ProgramData\DbScanner\Batches")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchDeletedFolder", "C:\ProgramData\DbScanner\Deleted")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbArchiveFolder", "C:\ProgramData\DbScanner\Export")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbArchiveFolder", "C:\ProgramData\DbScanner\Exported")

                                    Catch ex As Exception
                                        clienterror = ex.Message

                                    End Try

                                Else

                                    'create folders for DbScanner
                                    Try
                                        My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Batches")
                                        My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Deleted")
                                        My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Export")
                                        My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\DbScanner\Exported")

                                    Catch ex As Exception
                                        clienterror = ex.Message

                                    End Try
                                    'Modify the permissions of the dbscanner folders within the client location
                                    Try
                                        PermissionsAllFilesInFolder(main.clientlocation.Text + "\DbScanner")

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchiveServer", appsserver.Text)
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbArchivePort", "31417")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchScanningFolder", main.clientlocation.Text + "\DbScanner\Batches")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchDeletedFolder", main.clientlocation.Text + "\DbScanner\Deleted")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbArchiveFolder", main.clientlocation.Text + "\DbScanner\Export")
                                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbArchiveFolder", main.clientlocation.Text + "\DbScanner\Exported")

                                    Catch ex As Exception
                                        clienterror = ex.Message

                                    End Try
                                End If


                                'Add To Log

                                Try

                                    ' The scanner log line is written in both branches. In this
                                    ' branch it is written only when the msi file was found,
                                    ' whether or not msiexec succeeded.
                                    Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                                    Dim strx3installlogtext As String() = New String(0) _
                                    {"Scanning Client: " + Quote(main.clientlocation.Text + "\DbScanner")}

                                    Dim objwriter8 As New System.IO.StreamWriter(logfile, True)

                                    For ctr8 = 0 To 0
                                        objwriter8.WriteLine(strx3installlogtext(ctr8))

                                    Next
                                    objwriter8.Close()

                                Catch ex As Exception

                                End Try

                            Catch ex As Exception
                            End Try


                        End If
                    End If
                End If

            Catch ex As Exception
            End Try

            'install SolviFen Client

            Try

                ' The SolviFen block writes port 31415, which differs from the 31417 used for the
                ' console settings and the 31450 used by the capture clients.
                If TreeView1.Nodes("SolviFen").Checked = True Then

                    Try

                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ToolStripToolStripProgressBar1.Value = 50
                        Update()

                        'Create Registry Key for dbclient to set server and port

                        x3keys = Registry.CurrentUser
                        ' The server name and port go to the dbclient Default Server key before
                        ' msiexec runs. A failure here throws into the package's Catch and skips
                        ' the install.
                        x3key = x3keys.CreateSubKey("Software\VB and VBA Program Settings\dbclient\Default Server")
                        x3key.SetValue("Name", appsserver.Text)

                        x3keys = Registry.CurrentUser
                        x3key = x3keys.CreateSubKey("Software\VB and VBA Program Settings\dbclient\Default Server")
                        x3key.SetValue("Port", "31415")
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\SolviFenClient.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\SolviFen Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove SolviFenClient from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopsdownload As String
                        dirdesktopsdownload = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopsdownload + "\SolviFen Client.lnk")

                            Catch ex As Exception
                            End Try

                        End If

                        'Create DbWork ScratchPath for Install

                        Try
                            ' The dbwork folder is created inside the installed folder after
                            ' msiexec has run. A refusal is recorded and the ini step still runs.
                            My.Computer.FileSystem.CreateDirectory(main.clientlocation.Text + "\SolviFen Client\dbwork")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        'Do dbclient ini for Dbworkpath

                        Try

                            Dim strwindowsfolder, strshortnametemp, strdbclientinipath, strdbclientfolder As String
                            Dim bufferdbclient As Integer
                            ' The ini goes to the Windows folder, found as the parent of the
                            ' system directory, so C:\Windows\System32 gives C:\Windows. A refused
                            ' write there is recorded in clienterror.
                            strwindowsfolder = IO.Path.GetDirectoryName(Environment.SystemDirectory)
                            strshortnametemp = Space(260)
                            ' GetShortPathName fills the 260-space buffer with the short form of
                            ' the client location and returns its length. For example, C:\Program
                            ' Files\Clients might come back as C:\PROGRA~1\Clients, which has
                            ' length 19.
                            bufferdbclient = GetShortPathName(main.clientlocation.Text, strshortnametemp, Len(strshortnametemp))
                            ' Left keeps only the returned number of characters, which drops the
                            ' trailing spaces left over from the buffer.
                            strdbclientfolder = Strings.Left(strshortnametemp, bufferdbclient)
                            strdbclientinipath = (strwindowsfolder & "\dbclient.ini")

                            ' home_dir is the short client path plus a fixed short folder name,
                            ' and node is fixed at 111.
                            Dim strx3installtext As String() = New String(2) _
                  {"[general]", _
                   "home_dir=" + strdbclientfolder + "\DBFAXC~1\", _
                   "node=111"}

                            ' The ini is opened for append, so each run adds another [general]
                            ' section after any existing text rather than replacing the file.
                            Dim objwriter As New System.IO.StreamWriter(strdbclientinipath, True)

                            For ctr = 0 To 2
                                objwriter.WriteLine(strx3installtext(ctr))
                            Next
                            objwriter.Close()

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        'Add To Log

                        Try

                            ' This log line is written after the ini step, in its own Try, so a
                            ' failed ini write does not stop it.
                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            Dim strx3installlogtext As String() = New String(0) _
                            {"SolviFen Client: " + Quote(main.clientlocation.Text + "\SolviFen Client")}

                            Dim objwriter4 As New System.IO.StreamWriter(logfile, True)

                            For ctr4 = 0 To 0
                                objwriter4.WriteLine(strx3installlogtext(ctr4))
                            Next
                            objwriter4.Close()

                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try
                End If

            Catch ex As Exception
            End Try

            'install DbMail

            Try

                If TreeView1.Nodes("DbMail").Checked = True Then

                    Try

                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ' Step 70 is the value shown when the mail node is the only ticked
                        ' package, because every earlier step setting the bar is skipped.
                        ToolStripToolStripProgressBar1.Value = 70
                        Update()

                        'Create Registry Key for DbMail to set server and port

                        x3keys = Registry.CurrentUser
                        x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                        ' The INI path is fixed to c:\windows\dbmail.ini, while the log path is
                        ' built from the main form's server location rather than the client
                        ' location.
                        x3key.SetValue("INI File Name", "c:\windows\dbmail.ini")

                        x3keys = Registry.CurrentUser
                        x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                        x3key.SetValue("Log File Name", main.serverlocation.Text + "\DbMail\dbmail.log")

                        ' mailsystemcb decides which server value is written and the DbMail
                        ' Location number: Windows gives Win32 Server and 1, and UNIX gives Unix
                        ' Server and 2. Any other text writes neither, leaving only the INI and
                        ' log values.
                        If mailsystemcb.Text = "Windows" Then

                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                            x3key.SetValue("Win32 Server", appsserver.Text)
                            ' SetValue stores an Integer as a DWORD, so the location is written as
                            ' a number rather than text.
                            Dim DBMailsystem As Integer = CInt(1)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                            x3key.SetValue("DbMail Location", DBMailsystem)

                        ElseIf mailsystemcb.Text = "UNIX" Then

                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                            x3key.SetValue("Unix Server", appsserver.Text)
                            Dim DBMailsystem As Integer = CInt(2)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbMailAdmin\Settings")
                            x3key.SetValue("DbMail Location", DBMailsystem)

                        End If


                        ' The mail admin package goes into DbMail Admin Client under the client
                        ' location, after all its settings are written.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbMailAdmin.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbMail Admin Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove DbMailAdmin from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopsdownload As String
                        dirdesktopsdownload = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopsdownload + "\DbMailAdmin.lnk")

                            Catch ex As Exception
                            End Try

                        End If
                        'Add To Log

                        Try

                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            Dim strx3installlogtext As String() = New String(0) _
                            {"DbMail Admin  Client: " + Quote(main.clientlocation.Text + "\DbMail Admin Client")}

                            Dim objwriter5 As New System.IO.StreamWriter(logfile, True)

                            For ctr5 = 0 To 0
                                objwriter5.WriteLine(strx3installlogtext(ctr5))
                            Next
                            objwriter5.Close()

                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try
                Else
                    ' When the mail node is not ticked, the combo is disabled. It was already
                    ' disabled at the start of the run, and the closing block does not re-enable
                    ' it.
                    mailsystemcb.Enabled = False
                    Update()
                End If

            Catch ex As Exception
            End Try

            'Install DbCapture Admin 

            Try
                ' The node is looked up by key at top level like the admin console, so it is a
                ' sibling of the DbArchive node and not a child of it.
                If TreeView1.Nodes("DbCapture Admin Client").Checked = True Then

                    Try

                        'Create Registry Key for DbCapture to set server and port


                        Try
                            ' Both capture blocks also write into the scanner's key: the capture
                            ' server, port 31450 and export folders, with the folders always built
                            ' from the client location.
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbCaptureServer", appsserver.Text)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbCapturePort", "31450")
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbCaptureFolder", main.clientlocation.Text + "\DbScanner\Export")
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbCaptureFolder", main.clientlocation.Text + "\DbScanner\Exported")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try


                        Try
                            ' Server, port and profile go under both DbCaptureAdmin and DbCapture
                            ' in HKCU. The HKLM writes that follow sit in separate Try blocks, so
                            ' a refused HKLM write does not undo or stop the HKCU ones.
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("serverport", "31450")

                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("profile", "DbCapture")
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("serverport", "31450")
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("profile", "DbCapture")


                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try
                        Try

                            ' Only server and port are written under HKLM, and the profile value
                            ' exists only under HKCU.
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("serverport", "31450")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        Try

                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCapture\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCapture\Settings")
                            x3key.SetValue("serverport", "31450")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try


                        ' Progress moves to 80 only after the registry writes, just before
                        ' msiexec, whereas the earlier packages set it before their settings.
                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ToolStripToolStripProgressBar1.Value = 80
                        Update()

                        ' The capture msis come from a DbCapture subfolder of Clients rather than
                        ' from Clients itself.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbCapture\DbCapAdmin.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbCapture Admin") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove DbCaptureAdmin from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopsdownload As String
                        dirdesktopsdownload = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopsdownload + "\DbCapture Admin.lnk")

                            Catch ex As Exception
                            End Try

                        End If
                        'Add To Log

                        Try

                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            Dim strx3installlogtext As String() = New String(0) _
                            {"DbCapture Admin  Client: " + Quote(main.clientlocation.Text + "\DbCapture Admin")}

                            Dim objwriter5 As New System.IO.StreamWriter(logfile, True)

                            For ctr5 = 0 To 0
                                objwriter5.WriteLine(strx3installlogtext(ctr5))
                            Next
                            objwriter5.Close()

                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try

                End If

            Catch ex As Exception
            End Try

            'Install DbCapture Interactive Client

            Try
                ' This block repeats the admin block's shared settings, so ticking both nodes
                ' writes the same values twice with the same result.
                If TreeView1.Nodes("DbCapture Interactive Client").Checked = True Then

                    Try

                        'Create Registry Key for DbCapture to set server and port


                        Try
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbCaptureServer", appsserver.Text)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "DbCapturePort", "31450")
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportToDbCaptureFolder", main.clientlocation.Text + "\DbScanner\Export")
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\ElviRa\DbScanner", "BatchExportedToDbCaptureFolder", main.clientlocation.Text + "\DbScanner\Exported")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try


                        Try
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("serverport", "31450")

                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("profile", "DbCapture")
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("serverport", "31450")
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("profile", "DbCapture")

                            ' ImageDisplayMode and SelectionMode are written only by this
                            ' interactive block, under the HKCU DbCapture key.
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("ImageDisplayMode", "FitPage")
                            x3keys = Registry.CurrentUser
                            x3key = x3keys.CreateSubKey("Software\ElviRa\DbCapture\Settings")
                            x3key.SetValue("SelectionMode", "1")


                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        Try

                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCaptureAdmin\Settings")
                            x3key.SetValue("serverport", "31450")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        Try
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCapture\Settings")
                            x3key.SetValue("servername", appsserver.Text)
                            x3keys = Registry.LocalMachine
                            x3key = x3keys.CreateSubKey("SOFTWARE\ElviRa\DbCapture\Settings")
                            x3key.SetValue("serverport", "31450")

                        Catch ex As Exception
                            clienterror = ex.Message
                        End Try

                        ' Step 95 is the last value before the closing 100, so it belongs to the
                        ' final package in the fixed order.
                        ToolStripStatusLabel1.Text = installingmessage.Text
                        ToolStripToolStripProgressBar1.Value = 95
                        Update()

                        ' The interactive client is installed into DbCapture Client, a different
                        ' folder from the admin package's DbCapture Admin.
                        Shell("msiexec /i " & Quote(dirx3install & "\Clients\DbCapture\DbCapture.msi") & " TARGETDIR=" & Quote(main.clientlocation.Text + "\DbCapture Client") & " /qn", AppWinStyle.MinimizedFocus, True)

                        'Remove DbCapture Client from desktop if Desktop icons not selected

                        x3keys = Registry.LocalMachine
                        x3key = x3keys.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")

                        Dim dirdesktopsdownload As String
                        dirdesktopsdownload = x3key.GetValue("Common Desktop")

                        If clientcb.CheckState <> CheckState.Checked Then
                            Try
                                My.Computer.FileSystem.DeleteFile(dirdesktopsdownload + "\DbCapture Client.lnk")

                            Catch ex As Exception
                            End Try

                        End If
                        'Add To Log

                        Try

                            Dim logfile As String = main.clientlocation.Text + "\logs\x3installation.log"
                            Dim strx3installlogtext As String() = New String(0) _
                            {"DbCapture Client: " + Quote(main.clientlocation.Text + "\DbCapture Client")}

                            Dim objwriter5 As New System.IO.StreamWriter(logfile, True)

                            For ctr5 = 0 To 0
                                objwriter5.WriteLine(strx3installlogtext(ctr5))
                            Next
                            objwriter5.Close()

                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        clienterror = ex.Message
                    End Try

                End If

            Catch ex As Exception
            End Try

            ' Unlocking mirrors the start of the run except for appsserver and mailsystemcb.
            clientconfiginstallbutton.Enabled = True
            clientconfigclosebutton.Enabled = True
            ' procexpclients is enabled only if an earlier abort in this form's life made it
            ' visible.
            If procexpclients.Visible = True Then
                procexpclients.Enabled = True
            End If
            TreeView1.Enabled = True
            clientcb.Enabled = True
            Update()

            Dim instdone As String
            ' The completion text is chosen the same way as the other messages, and it stays
            ' unassigned for an unlisted language.
            If language.languagecb.Text = "English" Then
                instdone = "All Clients Installed Successfully."
            ElseIf language.languagecb.Text = "Français" Then
                instdone = "Tous les clients installés avec succès."
            ElseIf language.languagecb.Text = "Deutsch" Then
                instdone = "Alle Clients erfolgreich installiert."
            ElseIf language.languagecb.Text = "Español" Then
                instdone = "Todos los clientes instalados con éxito."
            ElseIf language.languagecb.Text = "Português" Then
                instdone = "Todos os Clientes instalado com sucesso."
            End If
            ' A step above failed: its error is shown instead of the success text.
            If clienterror <> "" Then
                ' An unset clienterror compares equal to "" in VB string comparison, so a run
                ' without any recorded failure skips this branch.
                MsgBox(clienterror)
                ' The error text replaces the completion text, so the status label shows the last
                ' recorded failure.
                instdone = clienterror
            End If

            ToolStripStatusLabel1.Text = instdone
            ' The bar ends at 100 whether or not an error was recorded, and only the status text
            ' tells the two outcomes apart.
            ToolStripToolStripProgressBar1.Value = 100
            Update()

        End If
    End Sub


End Class
