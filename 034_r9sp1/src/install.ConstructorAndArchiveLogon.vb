Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.ComponentModel
Imports System.Resources
Imports System.Data.SqlClient
Imports System.Reflection
Imports iniFile
Imports SkinSoft.VisualStyler
Imports System.Configuration
Imports System.ServiceProcess
Imports System.Drawing
Imports System.Security.AccessControl
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Media
Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.Management

Partial Public Class install
    Inherits System.Windows.Forms.Form

#Region "Variables"
    Private abortProgram As Boolean = False

    Public Conn As New SqlConnection

#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' This bit of code looks in the registry for a skin that is installed for this user. If one is found, replace "Controls.isl" with the full path of the one to use

        Dim registry_root As String = ""
        Dim skinName As String = ""
        Dim skinFamilyPath As String = ""

        registry_root = ""
        skinFamilyPath = ""
        skinName = ""


        registry_root = System.Configuration.ConfigurationManager.AppSettings("StyleRegistryPath")


        'ignore any errors of a invalid or blank regestry key
        Try
            ' If the key or value is missing, GetValue returns Nothing, which the empty check
            ' below treats the same as no skin installed.
            skinFamilyPath = Registry.GetValue("HKEY_CURRENT_USER" & "\" & registry_root, "StylePath", "")
            skinName = Registry.GetValue("HKEY_CURRENT_USER" & "\" & registry_root, "Style", "")

        Catch ex As Exception

        End Try


        If Not String.IsNullOrEmpty(skinFamilyPath) And Not String.IsNullOrEmpty(skinName) Then
            ' Skin folder is StylePath plus Style, e.g. "C:\Skins" and "Blue" give
            ' "C:\Skins\Blue\Forms.vssf" below.
            skinFamilyPath = Path.Combine(skinFamilyPath, skinName)

            Dim skinFilePath As String
            skinFilePath = Path.Combine(skinFamilyPath, "Controls.isl")

            Dim skinFilePathForSSVS As String
            skinFilePathForSSVS = Path.Combine(skinFamilyPath, "Forms.vssf")


            Try

                ' Only the Forms.vssf file decides whether a skin is applied. Any error while
                ' loading it is swallowed, so the form still opens with the default look.
                If File.Exists(skinFilePathForSSVS) Then
                    Dim VisualStyler1 As New VisualStyler()
                    Dim componentResourceManager1 As New ComponentResourceManager
                    'Licensing
                    Dim myResourceManager As New ResourceManager("r9sp1.skin", [Assembly].GetExecutingAssembly())
                    Dim lic As Licensing.VisualStylerLicense = Nothing
                    If Not (myResourceManager Is Nothing) Then
                        lic = CType(myResourceManager.GetObject("visualStyler1.License"), Licensing.VisualStylerLicense)
                    End If
                    ' Without a license from the r9sp1.skin resources, no style is loaded and the
                    ' user is told; the form stays unskinned.
                    If Not (lic Is Nothing) Then
                        VisualStyler1.License = lic
                        ' VisualStyler1 uses a design time license but it is possible to skin controls at runtime
                        ' without a design time license but runtime license - f.e. when end users in your app move
                        ' forms with skinned controls between monitors or when you use extenders in your DLLs

                        ' Use the CustomBackgroundPaint feature 
                        VisualStyler1.CustomBackgroundPaint = True
                        VisualStyler1.SkinSystemControls = True
                        VisualStyler1.SkinToggleButtons = True
                        VisualStyler1.SkinCommonDialogs = True
                        VisualStyler1.UseSystemFonts = False
                        VisualStyler1.GlobalExcludeTag = "XC"
                        VisualStyler1.GlobalIncludeTag = "IC"
                        VisualStyler1.ToolStripStyle = ToolStripRenderStyle.Custom
                        VisualStyler1.HookSystemDrawing = True
                        VisualStyler1.HookVisualStyles = True
                        VisualStyler1.HookSystemColors = True
                        VisualStyler1.TargetControls = CType((TargetControls.Forms Or TargetControls.Panels), TargetControls)
                        ' ByTargetControls restricts skinning to the Forms and Panels set just
                        ' above.
                        VisualStyler1.SkinMode = SkinMode.ByTargetControls
                        VisualStyler1.ShadowStyle = ShadowStyle.NonClientAreaShadow
                        VisualStyler1.LoadVisualStyle(skinFilePathForSSVS)

                    Else
                        MsgBox("Cannot load SkinSoft license")
                    End If
                End If

            Catch e As Exception


            End Try

        End If


    End Sub

    ''' <summary>
    ''' Empty sidStr means a named logon only. Otherwise a SID logon is tried first, falling back to
    ''' the named logon when it returns 0.
    ''' </summary>
    Private Sub ArchiveLogon(ByVal servername As String, ByVal serverPort As Integer, ByVal sidStr As String)
        Dim archive As New DbArchive
        Dim securityLevel As Integer
        Dim retVal As Integer

        '
        ' connect to the server
        '
        archive.DbCSConnect(servername, serverPort)

        '
        ' logon
        '
        If sidStr = "" Then
            retVal = archive.DbCSLogon("administrator", "administrator", securityLevel)
        Else

            retVal = archive.DbCSSIDLogon(sidStr)
            ' SID logon gives no security level, so the initialise branch below fires only if the
            ' fallback logon reports &H4.
            securityLevel = 0
            If retVal = 0 Then
                retVal = archive.DbCSLogon("administrator", "administrator", securityLevel)
            End If

        End If
        '
        ' if the database has not been initialised in any way, then initialise it !
        '
        If securityLevel = &H4 Then
            ' Level &H4 marks an archive never initialised. This path logs off and returns without
            ' reaching the logon-failure check.
            retVal = archive.DbCSInitialiseArchive()
            If retVal < 0 Then
                MsgBox("Error initialising archive")
                retVal = archive.DbCSLogoff()
                archive.ClearDocCache()
                ' Close does not stop this method, so the Exit Sub is needed to avoid running the
                ' remaining steps.
                Me.Close()
                Exit Sub
            End If

            retVal = archive.DbCSLogoff()
            archive.ClearDocCache()
            Exit Sub
        End If

        '
        ' if the logon failed report this to the user
        '
        If retVal = 0 Then
            ' A return of 0 here means both logon attempts failed.
            MsgBox(String.Format("Unable to logon to DbArchive server on {0} ({1})", servername, serverPort))
            Me.Close()
            Exit Sub
        End If

        '
        ' logoff
        '
        retVal = archive.DbCSLogoff()

    End Sub

    ''' <summary>
    ''' Returns WMI's OSArchitecture text. It gives "32-bit" when no instance exposes that property
    ''' and an empty string when the query fails.
    ''' </summary>
    Public Function GetOSArchitecture() As String

        Dim theManagementClass As ManagementClass = Nothing
        Dim theManagementObject As ManagementObject
        Dim theProperty As PropertyData
        Dim archi As String = "32-bit"

        Try

            theManagementClass = New ManagementClass("Win32_OperatingSystem")

            For Each theManagementObject In theManagementClass.GetInstances()

                For Each theProperty In theManagementObject.Properties

                    If theProperty.Name = "OSArchitecture" Then
                        archi = theProperty.Value.ToString()
                        ' This leaves only the property loop. Later instances, if any, would
                        ' overwrite the value.
                        Exit For
                    End If

                Next

            Next

        Catch theException As Exception
            archi = String.Empty
        Finally
            If Not (theManagementClass Is Nothing) Then
                theManagementClass.Dispose()
            End If
        End Try

        Return archi

    End Function

End Class
