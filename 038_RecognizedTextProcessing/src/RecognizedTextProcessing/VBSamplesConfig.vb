' Reads sample settings as strings from one fixed subkey of HKEY_LOCAL_MACHINE; GetValueString
' does the lookup and the three getters each pass it a fixed value name, so a missing key or value
' reaches their callers as an exception.
Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Permissions

Imports Microsoft.Win32

Namespace RecognizedTextProcessing
Module VBSamplesConfig

    Public Function GetValueString(ByVal ValueName As String) As String

        Dim RegKey As RegistryKey

        ' Open Registry Key
        RegKey = Registry.LocalMachine.OpenSubKey("Software\\ABBYY\\SDK\\10\\FineReader Engine\\Samples")

        If (RegKey Is Nothing) Then
            ' "Error in registry." 
            Throw New Exception("Error in registry.")
        End If

        ' Get value from registry  
        Dim objValue = RegKey.GetValue(ValueName)
        ' The key is closed before the value is checked, so it is also released when the exception
        ' below is thrown.
        RegKey.Close()

        If (objValue Is Nothing) Then
            ' "Error in registry." 
            Throw New Exception("Error in registry.")
        End If

        ' ToString turns non-string registry data, such as a DWORD, into text.
        Dim Value As String = objValue.ToString

        Return Value
    End Function

    Public Function GetFreDllFolder() As String

        Dim Value = GetValueString("DllFolder")

        Return Value
    End Function


    Public Function GetFreDeveloperSN() As String

        Dim Value = GetValueString("Licence")

        Return Value
    End Function


    Public Function GetSamplesFolder() As String

        Dim Value = GetValueString("SamplesFolder")

        Return Value
    End Function

End Module
End Namespace
