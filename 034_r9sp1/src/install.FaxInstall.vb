' Installs and configures a fax server beneath the server folder chosen on the main form. The
' install handler copies the packaged fax files from a source path stored in the current user's
' registry. It then writes the text configuration files, sets machine environment and service
' registry values, runs helper executables and a generated batch file, and starts two services
' with net start. Every step runs on the UI thread with fixed sleeps between steps, so Me.Update
' is what repaints the progress bar. Most steps swallow their exceptions, and the Next handler
' moves the wizard on once the install has enabled it.
Imports System.Security
Imports System.Security.AccessControl
Imports System.Threading
Imports Microsoft.Win32
Imports System.Management
Imports System.Resources
Imports System.Data.OracleClient
Imports System.Globalization
Imports System.ServiceProcess
Imports System.IO
Imports SkinSoft.VisualStyler
Partial Public Class install
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the whole install form, not only the fax tab, and installs nothing.
    ''' </summary>
    Private Sub clientconfigclosebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clientconfigclosebutton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the fax install button and runs the whole setup in one pass. Each step reads the
    ''' server location, port, phone and prefix controls directly, so they must keep their values
    ''' from start to finish.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbfaxinstallbutton.Click
        INSTALLBUTTONFAXSETTINGS()
        ' The inputs are disabled first because later steps reread their Text. Nothing in this
        ' handler enables them again; at the end only Close and Next come back.
        dbfaxinstallbutton.Enabled = False
        faxserver.Enabled = False
        comport.Enabled = False
        hostphone.Enabled = False
        faxprefixcb.Enabled = False
        faxprefixtb.Enabled = False
        dbfaxinstallclosebutton.Enabled = False
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 0
        ' Update repaints synchronously. Without it the new status text would not appear, because
        ' Thread.Sleep keeps the UI thread from handling paint messages.
        Me.Update()
        Thread.Sleep(2000)
        Dim obj_reg_HKCU As RegistryKey ' Keep in mind that the type must match what it previously was  
        Dim obj_RegSubKey As RegistryKey
        obj_reg_HKCU = Registry.CurrentUser

        ' CreateSubKey also opens an existing key. If X3Install is not set, runinstallfrom is
        ' Nothing and the source path becomes "\SolviFen Files\SolviFen" on the current drive.
        obj_RegSubKey = obj_reg_HKCU.CreateSubKey("Software\ElviRa\X3Integration")
        Dim runinstallfrom As String
        runinstallfrom = obj_RegSubKey.GetValue("X3Install")

        ' Overwrite is True, so solvifen.ini comes back with its placeholder on every run, and the
        ' Replace below still finds it on a reinstall.
        My.Computer.FileSystem.CopyDirectory(runinstallfrom & "\SolviFen Files\SolviFen", (main.serverlocation.Text & "\SolviFen"), True)
        PermissionsAllFilesInFolder((main.serverlocation.Text & "\SolviFen"))
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 30
        Me.Update()
        Thread.Sleep(2000)
        Dim dbfaxinipath As String
        Dim finddbfaxphonenumber As String
        dbfaxinipath = (main.serverlocation.Text & "\SolviFen\solvifen.ini")
        finddbfaxphonenumber = "PUT_SENDER'S_FAX_NUMBER_HERE"
        ' Replace works on the whole file text, so every copy of the placeholder becomes the host
        ' phone number. If the placeholder is absent, the file is written back unchanged. The call
        ' is not in a Try, so a missing ini file ends the handler with the inputs still disabled.
        System.IO.File.WriteAllText(dbfaxinipath, System.IO.File.ReadAllText(dbfaxinipath).Replace(finddbfaxphonenumber, hostphone.Text))
        ' Deleting a missing file throws, and that exception is ignored here.
        Try
            My.Computer.FileSystem.DeleteFile((main.serverlocation.Text & "\SolviFen\dbserver.ini"))
        Catch ex As Exception
        End Try
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 30
        Me.Update()
        Thread.Sleep(2000)
        Dim scriptFile As String
        scriptFile = (main.serverlocation.Text & "\SolviFen\dbserver.ini")
        ' The upper bound 5 gives six lines, so the loop bound 0 To 5 must change together with
        ' the array size.
        Dim asLinesForScript(5) As String
        asLinesForScript(0) = "solvifen-user = solvifen"
        asLinesForScript(1) = "lock-retries = 60"
        ' This folder is created near the end of the handler, under the same server location.
        asLinesForScript(2) = ("requests-path = " & (main.serverlocation.Text & "\solvifen\spool\server\requests"))
        asLinesForScript(3) = "sleep-time = 30"
        asLinesForScript(4) = "request-timeout = 30"
        asLinesForScript(5) = "slots-to-grab = 5"
        ' A StreamWriter given only a path creates the file or truncates an existing one. It
        ' writes UTF-8 without a byte-order mark.
        Dim swExtLogFile As New StreamWriter(scriptFile)
        For I As Integer = 0 To 5
            swExtLogFile.WriteLine(asLinesForScript(I))
        Next
        swExtLogFile.Close()



        'this creates the dbmodem.ini file
        Dim dbmodemprefixstring As String
        Try
            My.Computer.FileSystem.DeleteFile((main.serverlocation.Text & "\SolviFen\dbmodem.ini"))
        Catch ex As Exception
        End Try
        ' Index 0 writes the prefix line commented out with '#', and index 1 writes it active. Any
        ' other index, including -1 when nothing is selected, writes no dbmodem.ini at all, and
        ' the old file has already been deleted. Example: index 1 with prefix text "9" gives the
        ' line "prefix = 9".
        If faxprefixcb.SelectedIndex = 0 Then
            dbmodemprefixstring = ("#prefix = " & faxprefixtb.Text)
            Dim modemcom As String
            modemcom = (main.serverlocation.Text & "\SolviFen\dbmodem.ini")
            ' Thirteen lines, upper bound 12. The blank line at index 6 separates the device
            ' settings from the two modem entries, and the loop bound must match the array size.
            Dim asLinesForScript7(12) As String
            asLinesForScript7(0) = "device=FaxModem1"
            asLinesForScript7(1) = ("port = " & comport.Text)
            asLinesForScript7(2) = "type = MultiTech"
            asLinesForScript7(3) = "status = enabled"
            asLinesForScript7(4) = "group = default"
            asLinesForScript7(5) = dbmodemprefixstring
            asLinesForScript7(6) = ""
            asLinesForScript7(7) = "modem = MultiTech"
            asLinesForScript7(8) = "init = ATZ`2AT&F&K4&DM0X4V1Q0E1S0=0S12=255`2AT+FCLASS=2`2AT S7=55`2*AT`=2"
            asLinesForScript7(9) = "reset = AT&FE1&K4QV1S2=43\r"
            asLinesForScript7(10) = "modem = Pace"
            asLinesForScript7(11) = "init = ATZ`2AT &F &K4 &D M0 X4 V1 Q0 E1 S0=0 S2=255 S12=255 +FCLASS=2`2AT S7=120`2*AT`=2"
            asLinesForScript7(12) = "reset = AT&FE1&K4QV1\r"
            Dim swExtLogFile7 As New StreamWriter(modemcom)
            For I As Integer = 0 To 12
                swExtLogFile7.WriteLine(asLinesForScript7(I))
            Next
            swExtLogFile7.Close()
        ElseIf faxprefixcb.SelectedIndex = 1 Then
            ' This branch differs from the one above only in this prefix line, which has no
            ' leading '#'.
            dbmodemprefixstring = ("prefix = " & faxprefixtb.Text)
            'this creates the dbmodem.ini file
            Dim modemcom As String
            modemcom = (main.serverlocation.Text & "\SolviFen\dbmodem.ini")
            Dim asLinesForScript7(12) As String
            asLinesForScript7(0) = "device=FaxModem1"
            asLinesForScript7(1) = ("port = " & comport.Text)
            asLinesForScript7(2) = "type = MultiTech"
            asLinesForScript7(3) = "status = enabled"
            asLinesForScript7(4) = "group = default"
            asLinesForScript7(5) = dbmodemprefixstring
            asLinesForScript7(6) = ""
            asLinesForScript7(7) = "modem = MultiTech"
            asLinesForScript7(8) = "init = ATZ`2AT&F&K4&DM0X4V1Q0E1S0=0S12=255`2AT+FCLASS=2`2AT S7=55`2*AT`=2"
            asLinesForScript7(9) = "reset = AT&FE1&K4QV1S2=43\r"
            asLinesForScript7(10) = "modem = Pace"
            asLinesForScript7(11) = "init = ATZ`2AT &F &K4 &D M0 X4 V1 Q0 E1 S0=0 S2=255 S12=255 +FCLASS=2`2AT S7=120`2*AT`=2"
            asLinesForScript7(12) = "reset = AT&FE1&K4QV1\r"
            Dim swExtLogFile7 As New StreamWriter(modemcom)
            For I As Integer = 0 To 12
                swExtLogFile7.WriteLine(asLinesForScript7(I))
            Next
            swExtLogFile7.Close()
        End If

        Try
            My.Computer.FileSystem.DeleteFile((main.serverlocation.Text & "\SolviFen\server.bat"))
        Catch ex As Exception
        End Try
        Dim scriptFile1 As String
        scriptFile1 = (main.serverlocation.Text & "\SolviFen\server.bat")
        ' server.bat sets two variables to folder paths, each ending in a backslash, so the batch
        ' can append names to them directly.
        Dim asLinesForScript1(2) As String
        asLinesForScript1(0) = "@echo off"
        asLinesForScript1(1) = ("set SolviFen=" & (main.serverlocation.Text & "\SolviFen\"))
        asLinesForScript1(2) = ("set SolviFen_SPOOL=" & (main.serverlocation.Text & "\SolviFen\spool\"))
        Dim swExtLogFile1 As New StreamWriter(scriptFile1)
        For I As Integer = 0 To 2
            swExtLogFile1.WriteLine(asLinesForScript1(I))
        Next
        swExtLogFile1.Close()
        Try
            My.Computer.FileSystem.DeleteFile((main.serverlocation.Text & "\SolviFen\solvifen.ini.winnt"))
        Catch ex As Exception
        End Try
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 50
        Me.Update()
        Thread.Sleep(2000)
        Dim scriptFile2 As String
        ' The file is written under the fax folder first and then copied into the Windows folder.
        scriptFile2 = (main.serverlocation.Text & "\SolviFen\solvifen.ini.winnt")
        Dim asLinesForScript2(2) As String
        asLinesForScript2(0) = "[Environment]"
        asLinesForScript2(1) = ("SolviFenDirectory=" & (main.serverlocation.Text & "\SolviFen\"))
        asLinesForScript2(2) = ("DBfaxspooldirectory=" & (main.serverlocation.Text & "\SolviFen\spool\"))
        Dim swExtLogFile2 As New StreamWriter(scriptFile2)
        For I As Integer = 0 To 2
            swExtLogFile2.WriteLine(asLinesForScript2(I))
        Next
        swExtLogFile2.Close()
        Dim windowsdrive As String
        Dim windowsdrivefaxini As String
        windowsdrivefaxini = (main.serverlocation.Text & "\SolviFen\solvifen.ini.winnt")
        ' SystemRoot is the Windows folder, for example C:\Windows, so the copy below lands as
        ' solvifen.ini in that folder.
        windowsdrive = Environment.GetEnvironmentVariable("SystemRoot")
        ' Overwrite is True, so an existing solvifen.ini there is replaced. The copy is not in a
        ' Try, so a write failure here ends the handler.
        My.Computer.FileSystem.CopyFile(windowsdrivefaxini, (windowsdrive & "\solvifen.ini"), True)
        Dim fax As New ProcessStartInfo
        fax.FileName = "cmd" : fax.Arguments = "/c " & Quote(main.serverlocation.Text & "\SolviFen\server.bat")
        fax.WindowStyle = ProcessWindowStyle.Hidden
        ' Process.Start does not wait. The set commands in server.bat only affect that batch's own
        ' process, so the lasting SolviFen values come from the registry writes below.
        Try : Process.Start(fax) : Catch ex As Exception : End Try
        Try
            ' Values under this machine key apply to processes started later. Processes already
            ' running, this installer included, keep their old environment.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Session Manager\Environment", "SolviFen", (main.serverlocation.Text & "\SolviFen\"))
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Session Manager\Environment", "SolviFen_SPOOL", (main.serverlocation.Text & "\SolviFen\spool\"))
        Catch ex As Exception
        End Try

        Try
            ' All three copies share one Try, so a failure on the first file skips the other two.
            ' Overwrite replaces the packaged copies that CopyDirectory placed earlier.
            My.Computer.FileSystem.CopyFile((main.serverlocation.Text & "\templic\SolviFen.exe"), (main.serverlocation.Text & "\SolviFen\bin\SolviFen.exe"), overwrite:=True)
            My.Computer.FileSystem.CopyFile((main.serverlocation.Text & "\templic\DbFaxd.exe"), (main.serverlocation.Text & "\SolviFen\bin\DbFaxd.exe"), overwrite:=True)
            My.Computer.FileSystem.CopyFile((main.serverlocation.Text & "\templic\default.id"), (main.serverlocation.Text & "\SolviFen\cover\default.id"), overwrite:=True)
        Catch ex As Exception
        End Try

        Dim dbmodem As New ProcessStartInfo
        dbmodem.FileName = Quote(Quote((main.serverlocation.Text & "\SolviFen\bin\dbmodem.exe")))
        dbmodem.WindowStyle = ProcessWindowStyle.Hidden
        ' Process.Start returns at once, so dbmodem runs alongside the following steps and its
        ' exit is never checked.
        Try : Process.Start(dbmodem) : Catch ex As Exception : End Try
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 80
        Me.Update()
        Thread.Sleep(2000)
        Dim dbfaxd As New ProcessStartInfo
        dbfaxd.FileName = Quote(Quote((main.serverlocation.Text & "\SolviFen\bin\dbfaxd.exe")))
        ' The argument is passed to the executable as given. The handler starts the process and
        ' does not wait for it.
        dbfaxd.Arguments = "-install"
        dbfaxd.WindowStyle = ProcessWindowStyle.Hidden
        Try : Process.Start(dbfaxd) : Catch ex As Exception : End Try
        Try
            Dim dbfaxinstall As String
            dbfaxinstall = (main.serverlocation.Text & "\faxinstall.bat")
            Dim asLinesForScript58(2) As String
            asLinesForScript58(0) = "cd\"
            ' cd /d changes the drive as well as the folder, so the relative bin\ path on the next
            ' line resolves under the fax folder.
            asLinesForScript58(1) = ("cd /d " & (main.serverlocation.Text & "\SolviFen"))
            asLinesForScript58(2) = ("bin\dbcsfaxserver.exe -install ""SolviFen: Connection Server"" 31415@any " & main.serverlocation.Text & "\SolviFen " & main.serverlocation.Text & "\SolviFen\spool")
            ' The True argument appends. Any lines left in faxinstall.bat from an earlier run that
            ' was not cleaned up would run again before these.
            Dim swExtLogFile58 As New StreamWriter(dbfaxinstall, True)
            For I As Integer = 0 To 2
                swExtLogFile58.WriteLine(asLinesForScript58(I))
            Next
            swExtLogFile58.Close()
        Catch ex As Exception

        End Try

        Dim dbfaxbatch As New ProcessStartInfo
        dbfaxbatch.FileName = "cmd" : dbfaxbatch.Arguments = "/c " & Quote(main.serverlocation.Text & "\faxinstall.bat")
        dbfaxbatch.WindowStyle = ProcessWindowStyle.Hidden
        Try : Process.Start(dbfaxbatch) : Catch ex As Exception : End Try
        ' This fixed pause is the only gap between starting the batch and deleting it below,
        ' because Process.Start does not wait for cmd to finish.
        Thread.Sleep(2500)

        Try
            My.Computer.FileSystem.DeleteFile((main.serverlocation.Text & "\faxinstall.bat"))
        Catch ex As Exception
        End Try
        Try
            Dim obj_RegHLM As RegistryKey ' Our "starting point"  
            Dim obj_RegSubKey1 As RegistryKey ' Sub-Key  
            ' Get our "starting point"  
            obj_RegHLM = Registry.LocalMachine
            ' Create our Sub-Key  
            obj_RegSubKey1 = obj_RegHLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\dbcsfaxserver")
            ' CreateSubKey under the machine Services key creates the key if the service is not
            ' yet registered. Writing here needs administrator rights, and a failure is swallowed.
            obj_RegSubKey1.SetValue("description", "This service allows clients to have connectivity to the fax server")
            obj_RegHLM = Registry.LocalMachine
            obj_RegSubKey1 = obj_RegHLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\SolviFenScheduler")
            obj_RegSubKey1.SetValue("description", "The SolviFen Scheduler (DbFaxd) is the service which physically communicates with the modem and sends the faxes")
        Catch ex As Exception
        End Try
        Try
            Dim obj_reg_HKLM As RegistryKey ' Our "starting point"  
            Dim obj_RegSubKey4 As RegistryKey ' Sub-Key  
            obj_reg_HKLM = Registry.LocalMachine
            ' All three values go into the same Settings key, which is opened and closed again for
            ' each value.
            obj_RegSubKey4 = obj_reg_HKLM.CreateSubKey("SYSTEM\CurrentControlSet\services\dbcsfaxserver\Settings")
            obj_RegSubKey4.SetValue("SolviFen Home Dir", (main.serverlocation.Text & "\SolviFen"))
            obj_RegSubKey4.Close()
            obj_reg_HKLM = Registry.LocalMachine
            obj_RegSubKey4 = obj_reg_HKLM.CreateSubKey("SYSTEM\CurrentControlSet\services\dbcsfaxserver\Settings")
            obj_RegSubKey4.SetValue("SolviFen Spool Dir", (main.serverlocation.Text & "\SolviFen\spool"))
            obj_RegSubKey4.Close()
            obj_reg_HKLM = Registry.LocalMachine
            obj_RegSubKey4 = obj_reg_HKLM.CreateSubKey("SYSTEM\CurrentControlSet\services\dbcsfaxserver\Settings")
            obj_RegSubKey4.SetValue("Server Name", faxserver.Text)
            obj_RegSubKey4.Close()
        Catch ex As Exception
        End Try

        Try
            ' This must be the same folder as requests-path in dbserver.ini. Windows paths ignore
            ' case, so "solvifen" and "SolviFen" match. CreateDirectory does not fail if the folder
            ' already exists.
            My.Computer.FileSystem.CreateDirectory((main.serverlocation.Text & "\SolviFen\spool\server\requests"))
            My.Computer.FileSystem.CreateDirectory((main.serverlocation.Text & "\SolviFen\spool\server\response"))
        Catch ex As Exception
        End Try
        ToolStripStatusLabel1.Text = installingmessage.Text
        ToolStripToolStripProgressBar1.Value = 90
        Me.Update()
        Thread.Sleep(2000)
        ' With Wait set to True, Shell blocks until net start exits. The connection server starts
        ' first, then the scheduler by its quoted display name.
        Shell("net start dbcsfaxserver", AppWinStyle.Hide, True)
        Thread.Sleep(2500)
        Shell("net start " & Quote("SolviFen Scheduler"), AppWinStyle.Hide, True)
        Thread.Sleep(250)
        ' Whether dbarchive.key exists decides which settings file gets its fax flag switched on.
        ' Replace changes only the exact text FAXENABLED,,"NO". A file that already says YES is
        ' left as it is, and a missing file is ignored.
        Dim Exists As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\templic\dbarchive.key")
        If Exists = True Then
            Try
                Dim faxenabledarchive As String
                Dim slashfaxenabledarchive As String
                faxenabledarchive = (main.serverlocation.Text & "\DbArchive\V1_SETTINGS.def")
                slashfaxenabledarchive = "FAXENABLED,,""NO"""
                System.IO.File.WriteAllText(faxenabledarchive, System.IO.File.ReadAllText(faxenabledarchive).Replace(slashfaxenabledarchive, "FAXENABLED,,""YES"""))
            Catch ex As Exception
            End Try
        Else
            Try
                Dim faxenabledarchive As String
                Dim slashfaxenabledarchive As String
                faxenabledarchive = (main.serverlocation.Text & "\dbpdf\V1_SETTINGS.def")
                slashfaxenabledarchive = "FAXENABLED,,""NO"""
                System.IO.File.WriteAllText(faxenabledarchive, System.IO.File.ReadAllText(faxenabledarchive).Replace(slashfaxenabledarchive, "FAXENABLED,,""YES"""))
            Catch ex As Exception
            End Try
        End If
        Try
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\SolviFen\Cover")
            Thread.Sleep(500)
            ' EnglishName depends on the current regional settings. Only the exact value "United
            ' States" swaps in the source cover file.
            Dim Region As String = RegionInfo.CurrentRegion.EnglishName
            If Region = "United States" Then
                Try
                    ' The default.id copied from templic is kept under a new name. On a second run
                    ' that name already exists, so RenameFile throws and the copy below is skipped
                    ' too.
                    My.Computer.FileSystem.RenameFile(main.serverlocation.Text & "\SolviFen\Cover\default.id", "default.id.withdate")
                    ' CopyFile without overwrite works here only because the rename has just moved
                    ' the old file out of the way.
                    My.Computer.FileSystem.CopyFile(runinstallfrom & "\SolviFen Files\SolviFen\Cover\default.id", (main.serverlocation.Text & "\SolviFen\cover\default.id"))
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
        ' Only Close and Next come back on. The install button and the inputs stay disabled, so
        ' the fax step cannot be run twice from this form.
        dbfaxinstallbutton.Enabled = False
        dbfaxinstallclosebutton.Enabled = True
        dbfaxinstallnextbutton.Enabled = True

        Dim obj_reg_HKCU2 As RegistryKey ' Keep in mind that the type must match what it previously was  
        Dim obj_reg_HKCU2Folder As RegistryKey
        obj_reg_HKCU2 = Registry.CurrentUser
        obj_reg_HKCU2Folder = obj_reg_HKCU2.CreateSubKey("Software\ElviRa\X3Integration")
        ' Stores "1" in FaxServerConfig under the same current-user key that supplied the source
        ' path. This runs even if earlier swallowed steps failed.
        obj_reg_HKCU2Folder.SetValue("FaxServerConfig", "1")


        ' Whether dbcapture.key exists decides whether the wizard continues. If present, Next
        ' stays enabled and gets focus. If absent, Next is disabled and only Close remains.
        Dim Existsdbcapture As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\templic\dbcapture.key")
        If Existsdbcapture = True Then

            Dim installcompleteclientclosedbcapture As String
            ' The language text must match one of the five names exactly. Any other value leaves
            ' the message Nothing, so no completion text is shown.
            If language.languagecb.Text = "English" Then
                installcompleteclientclosedbcapture = "Operation complete. Click Next > to continue"
            ElseIf language.languagecb.Text = "Français" Then
                installcompleteclientclosedbcapture = "Opération terminée. Cliquez sur Suivant > pour continuer"
            ElseIf language.languagecb.Text = "Deutsch" Then
                installcompleteclientclosedbcapture = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"
            ElseIf language.languagecb.Text = "Español" Then
                installcompleteclientclosedbcapture = "Operación completada. Haga clic en Siguiente > para continuar"
            ElseIf language.languagecb.Text = "Português" Then
                installcompleteclientclosedbcapture = "Operação completa. Clique em Próximo > para continuar"
            End If
            dbfaxinstallnextbutton.Focus()
            ToolStripStatusLabel1.Text = installcompleteclientclosedbcapture
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()

        Else
            Dim installcompleteclientclosenotdbcapture As String
            If language.languagecb.Text = "English" Then
                installcompleteclientclosenotdbcapture = "Operation complete."
            ElseIf language.languagecb.Text = "Français" Then
                installcompleteclientclosenotdbcapture = "Opération terminée."
            ElseIf language.languagecb.Text = "Deutsch" Then
                installcompleteclientclosenotdbcapture = "Vorgang abzuschließen."
            ElseIf language.languagecb.Text = "Español" Then
                installcompleteclientclosenotdbcapture = "Operación completada."
            ElseIf language.languagecb.Text = "Português" Then
                installcompleteclientclosenotdbcapture = "Operação completa."
            End If
            dbfaxinstallnextbutton.Enabled = False
            ToolStripStatusLabel1.Text = installcompleteclientclosenotdbcapture
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next settings tab and resets the progress bar ready for that step.
    ''' </summary>
    Private Sub dbfaxinstallnextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbfaxinstallnextbutton.Click
        subtabcontrol.SelectedTab = PIASettings
        ToolStripToolStripProgressBar1.Value = 0
        Dim awaitinguserinputfaxintstall As String
        ' Uses the same exact-match language check as the install handler. An unlisted language
        ' leaves the status message unset.
        If language.languagecb.Text = "English" Then
            awaitinguserinputfaxintstall = "Awaiting user input ..."
        ElseIf language.languagecb.Text = "Français" Then
            awaitinguserinputfaxintstall = "Attente de saisies utilisateur ..."
        ElseIf language.languagecb.Text = "Deutsch" Then
            awaitinguserinputfaxintstall = "Warten auf Benutzereingaben ..."
        ElseIf language.languagecb.Text = "Español" Then
            awaitinguserinputfaxintstall = "Esperando datos introducidos por el usuario ..."
        ElseIf language.languagecb.Text = "Português" Then
            awaitinguserinputfaxintstall = "Aguardando a entrada do usuário ..."
        End If
        ToolStripStatusLabel1.Text = awaitinguserinputfaxintstall
        Me.Update()
    End Sub

End Class
