Imports System.Runtime.InteropServices
Imports FREngine

Module FREngineLoader
    '''<summary>
    '''    Engine object instance.
    '''</summary>
    Public Engine As Engine

    ' GetEngineObject function returns a reference to the IEngine interface 
    ' of the Engine object.
    ' The FREngine.dll exports are forwarded to the managed stand-in FREngineDll.
    Private Function GetEngineObject( _
            ByVal devSN As String, _
            ByVal opLicPathName As String, _
            ByVal opLicPassword As String, _
            ByRef engineObj As Engine) As Integer
        Return FREngineDll.GetEngineObject(devSN, opLicPathName, opLicPassword, engineObj)
    End Function

    ' DeinitializeEngine function 
    Private Function DeinitializeEngine() As Integer
        Return FREngineDll.DeinitializeEngine()
    End Function


    '''<summary>
    '''  Preloads FRE DLL
    '''</summary>
    Public Sub LoadFREngine()
        ' The engine is created only once. Repeated calls keep the existing instance.
        If Not Engine Is Nothing Then
            Exit Sub
        End If
        ' ChDir does not switch drives, so the drive is changed first. For example, a folder of
        ' "D:\FRE\Bin" gives "D:", and "/opt/fre" gives "" (no drive to change).
        ChDrive(IO.Path.GetPathRoot(VBSamplesConfig.GetFreDllFolder).TrimEnd("\"c, "/"c))
        ChDir(VBSamplesConfig.GetFreDllFolder)
        Dim engineLoaderSN As String = VBSamplesConfig.GetFreDeveloperSN
        Dim opLicPath As String = ""
        Dim opLicPwd As String = ""
        Dim er As Integer = GetEngineObject(engineLoaderSN, opLicPath, opLicPwd, Engine)
        ' Does nothing for success codes. A failure HRESULT is raised as an exception.
        Marshal.ThrowExceptionForHR(er)
    End Sub

    '''<summary>
    '''  Unloads preloaded FRE DLL
    '''</summary>
    Public Sub UnloadFREngine()
        If Engine Is Nothing Then
            Return
        End If
        ' The reference is dropped and finalizers are run first, so the engine's COM objects are
        ' released before DeinitializeEngine is called.
        Engine = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Dim er As Long = DeinitializeEngine
        Marshal.ThrowExceptionForHR(CInt(er))
    End Sub
End Module
