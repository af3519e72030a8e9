Imports Microsoft.Win32
Imports Wizard = r9sp1.My.MyProject

''' <summary>The wizard's screens through their own code, on its default form instances.</summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' Full key path for Registry.GetValue and SetValue; the constructor deletes the same key under
    ''' CurrentUser, so every test starts with no stored wizard settings, and the two spellings must
    ''' stay in step.
    ''' </summary>
    Private Const SETTINGS As String = "HKEY_CURRENT_USER\Software\ElviRa\X3Integration"
    ''' <summary>
    ''' A fresh folder for each test class instance, which xUnit builds per test; the "N" format
    ''' gives 32 hex digits with no hyphens, so the name holds only letters and digits.
    ''' </summary>
    Private ReadOnly server As String = Path.Combine(Path.GetTempPath(), "r9sp1-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Passing False makes a missing key no error, as on the first run.
        Registry.CurrentUser.DeleteSubKeyTree("Software\ElviRa\X3Integration", False)
        ' Selects the first language entry, the one the language test expects to be saved as
        ' English.
        Wizard.Forms.language.languagecb.SelectedIndex = 0
    End Sub

    ''' <summary>The install media beside the tests, the server path, and the stand-in tools (PATH, their log,
    ''' %SystemRoot%) as ./start gives them; the working folder is the server path (servers.txt lands there).</summary>
    Private Sub UseServer()
        Directory.CreateDirectory(server)
        ' Stored without a trailing separator because paths are built by appending a backslash and
        ' a name to it, as the msiexec line asserted in the client install test shows.
        Registry.SetValue(SETTINGS, "X3Install", AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar))
        Registry.SetValue(SETTINGS, "ServerPath", server)
        Wizard.Forms.main.serverlocation.Text = server
        Wizard.Forms.main.clientlocation.Text = Path.Combine(server, "clients")
        Dim tools As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "InstallerTools"))
        ' PATH is process-wide and UseServer runs in many tests, so the folder is prepended only
        ' when it is not already first; the ':' separator is the Unix form.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(tools) Then Environment.SetEnvironmentVariable("PATH", tools & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("INSTALLER_TOOLS_LOG", Path.Combine(server, "tools.log"))
        ' SystemRoot points at the server folder so files the code writes to the Windows folder
        ' land there; the failing OCR test later points it at a folder that does not exist.
        Environment.SetEnvironmentVariable("SystemRoot", server)
        Environment.CurrentDirectory = server
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Moves the working folder back off the server folder before that folder is deleted below.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Assigning Nothing to a My.Forms default instance disposes it, so the next test gets
        ' freshly built screens rather than ones this test changed.
        Wizard.Forms.language = Nothing : Wizard.Forms.choice = Nothing : Wizard.Forms.main = Nothing
        Wizard.Forms.install = Nothing : Wizard.Forms.updatemode = Nothing : Wizard.Forms.mail_advanced = Nothing : Wizard.Forms.updateorupgradechoice2 = Nothing
        Wizard.Forms.newlicencing = Nothing
        Try
            If Directory.Exists(server) Then Directory.Delete(server, True)
        Catch ex As IOException ' a stand-in tool may still be writing its log
        End Try
    End Sub

    <Fact>
    Public Sub LanguageIsSavedAndServerChoiceOpensMain()
        Using screens As New Screens
            ' Runs when the choice screen is shown modally after the language screen's OK:
            ' choosing server and pressing next leads on to main, which Screens then records and
            ' hides.
            screens.Actions("choice") = Sub(f)
                                            Wizard.Forms.choice.serverchoice.Checked = True
                                            Wizard.Forms.choice.nextbutton.PerformClick()
                                        End Sub
            ' PerformClick raises Click only on a button that can be selected, so the screen is
            ' shown first; the confirmation box it raises is answered Yes by default.
            Wizard.Forms.language.Show()
            Wizard.Forms.language.okbutton.PerformClick()

            Assert.Equal("This will set the installation language as English", screens.Messages(0))
            ' Each modal screen is recorded once, in the order it appeared.
            Assert.Equal(New String() {"choice", "main"}, screens.Shown.ToArray())
            Assert.Equal("English", Registry.GetValue(SETTINGS, "language", Nothing))
            ' The language screen stores the working folder as X3Install.
            Assert.Equal(Environment.CurrentDirectory, Registry.GetValue(SETTINGS, "X3Install", Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub ChoiceRoutesExistingServerAndClient()
        ' With the server output marked configured and a server path stored, the server choice
        ' routes to the update-or-upgrade screen rather than to main, and main's server location
        ' is filled from ServerPath.
        Registry.SetValue(SETTINGS, "OutputServerConfig", "1")
        Registry.SetValue(SETTINGS, "ServerPath", server)
        Using screens As New Screens
            Wizard.Forms.choice.serverchoice.Checked = True
            ' Handle passes the form itself as sender and EventArgs.Empty, as a click would; the
            ' choice screen is never shown here, so its handler is run directly rather than
            ' through PerformClick.
            Screens.Handle(Wizard.Forms.choice, "Button1_Click")
            Assert.Equal("updateorupgradechoice2", screens.Shown(0))
            Assert.Equal(server, Wizard.Forms.main.serverlocation.Text)

            Wizard.Forms.choice.clientchoice.Checked = True
            Screens.Handle(Wizard.Forms.choice, "Button1_Click")
            ' Screens adds a name only when a different form becomes the top modal one, so main is
            ' the second entry.
            Assert.Equal("main", screens.Shown(1))
            Assert.False(Wizard.Forms.main.serverlocation.Enabled)
            ' The client route leaves main's server location locked and removes the apps-server
            ' setup tab from the install screen.
            Assert.False(Wizard.Forms.install.maintabcontrol.TabPages.ContainsKey("appsserversetup"))
        End Using
    End Sub

    <Fact>
    Public Sub MailSettingsWriteDbMailIni()
        ' Set by hand because this test does not call UseServer; X3Install points at the test
        ' output folder, which holds the install media.
        Registry.SetValue(SETTINGS, "X3Install", AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar))
        Wizard.Forms.main.serverlocation.Text = server
        Dim install = Wizard.Forms.install
        install.mailserver.Text = "localhost"
        install.mailserverport.Text = "2525"
        install.mailserveradminaddress.Text = "admin@example.org"
        install.mailserverreplyaddress.Text = "reply@example.org"
        install.deliverychoice.SelectedIndex = 0
        Using screens As New Screens
            Screens.Handle(install, "dbmailserverinstallbutton_Click")
            ' A successful apply raises no message box at all.
            Assert.Empty(screens.Messages)
        End Using

        Dim ini As String = File.ReadAllText(Path.Combine(server, "DbMail", "dbmail.ini"))
        Assert.Contains("Administrator=admin@example.org", ini)
        Assert.Contains("DefaultReplyTo=reply@example.org", ini)
        Assert.Contains("MailHost=localhost", ini)
        Assert.Contains("MailPort=2525", ini)
        ' The log path is built by appending backslash-separated names to the server path,
        ' whatever the platform's own separator.
        Assert.Contains("LogFile=" & server & "\DbMail\dbmail.log", ini)
        Assert.Equal("1", Registry.GetValue(SETTINGS, "MailServerConfig", Nothing))
    End Sub

    <Fact>
    Public Sub MailSettingsRefuseAddressesWithoutAt()
        Dim install = Wizard.Forms.install
        install.mailserver.Text = "localhost"
        install.mailserverport.Text = "25"
        ' Only the administrator address lacks an '@'; that one bad address is enough for the
        ' refusal, and the refused apply stores no MailServerConfig flag.
        install.mailserveradminaddress.Text = "admin"
        install.mailserverreplyaddress.Text = "reply@example.org"
        Using screens As New Screens
            Screens.Handle(install, "dbmailserverinstallbutton_Click")
            Assert.StartsWith("ERROR: One or more email address values are invalid.", screens.Messages(0))
        End Using
        Assert.Null(Registry.GetValue(SETTINGS, "MailServerConfig", Nothing))
    End Sub

    <Fact>
    Public Sub UpdateIsRefusedWhenAlreadyUpdated()
        ' An UPDATED value of R10 makes the update screen refuse to run again: it says so, locks
        ' its update button and leaves Back usable.
        Registry.SetValue(SETTINGS, "UPDATED", "R10")
        Dim update = Wizard.Forms.updatemode
        Using screens As New Screens
            Screens.Handle(update, "Button1_Click")
            Assert.StartsWith("This system has already been updated to R10", screens.Messages(0))
        End Using
        Assert.False(update.updatebutton.Enabled)
        Assert.True(update.backbutton.Enabled)
    End Sub
    <Fact>
    Public Sub ServerAndFolderSettingsInstallUnderServerPath()
        UseServer()
        Dim install = Wizard.Forms.install
        install.Show()
        ' The solution file is taken from the test output folder beside the other media.
        install.solutionsxmltb.Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "solution.xml")
        install.x3printservername.Text = "localhost" : install.x3printserverport.Text = "1890"
        install.x3webservername.Text = "localhost" : install.x3webserverport.Text = "80"
        install.poolaliasname.Text = "LIVE" : install.poolaliasuser.Text = "admin"
        Using screens As New Screens
            ' The server settings handler runs before the pool handler, as on screen. Between them
            ' they write the installation log, the web and PDF settings files, the SOAP request
            ' and servers.txt, and neither raises a message box.
            Screens.Handle(install, "Button3_Click")
            Screens.Handle(install, "poolinstallbutton_Click_1")
            Assert.Empty(screens.Messages)
        End Using

        Assert.Contains("Server Component Location: " & server, File.ReadAllText(Path.Combine(server, "logs", "x3installation.log")))
        ' DbWebQ.ini names this machine as the server.
        Assert.Contains("ServerName=" & Environment.MachineName, File.ReadAllText(Path.Combine(server, "Process", "EDMAPACHE", "cgi-bin", "DbWebQ.ini")))
        Assert.Contains("pool=""LIVE"" language=""ENG"" user=""admin""", File.ReadAllText(Path.Combine(server, "Process", "request.soap")))
        Assert.Contains("POOL,,""LIVE""", File.ReadAllText(Path.Combine(server, "dbpdf", "V1_SETTINGS.def")))
        ' servers.txt is read from a c:/temp folder beneath the server folder, the working folder
        ' UseServer set, and it must end with the pool alias.
        Assert.EndsWith("WSP=LIVE", File.ReadAllText(Path.Combine(server, "c:", "temp", "servers.txt")).Trim())
        Assert.Equal("1", Registry.GetValue(SETTINGS, "OutputServerConfig", Nothing))
        ' The DbLogin server name goes to HKEY_LOCAL_MACHINE and is this machine's name, not the
        ' "localhost" typed into the server fields.
        Assert.Equal(Environment.MachineName, Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbLogin", "ServerName", Nothing))
        Assert.Contains("net start EDM Apache", File.ReadAllText(Path.Combine(server, "tools.log")))
    End Sub

    <Fact>
    Public Sub ClientInstallWritesSettingsAndAsksMsiexec()
        UseServer()
        Dim install = Wizard.Forms.install
        install.Show()
        install.appsserver.Text = "appserver1"
        Using screens As New Screens
            Screens.Handle(install, "Button18_Click")
        End Using

        Assert.Equal("appserver1", Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "servername", Nothing))
        ' The test types no DbCapture port; 31450 is the value the install writes on its own.
        Assert.Equal("31450", Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\DbCapture\Settings", "serverport", Nothing))
        Dim asked As String = File.ReadAllText(Path.Combine(server, "tools.log"))
        ' The msiexec line is assembled with backslashes from X3Install and the Clients folder,
        ' and its TARGETDIR is the server path.
        Assert.Contains("msiexec /i " & AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & "\Clients\DbDepositClient.msi TARGETDIR=" & server, asked)
        Assert.Contains("DbMailAdmin.msi", asked)
    End Sub

    ''' <summary>The media here holds no Clients\plugins folder, so the admin console's plug-ins cannot be copied.</summary>
    <Fact>
    Public Sub ClientInstallThatFailsAStepSaysSoInsteadOfSuccess()
        UseServer()
        Dim install = Wizard.Forms.install
        install.Show()
        install.appsserver.Text = "appserver1"
        ' Removes the other clients' nodes by key, so the install runs only for the clients left
        ' in the tree.
        For Each other As String In New String() {"DbArchive", "SolviFen", "DbMail", "DbCapture Interactive Client", "DbCapture Admin Client"}
            install.TreeView1.Nodes.RemoveByKey(other)
        Next
        Using screens As New Screens
            Screens.Handle(install, "Button18_Click")
            ' Exactly one message box appears, and it names the plugins folder instead of
            ' reporting success.
            Assert.Contains("plugins", screens.Messages.Single())
        End Using
        ' After the failed step, the status line carries the same cause and the install button is
        ' enabled again.
        Assert.Contains("plugins", install.ToolStripStatusLabel1.Text)
        Assert.True(install.clientconfiginstallbutton.Enabled)
    End Sub

    <Fact>
    Public Sub UpdateBacksUpAndReplacesUnderServerPath()
        UseServer()
        ' Old R9 content under the server path, which the update must back up before putting the
        ' new files in place.
        Directory.CreateDirectory(Path.Combine(server, "Process"))
        File.WriteAllText(Path.Combine(server, "Process", "old.def"), "R9")
        Directory.CreateDirectory(Path.Combine(server, "dbpdf"))
        File.WriteAllText(Path.Combine(server, "dbpdf", "DBPDF.def"), "R9")
        ' The update needs the server's V1_SETTINGS.def; the copy from the media lets it run to
        ' the end.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbArchive", "Defs", "V1_SETTINGS.def"), Path.Combine(server, "dbpdf", "V1_SETTINGS.def"))
        Using screens As New Screens
            Screens.Handle(Wizard.Forms.updatemode, "Button1_Click")
        End Using
        Assert.Equal("R10", Registry.GetValue(SETTINGS, "UPDATED", Nothing))

        ' The whole Process folder is kept as Process.PRER10UPDATE with its old files, and a new
        ' Process folder holding request.soap takes its place.
        Assert.Equal("R9", File.ReadAllText(Path.Combine(server, "Process.PRER10UPDATE", "old.def")))
        Assert.True(File.Exists(Path.Combine(server, "Process", "request.soap")))
        ' DBPDF.def is backed up beside itself with the same suffix, keeping the R9 text.
        Assert.True(File.Exists(Path.Combine(server, "dbpdf", "DBPDF.def.PRER10UPDATE")))
        Assert.Equal("R9", File.ReadAllText(Path.Combine(server, "dbpdf", "DBPDF.def.PRER10UPDATE")))
    End Sub

    <Fact>
    Public Sub UpdateThatFailsShowsWhyAndFreesItsButtons()
        UseServer()
        ' No V1_SETTINGS.def is seeded here, so the update stops partway.
        Dim update = Wizard.Forms.updatemode
        Using screens As New Screens
            Screens.Handle(update, "Button1_Click")
            Assert.NotEmpty(screens.Messages)
        End Using
        Assert.Null(Registry.GetValue(SETTINGS, "UPDATED", Nothing))
        ' And, not AndAlso, so all three buttons are read, and each must be enabled again after
        ' the failure.
        Assert.True(update.updatebutton.Enabled And update.backbutton.Enabled And update.closebutton.Enabled)
    End Sub

    <Fact>
    Public Sub LicenceScreenRefusesAFolderWithoutLicences()
        ' An empty licence folder under the server path.
        Dim licences As String = Path.Combine(server, "licences")
        Directory.CreateDirectory(licences)
        ' Main's server location is set to the test folder, under which the last assertion checks
        ' that no templic folder was made.
        Wizard.Forms.main.serverlocation.Text = server
        Dim licensing = Wizard.Forms.newlicencing
        licensing.Show()
        licensing.licencelocation.Text = licences
        Using screens As New Screens
            Screens.Handle(licensing, "licencingapplybutton_Click")
            ' The refusal names the folder that was examined; Next stays disabled and no templic
            ' folder is made.
            Assert.Equal("ERROR: No licence files found in the " & licences & " folder, please try again.", screens.Messages(0))
        End Using
        Assert.False(licensing.nextbutton.Enabled)
        Assert.False(Directory.Exists(Path.Combine(server, "templic")))
    End Sub

    <Fact>
    Public Sub UpgradeRefusesAFolderWithoutLicences()
        UseServer()
        Dim licences As String = Path.Combine(server, "licences")
        Directory.CreateDirectory(licences)
        ' A new upgrade screen rather than a default instance, disposed along with the Screens at
        ' the end of the block.
        Using upgrade As New r9sp1.upgrademode, screens As New Screens
            upgrade.Show()
            ' SelectedPath is preset to the empty folder before the browse handler runs; Screens
            ' cancels the folder dialog itself, as it comes from the Windows Forms assembly.
            upgrade.FolderBrowserDialog1.SelectedPath = licences
            Screens.Handle(upgrade, "newlicencebrowse_Click")
            Assert.Equal("ERROR: No licence files found, please try again.", screens.Messages(0))
            ' After the refusal, the status line returns to waiting and Next stays disabled.
            Assert.Equal("Awaiting user input ...", upgrade.ToolStripStatusLabel1.Text)
            Assert.False(upgrade.upgradenextbutton.Enabled)
        End Using
        Assert.False(Directory.Exists(Path.Combine(server, "templic")))
    End Sub

    ''' <summary>Next begins behind the licence analysis that enables it: with no licence found, the update runs and the
    ''' install screen offers no component tab.</summary>
    <Fact>
    Public Sub UpgradeNextUpdatesAndOpensTheInstallScreen()
        UseServer()
        ' Seeds V1_SETTINGS.def from the media and an R9 DBPDF.def, so the update that Next starts
        ' can finish and leave a backup.
        Directory.CreateDirectory(Path.Combine(server, "dbpdf"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbArchive", "Defs", "V1_SETTINGS.def"), Path.Combine(server, "dbpdf", "V1_SETTINGS.def"))
        File.WriteAllText(Path.Combine(server, "dbpdf", "DBPDF.def"), "R9")
        Dim offered As New List(Of String)
        Using upgrade As New r9sp1.upgrademode, screens As New Screens
            ' Runs when the install screen is shown modally and records the names of its sub tabs;
            ' with no licence analysed, none may be offered.
            screens.Actions("install") = Sub(f)
                                             For Each tab As TabPage In DirectCast(f, r9sp1.install).subtabcontrol.TabPages
                                                 offered.Add(tab.Name)
                                             Next
                                         End Sub
            upgrade.Show()
            Screens.Handle(upgrade, "upgradenextbutton_Click")
            ' The mail advanced screen comes first, then install; Screens hides mail_advanced
            ' because no action is given for it.
            Assert.Equal(New String() {"mail_advanced", "install"}, screens.Shown.ToArray())
        End Using
        Assert.Equal("R10", Registry.GetValue(SETTINGS, "UPDATED", Nothing))
        Assert.True(File.Exists(Path.Combine(server, "Process", "request.soap")))
        Assert.Equal("R9", File.ReadAllText(Path.Combine(server, "dbpdf", "DBPDF.def.PRER10UPDATE")))
        ' The list is filled only if the install action ran, which the Shown check above confirms.
        Assert.Empty(offered)
    End Sub

    ''' <summary>Without the server's V1_SETTINGS.def the update stops: it says why, frees its buttons and opens no further screen.</summary>
    <Fact>
    Public Sub UpgradeThatFailsShowsWhyAndFreesItsButtons()
        UseServer()
        Using upgrade As New r9sp1.upgrademode, screens As New Screens
            upgrade.Show()
            ' Nothing is seeded under the server path, so the update fails before any further
            ' screen opens.
            Screens.Handle(upgrade, "upgradenextbutton_Click")
            Assert.NotEmpty(screens.Messages)
            Assert.Empty(screens.Shown)
            Assert.True(upgrade.upgradenextbutton.Enabled And upgrade.backbutton.Enabled And upgrade.closebutton.Enabled)
        End Using
        Assert.Null(Registry.GetValue(SETTINGS, "UPDATED", Nothing))
    End Sub

    <Fact>
    Public Sub MailAdvancedWritesLogoRepliesAndAuthentication()
        UseServer()
        Directory.CreateDirectory(Path.Combine(server, "dbpdf"))
        ' DBPDF.def and the DbMail template come from the media; the mail ini sits at the server
        ' root as DbMail.ini, the file the advanced screen edits.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dbpdf", "DBPDF.def"), Path.Combine(server, "dbpdf", "DBPDF.def"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbMail Files", "DbMail", "dbmail.ini"), Path.Combine(server, "DbMail.ini"))
        Dim advanced = Wizard.Forms.mail_advanced
        advanced.Show()
        advanced.logoimage.Text = "http://localhost/logo.png"
        advanced.poemail.Text = "po@example.org" : advanced.siemail.Text = "si@example.org"
        advanced.soemail.Text = "so@example.org" : advanced.sqemail.Text = "sq@example.org"
        ' The third security entry; the ini must end up with AuthMethod=LOGIN and the user name
        ' typed below.
        advanced.securitycombo.SelectedIndex = 2
        advanced.authun.Text = "mailer" : advanced.authpwd.Text = "secret"
        Using screens As New Screens
            ' The three apply handlers run in turn: the logo into DBPDF.def, the reply addresses
            ' into defaultreplyemails.ini, and the security settings into DbMail.ini.
            Screens.Handle(advanced, "maillogoadvancedapply_Click")
            Screens.Handle(advanced, "maildefreplyadvancedapply_Click")
            Screens.Handle(advanced, "mailadvancedapply_Click")
        End Using

        Dim def As String = File.ReadAllText(Path.Combine(server, "dbpdf", "DBPDF.def"))
        Assert.Contains("LOGO,,""http://localhost/logo.png""", def)
        ' The logo edit must keep PRINT_LINE at the start of a line, right after a line feed.
        Assert.Contains(vbLf & "PRINT_LINE", def)
        Assert.Contains("SQEMAILADDRESS:sq@example.org", File.ReadAllText(Path.Combine(server, "DBPDF", "cemails", "defaultreplyemails.ini")))
        Dim ini As String = File.ReadAllText(Path.Combine(server, "DbMail.ini"))
        Assert.Contains("AuthMethod=LOGIN", ini)
        Assert.Contains("AuthUsername=mailer", ini)
    End Sub

    <Fact>
    Public Sub MailAdvancedWithoutDbMailIniSaysSoAndStaysUsable()
        UseServer()
        Dim advanced = Wizard.Forms.mail_advanced
        advanced.Show()
        ' No DbMail.ini is copied here, so this apply cannot find the file it edits; afterwards
        ' the group box and Close must be usable again.
        advanced.securitycombo.SelectedIndex = 1
        Using screens As New Screens
            Screens.Handle(advanced, "mailadvancedapply_Click")
            Assert.NotEmpty(screens.Messages)
        End Using
        Assert.True(advanced.authgb.Enabled And advanced.mailadvancedclose.Enabled)
    End Sub

    <Fact>
    Public Sub ClientCheckAsksTheSignInServerForItsLicences()
        UseServer()
        ' Makes sure the per-user application-data folder exists before the check runs.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
        Dim install = Wizard.Forms.install
        install.Show()
        install.appsserver.Text = "localhost"
        Using screens As New Screens
            Screens.Handle(install, "Button20_Click")
            Assert.Empty(screens.Messages)
            ' The licence query names this machine even though "localhost" was typed as the apps
            ' server.
            Assert.Contains("DbLUQuery -s " & Environment.MachineName & " -c cal -n ", File.ReadAllText(Path.Combine(server, "tools.log")))
            ' The sign-in stand-in holds no client licence: every client leaves the tree.
            Assert.Equal(0, install.TreeView1.Nodes.Count)
            Assert.Equal("Check complete. Please select client(s) required and click Install.", install.ToolStripStatusLabel1.Text)
            Assert.True(install.clientconfiginstallbutton.Enabled)

            ' With "elsewhere" the check finds no installation: it shows a fixed message and
            ' disables the install button.
            install.appsserver.Text = "elsewhere"
            Screens.Handle(install, "Button20_Click")
            Assert.Equal("The check has failed to find an installation on elsewhere,please check the address and try again.", screens.Messages(0))
            Assert.False(install.clientconfiginstallbutton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OcrInstallNeedsNet35Sp1AndRunsThroughItsDatabaseScreen()
        Const NDP As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5"
        UseServer()
        ' Without the v3.5 key the install refuses before writing anything, which the missing
        ' watcher ini below confirms.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", False)
        Dim install = Wizard.Forms.install
        install.Show()
        install.ocrappsservertb.Text = "localhost" : install.importfolder.Text = Path.Combine(server, "import") : install.pdfpollingtb.Text = "30"
        Using screens As New Screens
            Screens.Handle(install, "Button15_Click")
            Assert.StartsWith("ERROR: Microsoft.NET Framework 3.5 SP1 has not been detected", screens.Messages(0))
        End Using
        Assert.False(File.Exists(Path.Combine(server, "dbcapturepdffilewatcher.ini")))

        ' SP set to 1 under the v3.5 key is what counts as SP1 present on the second run.
        Registry.SetValue(NDP, "SP", 1)
        Using screens As New Screens
            ' Runs when the database screen opens during the OCR install: it types an instance,
            ' runs the screen's apply handler and closes it.
            screens.Actions("ocr_sql") = Sub(f)
                                             DirectCast(f, r9sp1.ocr_sql).sql_instance_name.Text = "localhost,1"
                                             Screens.Handle(f, "Button1_Click")
                                             f.Close()
                                         End Sub
            Screens.Handle(install, "Button15_Click")
            ' The first message reports that the OCR engine is not on the media, yet the install
            ' goes on: the database screen is shown, and a later message warns that SQL setup was
            ' not completed.
            Assert.StartsWith("ERROR: ABBYY has not been found on this distribution.", screens.Messages(0))
            Assert.Contains("ocr_sql", screens.Shown)
            Assert.Contains(screens.Messages, Function(m) m.StartsWith("You have not completed the SQL setup."))
        End Using
        Dim log As String = File.ReadAllText(Path.Combine(server, "tools.log"))
        Assert.Contains("DbCapUtil.msi", log)
        ' Its batch files ask the service control stand-in for the capture services and the PDF watcher.
        Assert.Contains("sc create DbCSCaptureServerUnpack binPath= ", log)
        Assert.Contains("sc create DbCapturePDFFileWatcher binPath= ", log)
        ' The capture server's folders are written under HKEY_LOCAL_MACHINE, built from the server
        ' path with backslashes.
        Assert.Equal(server & "\DbCapture\Profile", Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "ProfileDir", Nothing))
        Assert.Equal(server & "\DbCapture\Exported", Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default", "ExportedDir", Nothing))
        ' The watcher's wait time is the 30 typed into the polling box.
        Assert.Contains("cmd1-wait-time=30", File.ReadAllText(Path.Combine(server, "dbcapturepdffilewatcher.ini")))
        ' The import folder gains a PDF/POP_INVOICE tree holding its tag file.
        Assert.True(File.Exists(Path.Combine(server, "import", "PDF", "POP_INVOICE", "INVOICEPDF.tag")))
        Assert.Equal("1", Registry.GetValue(SETTINGS, "OCRServerConfig", Nothing))
    End Sub

    ''' <summary>The PDF watcher's ini cannot be written to the Windows folder: the OCR install says why and can be run again.</summary>
    <Fact>
    Public Sub OcrInstallThatFailsShowsWhyAndFreesItsButtons()
        UseServer()
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", "SP", 1)
        ' SystemRoot is pointed at a folder that does not exist, overriding what UseServer set, so
        ' the watcher ini has nowhere to go.
        Environment.SetEnvironmentVariable("SystemRoot", Path.Combine(server, "missing"))
        Dim install = Wizard.Forms.install
        install.Show()
        install.ocrappsservertb.Text = "localhost" : install.importfolder.Text = Path.Combine(server, "import") : install.pdfpollingtb.Text = "30"
        Using screens As New Screens
            ' The database screen is simply closed, leaving its setup undone.
            screens.Actions("ocr_sql") = Sub(f) f.Close()
            Screens.Handle(install, "Button15_Click")
            Assert.Contains(screens.Messages, Function(m) m.Contains("dbcapturepdffilewatcher.ini"))
        End Using
        ' Both buttons are enabled again, and the OCR install flag is not stored.
        Assert.True(install.ocrinstallbutton.Enabled And install.ocrclosebutton.Enabled)
        Assert.Null(Registry.GetValue(SETTINGS, "OCRServerConfig", Nothing))
    End Sub

    <Fact>
    Public Sub MainExitPromptKeepsTemplicOnNoAndDeletesItOnYes()
        Directory.CreateDirectory(Path.Combine(server, "templic"))
        Dim main = Wizard.Forms.main
        Using screens As New Screens
            main.Show()
            main.serverlocation.Text = server
            ' Messages raised while showing main are dropped, so the exit prompt is the first
            ' entry.
            screens.Messages.Clear()
            ' No keeps the templic folder and the screen; Yes below deletes the folder and
            ' disposes main.
            screens.Answer = DialogResult.No
            Screens.Handle(main, "ExitToolStripMenuItem_Click")
            Assert.StartsWith("This will close the ", screens.Messages(0))
            Assert.True(Directory.Exists(Path.Combine(server, "templic")))
            Assert.False(main.IsDisposed)

            screens.Answer = DialogResult.Yes
            Screens.Handle(main, "ExitToolStripMenuItem_Click")
        End Using
        Assert.False(Directory.Exists(Path.Combine(server, "templic")))
        Assert.True(main.IsDisposed)
    End Sub

    ''' <summary>The program as it runs: Yes on the language screen's close prompt ends it (a watchdog ends a run
    ''' that hangs, as the splash does).</summary>
    <Fact>
    Public Sub YesOnAClosePromptEndsTheProgram()
        Directory.CreateDirectory(Path.Combine(server, "templic"))
        Environment.CurrentDirectory = server
        Wizard.Forms.main.serverlocation.Text = server
        Dim hung As Boolean = False
        ' A Windows Forms timer: its Tick is raised by the message loop that
        ' Wizard.Application.Run starts, 30 seconds after Start.
        Dim watchdog As New Timer With {.Interval = 30000}
        AddHandler watchdog.Tick, Sub()
                                      hung = True
                                      watchdog.Stop()
                                      ' Clears the main form and exits the thread's message loop,
                                      ' so Run returns and the test can report the hang.
                                      Wizard.Application.ApplicationContext.MainForm = Nothing
                                      Application.ExitThread()
                                  End Sub
        Using screens As New Screens
            ' Closing the language screen raises its close prompt, which Screens answers Yes.
            screens.Actions("language") = Sub(f) f.Close()
            watchdog.Start()
            ' Runs the whole program through its application framework and returns only once the
            ' program ends or the watchdog stops it.
            Wizard.Application.Run(New String() {})
            ' Handles anything still queued on the message loop before the checks.
            Application.DoEvents()
            Assert.StartsWith("This will close the ", screens.Messages(0))
        End Using
        watchdog.Dispose()
        Assert.False(hung, "the program did not end")
        ' Ending the program through that prompt also removes the templic folder from the server
        ' path set above.
        Assert.False(Directory.Exists(Path.Combine(server, "templic")))
    End Sub

    <Fact>
    Public Sub BackFromUpdateAndUpgradeGivesAWorkingChoiceScreen()
        Dim choice = Wizard.Forms.updateorupgradechoice2
        choice.Show()
        ' Both routes start from the same choice screen, each with a fresh Screens, so actions and
        ' records do not carry over.
        For Each route As RadioButton In New RadioButton() {choice.updaterb, choice.upgraderb}
            Using screens As New Screens
                ' Each route's screen presses its own Back as soon as it is shown modally.
                screens.Actions("updatemode") = Sub(f) Screens.Handle(f, "backbutton_Click")
                screens.Actions("upgrademode") = Sub(f) Screens.Handle(f, "backbutton_Click")
                route.Checked = True
                Screens.Handle(choice, "nextbutton_Click")
                Assert.Contains(If(route Is choice.updaterb, "updatemode", "upgrademode"), screens.Shown)
            End Using
            ' After Back, the choice screen must be visible and enabled again for the next route.
            Assert.True(choice.Visible)
            Assert.True(choice.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub DatabaseListShowsTheSqlServersOfThisMachine()
        UseServer()
        ' Mono takes the folder the list checks as one relative name.
        Directory.CreateDirectory("C:\WINDOWS\Microsoft.NET\Framework\v3.5")
        Environment.SetEnvironmentVariable("SQL_SERVER_INSTANCES", "localhost\SQLEXPRESS;sqlhost\OTHER;" & Environment.MachineName)
        Dim install = Wizard.Forms.install
        install.Show()
        Using screens As New Screens
            Screens.Handle(install, "Button4_Click")
            Assert.Empty(screens.Messages)
        End Using
        ' Cleared before the assertions, so a failing one cannot leave it set for other tests.
        Environment.SetEnvironmentVariable("SQL_SERVER_INSTANCES", Nothing)
        Assert.Equal(2, install.sql_instance_name.Items.Count)
        Assert.Equal("localhost\SQLEXPRESS", CStr(install.sql_instance_name.Items(0)))
        Assert.Equal(Environment.MachineName, CStr(install.sql_instance_name.Items(1)))
        ' The first instance found is also selected.
        Assert.Equal("localhost\SQLEXPRESS", install.sql_instance_name.Text)
    End Sub

    <Fact>
    Public Sub DatabaseInstallThatCannotCreateTheDatabaseSaysSoAndInstallsNothing()
        UseServer()
        Dim install = Wizard.Forms.install
        install.Show()
        install.dbtype.SelectedIndex = 0 : install.sql_auth_type.SelectedIndex = 0
        ' The database cannot be created on this instance, so exactly one message appears.
        install.sql_instance_name.Text = "localhost,1" : install.databasename.Text = "X3EDM_DB"
        Using screens As New Screens
            Screens.Handle(install, "database_installbutton_Click")
            Assert.Single(screens.Messages)
        End Using
        Assert.False(File.Exists(Path.Combine(server, "tools.log")), "no archive service was asked for")
        Assert.True(install.database_testconnection.Enabled And install.database_closebutton.Enabled)
    End Sub

    <Fact>
    Public Sub SplashCopiesTheStylesAndSavesThemForTheQuickPath()
        ' Removes the stored style, so the splash must copy the styles instead of taking the quick
        ' path.
        Registry.CurrentUser.DeleteSubKeyTree("Software\ElviRa\Style", False)
        ' The working folder is set to the server folder below, so the media's Styles folder is
        ' copied there.
        FileIO.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Styles"), Path.Combine(server, "Styles"))
        Environment.CurrentDirectory = server
        Using screens As New Screens
            ' The splash's Shown handler is run directly; it copies the styles and leads only to
            ' the language screen.
            Screens.Handle(Wizard.Forms.preconfig, "preconfig_Shown")
            Assert.Equal(New String() {"language"}, screens.Shown.ToArray())
        End Using
        ' The next start takes the quick path on these.
        Assert.Equal("1", Registry.GetValue(SETTINGS, "InitialisedAlready", Nothing))
        Assert.Equal("Current", Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\Style", "Style", Nothing))
        Assert.EndsWith("\Common Files\ElviRa Shared\Styles", CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\Style", "StylePath", Nothing)))
    End Sub
End Class
