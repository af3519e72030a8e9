' Reads the sample's settings as strings from named values under one fixed HKEY_LOCAL_MACHINE key:
' the engine DLL folder, the developer serial number and the samples folder.
Imports Microsoft.Win32

Namespace CustomLanguage
Module VBSamplesConfig
#Region "Methods"

	Function GetValueString(ByVal ValueName As String) As String
		Dim regKey As RegistryKey
		regKey = Registry.LocalMachine.OpenSubKey("Software\\ABBYY\\SDK\\10\\FineReader Engine\\Samples")
		If (regKey Is Nothing) Then
			Throw New Exception("Error in registry.")
		End If

		Dim regValue As Object = regKey.GetValue(ValueName)
		' Closed before the value check, so the key is released even when the next line throws.
		regKey.Close()
		If (regValue Is Nothing) Then
			Throw New Exception("Error in registry.")
		End If

		Return regValue.ToString
	End Function


	Function GetFreDllFolder() As String
		GetFreDllFolder = GetValueString("DllFolder")
	End Function

	Function GetFreDeveloperSN() As String
		GetFreDeveloperSN = GetValueString("Licence")
	End Function

	Function GetSamplesFolder() As String
		GetSamplesFolder = GetValueString("SamplesFolder")
	End Function

#End Region

End Module
End Namespace
