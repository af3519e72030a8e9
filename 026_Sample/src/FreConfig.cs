using System;
using System.Linq;
using Microsoft.Win32;

/// <summary>
/// Provides a method to read information about FineReader Engine installation from the registry
/// </summary>
class FreConfig
{
    /// <summary>
    /// Get a string value from registry
    /// </summary>
    /// <param name="valueName">Name of the value</param>
    /// <returns>Value corresponding to the value name</returns>
    static private string GetValueString(string valueName)
    {
        // A missing key and a missing value throw the same message, so callers cannot tell which
        // one failed.
        RegistryKey mainKey = Registry.LocalMachine.OpenSubKey(@"Software\ABBYY\SDK\10\FineReader Engine\Samples\");
        if(mainKey == null)
            throw new Exception("Error in registry.");
        Object registryValue = mainKey.GetValue(valueName);
        if(registryValue == null)
            throw new Exception("Error in registry.");
        // Values of other registry types are turned into text with ToString; a DWORD of 10 comes
        // back as "10".
        return registryValue.ToString();
    }

    /// <summary>
    /// Get full path to the folder, containing FRE DLLs
    /// </summary>
    /// <returns>Full path to the folder, containing FRE DLLs</returns>
    static public string GetDllFolder()
    {
        return GetValueString("DllFolder");
    }

    /// <summary>
    /// Get developer serial number
    /// </summary>
    /// <returns>Developer serial number</returns>
    static public string GetDeveloperSN()
    {
        return GetValueString("Licence");
    }

    /// <summary>
    /// Get path to folder, containing samples
    /// </summary>
    /// <returns>Full path to samples folder</returns>
    static public string GetSamplesFolder()
    {
        return GetValueString("SamplesFolder");
    }
}
