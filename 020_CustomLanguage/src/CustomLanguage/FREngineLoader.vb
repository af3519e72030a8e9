Imports System.Runtime.InteropServices

Namespace CustomLanguage
Module FREngineLoader
#Region "Declarations"

	' The FREngine.dll exports are forwarded to the managed stand-in FREngineDll.
	Private Function GetEngineObject( _
				ByVal devSN As String, _
				ByVal opLicPathName As String, _
				ByVal opLicPassword As String, _
				ByRef engineObj As FREngine.Engine _
			) As Integer
		Return FREngine.FREngineDll.GetEngineObject(devSN, opLicPathName, opLicPassword, engineObj)
	End Function

	Private Function DeinitializeEngine() As Integer
		Return FREngine.FREngineDll.DeinitializeEngine()
	End Function

#End Region

#Region "Fields"

	Public Engine As FREngine.Engine

#End Region

#Region "Methods"

	Public Sub LoadFREngine()
		' A second call keeps the existing engine.
		If Not Engine Is Nothing Then Exit Sub

		'Sets current directory to folder from which we will load dlls ("D:" for "D:\FRE", none for "/opt/fre")
		ChDrive(IO.Path.GetPathRoot(VBSamplesConfig.GetFreDllFolder()).TrimEnd("\"c, "/"c))
		ChDir(VBSamplesConfig.GetFreDllFolder())

		Dim resultCode As Integer = GetEngineObject(VBSamplesConfig.GetFreDeveloperSN(), "", "", Engine)
		Marshal.ThrowExceptionForHR(resultCode)
	End Sub


	Public Sub UnloadFREngine()
		If Engine Is Nothing Then Exit Sub

		' All engine COM references must be released and finalized before DeinitializeEngine.
		Engine = Nothing

		System.GC.Collect()
		System.GC.WaitForPendingFinalizers()

		Dim resultCode As Long = DeinitializeEngine()
		Marshal.ThrowExceptionForHR(resultCode)
	End Sub

#End Region
End Module
End Namespace
