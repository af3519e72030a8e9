' Shows a startup form that prepares a shared style folder and per-user registry settings, then
' hands control to the language dialog. The Load handler localizes the status text. The Shown
' handler does the work: it reads the X3Integration and Style keys under the current user, and if
' setup already ran and the style is Current it just fills the bar and moves on. Otherwise it
' copies the bundled styles into Common Files under Program Files or Program Files (x86), points
' the Style values there and sets InitialisedAlready to 1. It then hides itself and opens language
' modally.
Imports System
Imports System.ServiceProcess
Imports System.Environment
Imports Microsoft.Win32
Imports System.Management
Imports System.Data
Imports System.Globalization
Imports System.Threading

Public Class preconfig


    Private Sub preconfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ct As String = CultureInfo.CurrentCulture.ThreeLetterISOLanguageName

        ' Only these five three-letter codes are matched; any other culture keeps the label text
        ' set in the designer.
        If ct = "eng" Then
            preptext.Text = "Preparing to execute installer ..."
        ElseIf ct = "fra" Then
            preptext.Text = "Préparation pour exécuter l'installateur ..."
        ElseIf ct = "deu" Then
            preptext.Text = "Vorbereiten der Installer ausführen ..."
        ElseIf ct = "spa" Then
            preptext.Text = "Preparación para ejecutar instalador ..."
        ElseIf ct = "por" Then
            preptext.Text = "Preparando-se para executar instalador ..."
        End If


    End Sub

    Public Function GetOSArchitecture() As String
        Dim wmiObj As ManagementClass = Nothing
        ' Stays 32-bit when no instance has an OSArchitecture property.
        Dim retVal As String = "32-bit"
        Try
            wmiObj = New ManagementClass("Win32_OperatingSystem")
            For Each o As ManagementObject In wmiObj.GetInstances
                For Each p As PropertyData In o.Properties
                    If p.Name = "OSArchitecture" Then
                        retVal = p.Value.ToString
                        ' Exit For leaves only the property loop, and the outer loop still visits
                        ' any further instances, so the last match wins.
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            ' A failed query returns an empty string.
            retVal = String.Empty
        Finally
            If Not wmiObj Is Nothing Then wmiObj.Dispose()
        End Try
        Return retVal
    End Function

    Private Sub preconfig_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim installpreprepped As String
        Dim restoreLocation As Object

        Dim x3IntegrationRoot As RegistryKey = Registry.CurrentUser
        ' CreateSubKey opens the key or creates it, so GetValue never runs on a missing key. An
        ' absent value yields Nothing, which VB compares equal to an empty string below.
        Dim x3IntegrationKey As RegistryKey = x3IntegrationRoot.CreateSubKey("Software\ElviRa\X3Integration")
        installpreprepped = x3IntegrationKey.GetValue("InitialisedAlready")

        Dim styleRoot As RegistryKey = Registry.CurrentUser
        Dim styleKey As RegistryKey = styleRoot.CreateSubKey("Software\ElviRa\Style")
        Dim oldX3skin As String = styleKey.GetValue("Style")
        restoreLocation = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ElviRa\Style", "Style", Nothing)

        spath.Text = oldX3skin
        ' Both tests must hold for the fast path. For example, InitialisedAlready "1" with Style
        ' "Current" fills the bar, waits 4 seconds and opens the language dialog. A first run,
        ' where both values are Nothing, takes the setup branch instead. Assigning Nothing to
        ' spath.Text reads back as an empty string, so Contains does not fail.
        If installpreprepped = "1" And spath.Text.Contains("Current") Then
            ProgressBar1.Value = 100
            ' Update repaints at once because this handler runs on the UI thread and each Sleep
            ' blocks message processing. Without it the new bar value would not show before the
            ' pause.
            Me.Update()
            Thread.Sleep(4000)
            Me.Hide()
            language.ShowDialog()
        Else
            ProgressBar1.Value = 10
            Me.Update()

            ' A 64-bit Windows takes the Program Files (x86) branch.
            If Not Environment.Is64BitOperatingSystem Then
                Try


                    ' The test looks for the forms.vssf file, not the folder. When that file is
                    ' missing, the whole bundled style folder under the current working directory
                    ' is copied with overwrite on, so a partial Current folder is refilled.
                    Dim directoryExists As Boolean = My.Computer.FileSystem.FileExists("C:\Program Files\Common Files\ElviRa Shared\Styles\Current\forms.vssf")


                    If Not directoryExists Then

                        Dim cdir = Environment.CurrentDirectory
                        My.Computer.FileSystem.CopyDirectory(cdir & "\Styles\Sage", "C:\Program Files\Common Files\ElviRa Shared\Styles\Current", True)

                    End If
                    ProgressBar1.Value = 30
                    Me.Update()
                    Me.Refresh()

                    Thread.Sleep(1000)

                    Dim styleValueRoot As RegistryKey = Registry.CurrentUser
                    Dim styleValueKey As RegistryKey = styleRoot.CreateSubKey("Software\ElviRa\Style")
                    ' Style and StylePath go into the same Style key. The next run then sees
                    ' Current and takes the fast path, once InitialisedAlready is also 1.
                    styleValueKey.SetValue("Style", "Current")
                    Dim stylePathRoot As RegistryKey = Registry.CurrentUser
                    Dim stylePathKey As RegistryKey = styleRoot.CreateSubKey("Software\ElviRa\Style")
                    stylePathKey.SetValue("StylePath", "C:\Program Files\Common Files\ElviRa Shared\Styles")

                    ProgressBar1.Value = 60
                    Me.Update()
                    Me.Refresh()
                    System.Threading.Thread.Sleep(1000)
                Catch ex As Exception

                End Try

                ' The empty Catch swallows any failure in the copy or the registry writes, so the
                ' bar still runs on to 100 over about three more seconds.
                ProgressBar1.Value = 65
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 75
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 80
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 100
                Me.Update()

                Me.Update()

                Try


                    Dim isx3 As RegistryKey = Registry.CurrentUser
                    Dim tisx3 As RegistryKey = isx3.CreateSubKey("Software\ElviRa\X3Integration")
                    tisx3.SetValue("InitialisedAlready", "1")

                Catch ex As Exception

                End Try
            Else
                Try


                    ' Same steps as the 32-bit branch, with every path under Program Files (x86).
                    Dim directoryExists As Boolean = My.Computer.FileSystem.FileExists("C:\Program Files (x86)\Common Files\ElviRa Shared\Styles\Current\forms.vssf")


                    If Not directoryExists Then

                        Dim cdir = Environment.CurrentDirectory
                        My.Computer.FileSystem.CopyDirectory(cdir & "\Styles\Sage", "C:\Program Files (x86)\Common Files\ElviRa Shared\Styles\Current", True)

                    End If
                    ProgressBar1.Value = 30
                    ProgressBar1.Update()
                    Me.Update()
                    Me.Refresh()

                    Thread.Sleep(1000)

                    Dim styleValueRoot As RegistryKey = Registry.CurrentUser
                    Dim styleValueKey As RegistryKey = styleRoot.CreateSubKey("Software\ElviRa\Style")
                    styleValueKey.SetValue("Style", "Current")
                    Dim stylePathRoot As RegistryKey = Registry.CurrentUser
                    Dim stylePathKey As RegistryKey = styleRoot.CreateSubKey("Software\ElviRa\Style")
                    stylePathKey.SetValue("StylePath", "C:\Program Files (x86)\Common Files\ElviRa Shared\Styles")

                    ProgressBar1.Value = 60

                    Me.Update()
                    Me.Refresh()
                    System.Threading.Thread.Sleep(1000)
                Catch ex As Exception

                End Try

                ProgressBar1.Value = 65
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 75
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 80
                Me.Update()

                System.Threading.Thread.Sleep(1000)
                ProgressBar1.Value = 100
                Me.Update()

                Me.Update()
            End If
            ' Runs after either branch, so the flag is set even when the copy above failed.
            Try


                Dim isx3 As RegistryKey = Registry.CurrentUser
                Dim tisx3 As RegistryKey = isx3.CreateSubKey("Software\ElviRa\X3Integration")
                tisx3.SetValue("InitialisedAlready", "1")

            Catch ex As Exception

            End Try
            Me.Hide()
            language.ShowDialog()
        End If
        ' Yes on a close prompt disposes this form from inside the dialogs, where Mono posts no quit to
        ' the main loop and would lose one posted for a disposed main form: the run ends here.
        If IsDisposed Then My.Application.ApplicationContext.MainForm = Nothing : Application.ExitThread()

    End Sub

    ''' <summary>
    ''' Makes the same hand-off as the end of the Shown handler: hide this form, then block on the
    ''' modal language dialog.
    ''' </summary>
    Private Sub nextbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Hide()
        language.ShowDialog()
    End Sub


End Class
