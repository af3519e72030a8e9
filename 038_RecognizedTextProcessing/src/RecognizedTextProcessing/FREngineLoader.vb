Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Permissions
Imports System.IO
Imports System.Runtime.InteropServices

Imports FREngine

Namespace RecognizedTextProcessing
    Module FREngineLoader
        Public Engine As Engine

        ' The FREngine.dll exports, forwarded to the managed stand-in FREngineDll.
        Private Function GetEngineObject(ByVal devSN As String, ByVal opLicPathName As String, ByVal opLicPassword As String, ByRef engineObj As Engine) As Integer
            Return FREngineDll.GetEngineObject(devSN, opLicPathName, opLicPassword, engineObj)
        End Function
        Private Function DeinitializeEngine() As Integer
            Return FREngineDll.DeinitializeEngine()
        End Function

        ' ---------------------------------------------------------------------
        '   LoadFREngine
        '
        '   Initializes FineReader Engine instance
        ' ---------------------------------------------------------------------
        Public Sub LoadFREngine()
            ' Repeated calls keep the existing engine, and GetEngineObject is not called a second
            ' time.
            If Engine IsNot Nothing Then
                Return
            End If

            ' Set the current folder with FREngine DLLs.
            ' The path given by the user during the installation of product
            ChDrive(Path.GetPathRoot(VBSamplesConfig.GetFreDllFolder).TrimEnd("\"c, "/"c))
            ' With the drive change above (the path root, e.g. "D:" from "D:\Engine\Bin", none
            ' from "/opt/engine"), this makes the DLL folder current so the "FREngine.dll" in the
            ' Declare statements can be found. The process stays in that folder afterwards.
            ChDir(VBSamplesConfig.GetFreDllFolder)

            Dim Error_ As Integer
            Dim sn As String = VBSamplesConfig.GetFreDeveloperSN()

            ' If you do not have a license file 
            ' then set sn variable to your developer serial number and 
            ' assign opLicPathName and opLicPassword to an empty string
            ' if your license is located in different folder assing opLicPathName to path to your
            ' license and opLicPassword to password for license.
            Error_ = GetEngineObject(sn, "", "", Engine)
            ' Failure HRESULTs become exceptions, so reaching the end of this method means the
            ' engine was created.
            Marshal.ThrowExceptionForHR(Error_)

        End Sub

        ' ---------------------------------------------------------------------
        '   UnloadFREngine
        '
        '   Releases FineReader Engine instance
        ' ---------------------------------------------------------------------
        Public Sub UnloadFREngine()

            ' Engine must be set to null before calling DeinitializeEngine
            If Engine Is Nothing Then
                ' When no engine is loaded this is a no-op, so the Finally in Go_Click can call it
                ' even after loading failed.
                Return
            End If
            ' The managed reference is dropped and finalizers are run before DeinitializeEngine.
            ' This way no COM wrapper still holds engine objects when the DLL is unloaded.
            Engine = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            ' Now we can safely unload FREngine.dll explicitly
            Dim Error_ As Long = DeinitializeEngine()
            Marshal.ThrowExceptionForHR(CInt(Error_))
        End Sub

    End Module

End Namespace
