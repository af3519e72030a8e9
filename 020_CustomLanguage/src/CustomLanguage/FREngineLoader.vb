Imports System.Runtime.InteropServices

Namespace CustomLanguage
Module FREngineLoader
#Region "Declarations"

	Private Declare Auto Function GetEngineObject Lib "FREngine.dll" ( _
				ByVal devSN As String, _
				ByVal opLicPathName As String, _
				ByVal opLicPassword As String, _
				ByRef engineObj As FREngine.Engine _
			) As Integer

	Private Declare Ansi Function DeinitializeEngine Lib "FREngine.dll" () As Integer

#End Region

#Region "Fields"

	Public Engine As FREngine.Engine

#End Region

#Region "Methods"

	Public Sub LoadFREngine()
		' A second call keeps the existing engine.
		If Not Engine Is Nothing Then Exit Sub

		'Sets current directory to folder from which we will load dlls
		ChDrive(Left(VBSamplesConfig.GetFreDllFolder(), 2))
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
