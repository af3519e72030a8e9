Imports Microsoft.Win32

Module VBSamplesConfig
    '''<summary>
    '''  Reads settings from system registry
    '''</summary>
    '''<remarks>
    '''  It is done to avoid including some sample-specific 
    '''  settings to the main solution file. An ideal solution
    '''  is to define such settings in one common place for all 
    '''  languages and samples
    '''</remarks>
    Public Function GetValueString(ByVal ValueName As String) As String
        ' The key is opened read-only. A missing key and a missing value raise the same message.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\\ABBYY\\SDK\\10\\FineReader Engine\\Samples")
        If key Is Nothing Then
            Throw New Exception("Error in registry.")
        End If
        Dim ValueObj As Object = key.GetValue(ValueName)
        key.Close()
        ' GetValue returns Nothing only when the value is absent. A value that exists but is empty
        ' comes back as an empty string.
        If (ValueObj Is Nothing) Then
            Throw New Exception("Error in registry.")
        End If
        ' ToString returns non-string registry types, such as DWORD, as text.
        Return ValueObj.ToString
    End Function

    '''<summary>
    '''  Reads from registry path to folder where FRE DLLs are located
    '''</summary>
    Public Function GetFreDllFolder() As String
        Return GetValueString("DllFolder")
    End Function

    '''<summary>
    '''  Reads from registry Developer Serial Number
    '''</summary>
    Public Function GetFreDeveloperSN() As String
        Return GetValueString("Licence")
    End Function

    '''<summary>
    '''  Reads from registry path to common samples folder on local machine
    '''</summary>
    Public Function GetSamplesFolder() As String
        Return GetValueString("SamplesFolder")
    End Function
End Module
