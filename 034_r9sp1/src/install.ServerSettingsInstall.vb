' Performs the whole server-side install when the install button is clicked, in one long run on
' the UI thread. It reads the install source folder from the registry and copies component folders
' from it into main.serverlocation.Text, using the language chosen in language.languagecb. It then
' registers and starts the login service, runs short generated batch files, and fills placeholder
' tokens in the copied config files. What it sets up for DbPDF depends on which key files sit in
' templic. Most steps swallow their own errors, fixed sleeps pace the work, and Me.Update repaints
' the progress bar between steps.
Imports System.IO
Imports System.Security.Permissions
Imports System.Security
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports System.Xml
Imports Microsoft.Win32
Imports System.Threading
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Media
Imports SkinSoft.VisualStyler
Imports System.Configuration
Partial Public Class install
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each step runs in order on the UI thread, so the form only repaints where Me.Update is
    ''' called. The buttons are disabled before the work starts. Only Next and Close are re-enabled
    ''' at the end, so the install button cannot start a second run over folders that already exist.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serversettings_installbutton.Click
        Call INSTALLBUTTONSERVERSETTINGS()
        ToolStripStatusLabel1.Text = installingmessage.Text
        Me.Update()

        ' Derives the folders file from the solution file path. For example, "D:\src\solution.xml"
        ' becomes "D:\src\FOLDERS.xml". Replace is case-sensitive, so "Solution.xml" would be left
        ' unchanged and the load below would fail silently.
        foldersxmltb.Text = solutionsxmltb.Text
        foldersxmltb.Text = foldersxmltb.Text.Replace("solution.xml", "FOLDERS.xml")
        foldersxmltb.Refresh()
        foldersxmltb.Update()

        Dim ArchiveLicence As Boolean
        Dim CapLicence As Boolean
        Dim SolutionXmlLocation As String

        Try
            Dim doc3 As New XmlDocument
            doc3.Load(foldersxmltb.Text)
            ' Adds the ID attribute of every FOLDER element in document order. A missing or
            ' malformed file leaves the combo box with no new items, because the Catch is empty.
            Dim nodelist3 As XmlNodeList = doc3.GetElementsByTagName("FOLDER")
            For Each nodeElement3 As XmlElement In nodelist3
                poolaliascb.Items.Add(nodeElement3.GetAttribute("ID"))
            Next
        Catch ex As Exception
        End Try
        Try
            ' Items.Remove drops only the first "X3" entry and does nothing if there is none.
            poolaliascb.Items.Remove("X3")
        Catch ex As Exception
        End Try
        Try
            ' Setting the index on an empty list throws ArgumentOutOfRangeException. That is
            ' swallowed, so the combo box stays with no selection.
            poolaliascb.SelectedIndex = 0
        Catch ex As Exception
        End Try

        ' Locks the input fields from here on, so the values read from them later in the run
        ' cannot change midway.
        solutionsxmltb.Enabled = False
        x3printservername.Enabled = False
        x3printserverport.Enabled = False
        x3webservername.Enabled = False
        x3webserverport.Enabled = False

        serversettings_installbutton.Enabled = False
        serversettings_nextbutton.Enabled = False
        serversettings_closebutton.Enabled = False
        Me.Update()

        'Load the install source location from the registry
        Dim VPPKey As Microsoft.Win32.RegistryKey
        VPPKey = Registry.CurrentUser
        Dim VPPSubKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key, or creates it if it is absent. The X3Install value read here
        ' is the source root for every later copy, so it must already be set when this runs.
        VPPSubKey = VPPKey.CreateSubKey("Software\ElviRa\X3Integration")
        SolutionXmlLocation = CStr(VPPSubKey.GetValue("X3Install"))

        'Save location off to the registry for VPP later
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Registry.CurrentUser
        Dim RegSubKey As Microsoft.Win32.RegistryKey
        RegSubKey = RegKey.CreateSubKey("Software\ElviRa\X3Integration")
        ' Stores the solution file path under the same key, next to the source root read just
        ' above.
        RegSubKey.SetValue("solution.xml", solutionsxmltb.Text)

        ' This copy and the folder creation are not inside a Try. CopyDirectory without the
        ' overwrite flag throws if a target file already exists, and an exception here ends the
        ' handler with every button still disabled.
        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\DbForm", main.serverlocation.Text & "\" & "DbForm")

        My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\logs")

        Try
            ' English copies the stock DbLogin folder. Every other listed language copies its
            ' translated folder into DbLogin and then adds DbLoginServer.exe from the stock
            ' folder. One Try covers the whole chain, so a failed copy skips the rest of that
            ' branch.
            If language.languagecb.Text = "English" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\DbLogin", main.serverlocation.Text & "\" & "DbLogin")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Français" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\FRENCH\FRENCH", main.serverlocation.Text & "\" & "DbLogin")
                ' CopyFile without overwrite throws if the translated folder already holds
                ' DbLoginServer.exe. The error is swallowed, and the call that follows it in this
                ' branch is then skipped.
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Deutsch" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\GERMAN\GERMAN", main.serverlocation.Text & "\" & "DbLogin")
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Español" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\SPANISH\SPANISH", main.serverlocation.Text & "\" & "DbLogin")
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Italiano" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\ITALIAN\ITALIAN", main.serverlocation.Text & "\" & "DbLogin")
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Polski" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\POLISH\POLISH", main.serverlocation.Text & "\" & "DbLogin")
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            ElseIf language.languagecb.Text = "Português" Then
                My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\TRANSLATIONS\PORTUGUESE\PORTUGUESE", main.serverlocation.Text & "\" & "DbLogin")
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbLogin\" & "DbLoginServer.exe", main.serverlocation.Text & "\" & "DbLogin\DbLoginServer.exe")
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            End If
        Catch ex As Exception
        End Try

        Try
            ' Runs again over DbLogin and over its envs and users subfolders after the copy. It
            ' runs once more further down, after the user file has been edited.
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin\" & "envs")
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin\" & "users")
        Catch ex As Exception
        End Try

        ' Changes the culture tag in the user file from en-GB to the chosen language. English,
        ' Italiano and Polski have no edit here, so the file keeps "en-GB" for them.
        If language.languagecb.Text = "English" Then
        ElseIf language.languagecb.Text = "Français" Then
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml"
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("en-GB", "fr-FR"))
            Catch ex As Exception
            End Try
        ElseIf language.languagecb.Text = "Deutsch" Then
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml"
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("en-GB", "de-DE"))
            Catch ex As Exception

            End Try
        ElseIf language.languagecb.Text = "Español" Then
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml"
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("en-GB", "es-ES"))
            Catch ex As Exception
            End Try
        ElseIf language.languagecb.Text = "Português" Then
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml"
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("en-GB", "pt-PT"))
            Catch ex As Exception

            End Try
        End If
        Try
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin")
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin\" & "users")
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "DbLogin\" & "envs")
        Catch ex As Exception

        End Try
        ToolStripToolStripProgressBar1.Value = 16
        Me.Update()

        ' A fixed pause rather than a wait on any condition. The steps that follow do not check
        ' that the earlier work has finished.
        System.Threading.Thread.Sleep(2000)
        Dim ServerInstallname As String = "DbLogin: Authentication Server"
        Dim ServerInstallDir As String = main.serverlocation.Text & "\" & "DbLogin"
        Dim ServerInstallPort As String = "32000@any"
        Try
            Dim startInfo2 As New ProcessStartInfo()
            startInfo2.FileName = Quote(Quote(main.serverlocation.Text & "\" & "DbLogin\dbloginserver.exe"))
            ' Builds the argument string -install "DbLogin: Authentication Server" "32000@any"
            ' "<server>\DbLogin". Each part is wrapped in literal quote characters because the
            ' name and the folder can contain spaces.
            startInfo2.Arguments = "-install " & """" & ServerInstallname & """ " & """" & ServerInstallPort & """ """ & ServerInstallDir & """"
            startInfo2.WindowStyle = ProcessWindowStyle.Hidden
            ' Process.Start returns without waiting for the install to finish. The service it
            ' registers must exist before the ServiceController start below, and only the fixed
            ' sleeps keep the two apart.
            System.Diagnostics.Process.Start(startInfo2)
        Catch ex As Exception
        End Try

        Try
            Dim ServerKey As Microsoft.Win32.RegistryKey
            ServerKey = Registry.CurrentUser
            Dim ServerSubKey As Microsoft.Win32.RegistryKey
            ' The same ServerName and ServerPort values are written to the current user hive here
            ' and to the machine hive below. Port "32000" matches the port given to the -install
            ' call.
            ServerSubKey = ServerKey.CreateSubKey("Software\ElviRa\DbGreen\Settings")
            ServerSubKey.SetValue("ServerName", System.Environment.MachineName)
            ServerKey = Registry.CurrentUser
            ServerSubKey = ServerKey.CreateSubKey("Software\ElviRa\DbGreen\Settings")
            ServerSubKey.SetValue("ServerPort", "32000")
        Catch ex As Exception
        End Try
        ToolStripToolStripProgressBar1.Value = 20
        Me.Update()


        System.Threading.Thread.Sleep(3000)

        Try
            Dim ServerKey As Microsoft.Win32.RegistryKey
            ' Writing under the machine hive, including the service description under
            ' Services\DbLoginServer, needs administrator rights. Without them the first SetValue
            ' that fails throws, and every later write in this Try is skipped.
            ServerKey = Registry.LocalMachine
            Dim ServerSubKey As Microsoft.Win32.RegistryKey
            ServerSubKey = ServerKey.CreateSubKey("SOFTWARE\ElviRa\DbGreen\Settings")
            ServerSubKey.SetValue("ServerName", System.Environment.MachineName)
            ServerKey = Registry.LocalMachine
            ServerSubKey = ServerKey.CreateSubKey("SOFTWARE\ElviRa\DbGreen\Settings")
            ServerSubKey.SetValue("ServerPort", "32000")
            ServerKey = Registry.LocalMachine
            ServerSubKey = ServerKey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
            ServerSubKey.SetValue("ServerName", System.Environment.MachineName)
            ServerKey = Registry.LocalMachine
            ServerSubKey = ServerKey.CreateSubKey("SOFTWARE\ElviRa\DbLogin")
            ServerSubKey.SetValue("ServerPort", "32000")
            ServerKey = Registry.LocalMachine
            ServerSubKey = ServerKey.CreateSubKey("SYSTEM\CurrentControlSet\Services\DbLoginServer")
            ServerSubKey.SetValue("description", "DbLogin consolidates the management and configuration of the EDM products")
        Catch ex As Exception
        End Try
        Try
            ' Copies each .cal file from templic into DbLogin\CALS, overwriting files of the same
            ' name. GetFiles lists only the top level of templic. One Try covers the whole loop,
            ' so a missing source or target folder stops every remaining copy.
            For Each VrfyCalFile As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\" & "templic\", "*.cal")
                If System.IO.File.Exists(VrfyCalFile) Then
                    Dim sFilenameOnly1 As String = String.Empty
                    sFilenameOnly1 = System.IO.Path.GetFileName(VrfyCalFile)
                    Dim strOriginalFilename As String = String.Empty
                    strOriginalFilename = main.serverlocation.Text & "\" & "DbLogin\" & "CALS\" & sFilenameOnly1
                    System.IO.File.Copy(VrfyCalFile, strOriginalFilename, True)
                End If
            Next
        Catch ex As Exception
        End Try

        ' A missing dbcapture.key file leads to the DbCapture node being removed from the user
        ' file. SelectSingleNode finds only the first match, so any later DbCapture nodes stay in
        ' place.
        CapLicence = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\" & "templic\dbcapture.key")
        If CapLicence = False Then
            Try
                Dim xmldoc As New XmlDocument
                xmldoc.Load(main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml")
                Dim xmlnode1 As XmlNode
                xmlnode1 = xmldoc.SelectSingleNode("//USER/USERDATA/Live/DbCapture")
                If xmlnode1 Is Nothing Then
                Else
                    xmlnode1.ParentNode.RemoveChild(xmlnode1)
                End If
                xmldoc.Save(main.serverlocation.Text & "\" & "DbLogin\users\EE6B2802.xml")
            Catch ex As Exception
            End Try
        End If

        Try
            Dim sc = New ServiceController()
            sc.ServiceName = "dbloginserver"
            Dim timeout = New TimeSpan(0, 0, 10)
            sc.Start()
            ' WaitForStatus throws a TimeoutException if the service is not running within 10
            ' seconds. The Catch swallows it, so a service that did not start does not stop the
            ' install.
            sc.WaitForStatus(ServiceControllerStatus.Running, timeout)
            Me.Update()
        Catch ex As Exception
        End Try

        ToolStripToolStripProgressBar1.Value = 30
        Me.Update()

        System.Threading.Thread.Sleep(5000)

        Try
            ' Writes a three-line batch file that changes into the Green Meter folder and runs
            ' DbGreen.exe with the Init command against this machine. The file is run and then
            ' deleted straight after.
            Dim dbgreenstring As String = main.serverlocation.Text & "\dbgreen.bat"
            Dim objWriter As New System.IO.StreamWriter(dbgreenstring)
            Dim arrLines(2) As String
            arrLines(0) = "cd\"
            arrLines(1) = "cd /d " & Quote(main.serverlocation.Text & "\" & "DbLogin\Green Meter\")
            arrLines(2) = "DbGreen.exe -s " & System.Environment.MachineName & " -a Internal -u Administrator -p administrator -c Init"
            Dim count As Integer = 0
            Do While (count <= 2)
                objWriter.WriteLine(arrLines(count))
                count = (count + 1)
            Loop
            objWriter.Close()
            System.Threading.Thread.Sleep(500)
        Catch ex As Exception
        End Try

        Try
            ' Shell is called with Wait set to True, so the handler blocks until cmd exits. The
            ' batch file has therefore finished before the delete further down.
            Shell("cmd /c " & Quote(main.serverlocation.Text & "\dbgreen.bat"), AppWinStyle.Hide, True)
        Catch ex As Exception
        End Try
        System.Threading.Thread.Sleep(2000)
        Try
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\dbgreen.bat")
        Catch ex As Exception
        End Try

        ' These copies are not guarded by a Try, so an error here ends the handler. The Process
        ' folder copied here is what the PATH entries, the web server batch file and the token
        ' loops below all work on.
        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\dbpdf", main.serverlocation.Text & "\dbpdf")
        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\Documentation", main.serverlocation.Text & "\Documentation")
        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\Process", main.serverlocation.Text & "\Process")
        PermissionsAllFilesInFolder(main.serverlocation.Text & "\Process")
        ToolStripToolStripProgressBar1.Value = 40
        Me.Update()
        System.Threading.Thread.Sleep(1000)

        Try
            Dim path As String = Environment.GetEnvironmentVariable("Path", EnvironmentVariableTarget.Machine)
            Dim UserPath As String = Environment.GetEnvironmentVariable("Path", EnvironmentVariableTarget.User)
            ' Adds the axis2c lib and services\archive folders to the machine PATH only if the lib
            ' folder is not already listed. For example, "C:\Windows;" gets the two paths appended
            ' straight on, while "C:\Windows" first gets a ";" added. Setting the machine PATH
            ' needs administrator rights, and a failure is swallowed.
            If path.Contains(main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32\lib") Then
            ElseIf path.EndsWith(";") = True Then
                Environment.SetEnvironmentVariable("Path", path & main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32\lib" & ";" & main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32\services\archive", EnvironmentVariableTarget.Machine)
            Else
                Environment.SetEnvironmentVariable("Path", path & ";" & main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32\lib" & ";" & main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32\services\archive", EnvironmentVariableTarget.Machine)
            End If
            If UserPath.Contains("C:\axis2c-bin-1.6.0-win32\lib") Then
            End If
        Catch ex As Exception
        End Try

        Try
            PermissionsAllFilesInFolder(main.serverlocation.Text)
        Catch ex As Exception
        End Try

        Try
            Dim strPath As String = main.serverlocation.Text & "\" & "Process\EDMAPACHE\conf\httpd.conf"
            ' Each of these edits rewrites the whole file, and the trailing Replace turns every
            ' backslash in it into a forward slash, not just the ones in the new path. For
            ' example, "C:/EDMAPACHE" with server location D:\Srv becomes
            ' "D:/Srv/Process/EDMAPACHE". The first match is case-sensitive on "C:/", while the
            ' two after it look for a lower-case "c:/".
            System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("C:/EDMAPACHE", main.serverlocation.Text & "\" & "Process\EDMAPACHE").Replace("\", "/"))
            System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("c:/axis2c-bin-1.6.0-win32", main.serverlocation.Text & "\" & "Process\axis2c-bin-1.6.0-win32").Replace("\", "/"))
            System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("c:/axis2.log", main.serverlocation.Text & "\" & "Process\EDMAPACHE\axis.log").Replace("\", "/"))
        Catch ex As Exception
        End Try

        Try
            Dim SrvInstPath = main.serverlocation.Text & "\EDMAPACHE.bat"
            Dim objWriter As New System.IO.StreamWriter(SrvInstPath)
            Dim arrLines(2) As String
            arrLines(0) = "cd\"
            arrLines(1) = "cd /d " & Quote(main.serverlocation.Text & "\Process\EDMAPACHE\bin")
            arrLines(2) = "httpd.exe -n " & Quote("EDM Apache") & " -k install"
            Dim count As Integer = 0
            Do While (count <= 2)
                objWriter.WriteLine(arrLines(count))
                count = (count + 1)
            Loop
            objWriter.Close()
            System.Threading.Thread.Sleep(500)
        Catch ex As Exception
        End Try

        Try
            Shell("cmd /c " & Quote(main.serverlocation.Text & "\EDMAPACHE.bat"), AppWinStyle.Hide, True)
        Catch ex As Exception
        End Try
        ToolStripToolStripProgressBar1.Value = 50
        Me.Update()

        System.Threading.Thread.Sleep(2000)
        Try
            My.Computer.FileSystem.DeleteFile(main.serverlocation.Text & "\EDMAPACHE.bat")
        Catch ex As Exception
        End Try

        System.Threading.Thread.Sleep(500)

        ' This Shell call does not wait, so the 3-second sleep after it is all the time the
        ' service gets before the config files in Process are rewritten.
        Shell("net start " & Quote("EDM Apache"), AppWinStyle.MinimizedFocus)
        System.Threading.Thread.Sleep(3000)
        ' Fills the placeholders in every file at the top level of Process, without subfolders,
        ' with one full read and write per token. [V1PATH] gets doubled backslashes, so D:\Srv
        ' becomes D:\\Srv. Port 31491 matches the DBQ entry in servers.txt and the port written
        ' into DbWebQ.ini.
        For Each TokenConfig As String In System.IO.Directory.GetFiles((main.serverlocation.Text & "\" & "Process\").Replace("\", Path.DirectorySeparatorChar), "*.*")
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[PROCESSPATH]", main.serverlocation.Text & "\Process"))
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[APPSERVER]", System.Environment.MachineName))
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[APPSERVERPORT]", "31491"))
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[WEBSERVER]", x3webservername.Text))
            System.IO.File.WriteAllText(TokenConfig, System.IO.File.ReadAllText(TokenConfig).Replace("[WEBSERVERPORT]", x3webserverport.Text))
        Next
        System.Threading.Thread.Sleep(500)
        ' Collapses each double backslash back to one, but only in .bat files, so batch files get
        ' plain paths after the [V1PATH] doubling above. Every "\\" in those files is affected,
        ' including one at the start of a path.
        For Each BatConfig As String In System.IO.Directory.GetFiles((main.serverlocation.Text & "\" & "Process\").Replace("\", Path.DirectorySeparatorChar), "*.bat")
            System.IO.File.WriteAllText(BatConfig, System.IO.File.ReadAllText(BatConfig).Replace("\\", "\"))
        Next
        ' The code from here to the end of the If runs only when dbarchive.key is absent. It then
        ' sets up the DbPDF output, using V1_SETTINGS.def copied from the DbArchive definitions.
        ArchiveLicence = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\" & "templic\dbarchive.key")
        Dim returnValueADLic As String
        If ArchiveLicence = True Then
            returnValueADLic = "DbArchive"
        Else
            Dim returnValueADUnLic As String = "DbPDF"

            Try
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\DbArchive\Defs\V1_SETTINGS.def", main.serverlocation.Text & "\" & "dbpdf\V1_SETTINGS.def")
            Catch ex As Exception
            End Try
            Try
                PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "dbpdf")
            Catch ex As Exception
            End Try

            ' Sets [LOCATION] to "dbpdf" in the top-level .def files of Process. The same token is
            ' filled again in the dbpdf folder's own .def files further down.
            For Each DbPdfDefConfig0 As String In System.IO.Directory.GetFiles((main.serverlocation.Text & "\" & "Process\").Replace("\", Path.DirectorySeparatorChar), "*.def")
                System.IO.File.WriteAllText(DbPdfDefConfig0, System.IO.File.ReadAllText(DbPdfDefConfig0).Replace("[LOCATION]", "dbpdf"))
            Next

            Dim CurrentCountry As String = System.Globalization.RegionInfo.CurrentRegion.EnglishName
            ' RegionInfo.CurrentRegion.EnglishName comes from the machine's regional settings, and
            ' only an exact "United States" triggers the EUR-to-US swap.
            If CurrentCountry = "United States" Then
                Try
                    Dim strPath As String = main.serverlocation.Text & "\" & "dbpdf\V1_SETTINGS.def"
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("EUR", "US"))
                Catch ex As Exception
                End Try
            End If

            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "dbpdf\V1_SETTINGS.def"
                ' Replaces every occurrence of "EDM" anywhere in the file, not only whole words.
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("EDM", "EDD"))
            Catch ex As Exception
            End Try
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "dbpdf\V1_SETTINGS.def"
                ' Italiano and Polski have no branch here, so for them [LANGMARKER] stays in the
                ' file as it is.
                If language.languagecb.Text = "English" Then
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("[LANGMARKER]", "ENGLISH"))
                ElseIf language.languagecb.Text = "Français" Then
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("[LANGMARKER]", "FRENCH"))
                ElseIf language.languagecb.Text = "Deutsch" Then
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("[LANGMARKER]", "GERMAN"))
                ElseIf language.languagecb.Text = "Español" Then
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("[LANGMARKER]", "SPANISH"))
                ElseIf language.languagecb.Text = "Português" Then
                    System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("[LANGMARKER]", "PORTUGUESE"))
                End If
            Catch ex As Exception
            End Try
            Try
                ' Only the exact lower-case "c:\elvira" is matched, in .bat files at the top level
                ' of dbpdf.
                For Each bats2 As String In System.IO.Directory.GetFiles(main.serverlocation.Text & "\" & "dbpdf\", "*.bat")
                    ' The match is case-sensitive, so only the exact lower-case "c:\elvira" is
                    ' replaced.
                    System.IO.File.WriteAllText(bats2, System.IO.File.ReadAllText(bats2).Replace("c:\elvira", main.serverlocation.Text))
                Next
            Catch ex As Exception
            End Try

            Try
                ' This runs after the [V1PATH] expansion, so it matches the doubled-backslash form
                ' of the path. For example, "D:\\Srv\\DBARCHIVE" becomes "D:\\Srv\\dbpdf". Visual
                ' Basic strings have no escapes, so "\\" here is two real backslashes.
                For Each DbPdfDefConfig3 As String In System.IO.Directory.GetFiles((main.serverlocation.Text & "\" & "Process\").Replace("\", Path.DirectorySeparatorChar), "*.def")
                    System.IO.File.WriteAllText(DbPdfDefConfig3, System.IO.File.ReadAllText(DbPdfDefConfig3).Replace("\\DBARCHIVE", "\\dbpdf"))
                Next
            Catch ex As Exception
            End Try
            Try
                Dim strPath As String = main.serverlocation.Text & "\" & "dbpdf\DBPDF.def"
                System.IO.File.WriteAllText(strPath, System.IO.File.ReadAllText(strPath).Replace("\\DBARCHIVE", "\\dbpdf"))
            Catch ex As Exception
            End Try

            Try
                For Each DbPdfDefConfig As String In System.IO.Directory.GetFiles((main.serverlocation.Text & "\" & "dbpdf\").Replace("\", Path.DirectorySeparatorChar), "*.def")
                    ' Fills the tokens in the dbpdf folder's .def files. The DBARCHIVE rename in
                    ' DBPDF.def just above runs before its [V1PATH] is expanded here.
                    System.IO.File.WriteAllText(DbPdfDefConfig, System.IO.File.ReadAllText(DbPdfDefConfig).Replace("[V1PATH]", main.serverlocation.Text.Replace("\", "\\")))
                    System.IO.File.WriteAllText(DbPdfDefConfig, System.IO.File.ReadAllText(DbPdfDefConfig).Replace("[APPSERVER]", System.Environment.MachineName))
                    System.IO.File.WriteAllText(DbPdfDefConfig, System.IO.File.ReadAllText(DbPdfDefConfig).Replace("[LOCATION]", "dbpdf"))
                Next
            Catch ex As Exception
            End Try
        End If
        ToolStripToolStripProgressBar1.Value = 60
        Me.Update()
        System.Threading.Thread.Sleep(1000)

        Try
            PermissionsAllFilesInFolder(main.serverlocation.Text & "\" & "Process\EDMAPACHE\cgi-bin")
        Catch ex As Exception
        End Try
        ' These edits are not inside a Try, so a missing DbWebQ.ini ends the handler. Each Replace
        ' swaps a fixed host name, port or folder from the template for this machine's values, and
        ' the port becomes 31491.
        Dim strPath1 = main.serverlocation.Text & "\" & "Process\EDMAPACHE\cgi-bin\DbWebQ.ini"
        System.IO.File.WriteAllText(strPath1, System.IO.File.ReadAllText(strPath1).Replace("ServerName=W2K8R2ENX3V6SQL", "ServerName=" & System.Environment.MachineName))
        System.IO.File.WriteAllText(strPath1, System.IO.File.ReadAllText(strPath1).Replace("W2K8R2ENX3V6SQL:80", System.Environment.MachineName & ":31491"))
        System.IO.File.WriteAllText(strPath1, System.IO.File.ReadAllText(strPath1).Replace("D:\SAGE\SAFEX3\WEBSRV\WebTools\SOFTS\HTTPD\ADXDOCS", main.serverlocation.Text & "\" & "Process\EDMAPACHE\htdocs"))
        Dim CountryCheck As String = System.Globalization.RegionInfo.CurrentRegion.EnglishName

        If CountryCheck = "United States" Then
            ' Puts a "Locale=US" line straight after each "ViewToPDF=1", and only when the region
            ' is United States.
            System.IO.File.WriteAllText(strPath1, System.IO.File.ReadAllText(strPath1).Replace("ViewToPDF=1", "ViewToPDF=1" & vbNewLine & "Locale=US"))
        End If

        Try
            ' CopyFile without overwrite throws if DbResource.ini is already in cgi-bin. That
            ' error is swallowed, so the existing file is kept.
            If language.languagecb.Text = "English" Then
            ElseIf language.languagecb.Text = "Français" Then
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\Translations\FRENCH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
            ElseIf language.languagecb.Text = "Deutsch" Then
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\Translations\GERMAN\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
            ElseIf language.languagecb.Text = "Español" Then
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\Translations\SPANISH\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
            ElseIf language.languagecb.Text = "Português" Then
                My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\Translations\PORTUGUESE\DbResource.ini", main.serverlocation.Text & "\Process\EDMAPACHE\cgi-bin\DbResource.ini")
            End If
        Catch ex As Exception
        End Try
        Try
            Dim DbArchiveLogPath As String = main.serverlocation.Text & "\logs\DBPDFMASTERLOGFILE.csv"
            Dim FileWriter2 As System.IO.StreamWriter
            ' Opening with append set to False truncates the file, so the CSV ends up holding only
            ' this header row.
            FileWriter2 = My.Computer.FileSystem.OpenTextFileWriter(DbArchiveLogPath, False)
            FileWriter2.WriteLine(Quote("Date") & "," & Quote("Time") & "," & Quote("Document Type") & "," & Quote("Document Key") & "," & Quote("BP") & "," & Quote("User") & "," & Quote("Output Type") & "," & Quote("Output Format") & "," & Quote("Archive Status"))
            FileWriter2.Close()
        Catch ex As Exception
        End Try

        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\temp", main.serverlocation.Text & "\temp")
        My.Computer.FileSystem.CopyDirectory(SolutionXmlLocation & "\utils", main.serverlocation.Text & "\utils")
        ' Unlike the folder copies around it, this copy overwrites, so httpPost.exe is replaced
        ' even if the Process copy already brought it in.
        My.Computer.FileSystem.CopyFile(SolutionXmlLocation & "\Process\httpPost.exe", main.serverlocation.Text & "\Process\httpPost.exe", True)
        ToolStripToolStripProgressBar1.Value = 80
        Me.Update()
        System.Threading.Thread.Sleep(1000)

        Dim folderExistst As Boolean = My.Computer.FileSystem.DirectoryExists("c:\temp")
        If folderExistst = False Then
            My.Computer.FileSystem.CreateDirectory("c:\temp")
        End If

        ' Checks the same dbarchive.key file as the earlier check. With the key, servers.txt gets
        ' five lines, for example "WEB=web01:80" and "DBQ=<machine>:31491". Without it, the file
        ' gets only the PRT and PTH lines. StreamWriter replaces any earlier servers.txt.
        ArchiveLicence = My.Computer.FileSystem.FileExists(main.serverlocation.Text & "\" & "templic\dbarchive.key")

        If ArchiveLicence = True Then
            Try
                Dim TempServerfile As String = "c:\temp\servers.txt"
                Dim objWriter As New System.IO.StreamWriter(TempServerfile)
                Dim arrLines(4) As String
                arrLines(0) = "WEB=" & x3webservername.Text & ":" & x3webserverport.Text
                arrLines(1) = "DBQ=" & System.Environment.MachineName & ":31491"
                arrLines(2) = "ARC=" & System.Environment.MachineName
                arrLines(3) = "PRT=" & x3printservername.Text & ":" & x3printserverport.Text
                arrLines(4) = "PTH=" & main.serverlocation.Text
                Dim count As Integer = 0
                Do While (count <= 4)
                    objWriter.WriteLine(arrLines(count))
                    count = (count + 1)
                Loop
                objWriter.Close()
            Catch ex As Exception
            End Try
        Else
            Try
                Dim TempServerfile As String = "c:\temp\servers.txt"
                Dim objWriter As New System.IO.StreamWriter(TempServerfile)
                Dim arrLines(1) As String
                arrLines(0) = "PRT=" & x3printservername.Text & ":" & x3printserverport.Text
                arrLines(1) = "PTH=" & main.serverlocation.Text
                Dim count As Integer = 0
                Do While (count <= 1)
                    objWriter.WriteLine(arrLines(count))
                    count = (count + 1)
                Loop
                objWriter.Close()
            Catch ex As Exception
            End Try
        End If

        Try
            My.Computer.FileSystem.CreateDirectory(main.serverlocation.Text & "\" & "NOTEMAILEDORFAXED")
        Catch ex As Exception
        End Try

        Dim installationcomplete As String

        ' Italiano and Polski match no branch, so installationcomplete stays Nothing, and the
        ' status label set from it at the end shows no text.
        If language.languagecb.Text = "English" Then
            installationcomplete = "Operation complete. Click Next > to continue"
        ElseIf language.languagecb.Text = "Français" Then
            installationcomplete = "Opération terminée. Cliquez sur Suivant > pour continuer"
        ElseIf language.languagecb.Text = "Deutsch" Then
            installationcomplete = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"
        ElseIf language.languagecb.Text = "Español" Then
            installationcomplete = "Operación completada. Haga clic en Siguiente > para continuar"
        ElseIf language.languagecb.Text = "Português" Then
            installationcomplete = "Operação completa. Clique em Próximo > para continuar"
        End If


        Try
            Dim DbSetupLogFile As String = main.serverlocation.Text & "\logs\x3installation.log"
            ' Writes an 18-line summary, indexes 0 to 17, of the locations, ports, mail settings
            ' and server values entered. The loop bound must match the array size.
            Dim arrLines(17) As String

            arrLines(0) = "##############################################"
            arrLines(1) = "Server Log"
            arrLines(2) = "##############################################"
            arrLines(3) = ""
            arrLines(4) = "Server Component Location: " & main.serverlocation.Text
            arrLines(5) = "Client Component Location: " & main.clientlocation.Text
            arrLines(6) = ""
            arrLines(7) = "DbArchive Server: " & System.Environment.MachineName
            arrLines(8) = "DbArchive Write Port: 31417"
            arrLines(9) = "DbArchive Read Port: 31418"
            arrLines(10) = ""
            arrLines(11) = "Mail Server: " & mailserver.Text
            arrLines(12) = "Mail Server Admin: " & mailserveradminaddress.Text
            arrLines(13) = ""
            arrLines(14) = "X3 Webserver: " & x3webservername.Text & " on port " & x3webserverport.Text
            arrLines(15) = "Print Server: " & x3printservername.Text & " on port " & x3printserverport.Text
            arrLines(16) = ""
            arrLines(17) = "DbWebQ httpd.conf: " & main.serverlocation.Text & "\" & "Process\EDMAPACHE\conf\httpd.conf"
            Dim objWriter As New System.IO.StreamWriter(DbSetupLogFile)
            Dim count As Integer = 0
            Do While (count <= 17)
                objWriter.WriteLine(arrLines(count))
                count = (count + 1)
            Loop
            objWriter.Close()
        Catch ex As Exception
        End Try

        Try
            Dim x3trout As Microsoft.Win32.RegistryKey
            x3trout = Registry.CurrentUser
            Dim x3trin As Microsoft.Win32.RegistryKey
            x3trin = x3trout.CreateSubKey("Software\ElviRa\X3Integration")
            ' These flags under the X3Integration key record that this step finished. They are
            ' written only after all the steps above, since any exception that escaped earlier
            ' would have ended the handler before this point.
            x3trin.SetValue("OutputServerConfig", "1")
        Catch ex As Exception
        End Try
        Try
            Dim AccSxTrout As Microsoft.Win32.RegistryKey
            AccSxTrout = Registry.CurrentUser
            Dim AccSxTrin As Microsoft.Win32.RegistryKey
            AccSxTrin = AccSxTrout.CreateSubKey("Software\ElviRa\X3Integration")
            AccSxTrin.SetValue("R10COREINSTALLED", "1")
        Catch ex As Exception
        End Try

        ' Only Next and Close are re-enabled here. The install button stays disabled.
        serversettings_nextbutton.Focus()
        InstallationLogToolStripMenuItem.Visible = True
        ToolStripStatusLabel1.Text = installationcomplete
        ToolStripToolStripProgressBar1.Value = 100

        serversettings_nextbutton.Enabled = True
        serversettings_closebutton.Enabled = True

        Me.Update()

    End Sub

End Class
