/*
 * Reads the engine's configuration strings from a fixed key under HKEY_LOCAL_MACHINE: the DLL
 * folder, the developer serial number and the samples folder, with each public getter reading one
 * value.
 */
using System;
using Microsoft.Win32;

//Support class - get the FREngine configuration from the HKLM key
class FreConfig
{
  static string GetValueString(string valueName)
  {
    RegistryKey key = Registry.LocalMachine.OpenSubKey("Software\\ABBYY\\SDK\\10\\FineReader Engine\\Samples\\");
    // A missing key and a missing value both throw the same generic exception, and the key is
    // closed before the value is checked.
    if (key == null)
      throw new Exception("Error in registry.");
    
    Object value = key.GetValue(valueName);
    key.Close();
    if (value == null)
      throw new Exception("Error in registry.");

    return value.ToString();
  }
  
  public static string GetDllFolder() 
  {
    return GetValueString("DllFolder");
  }

  public static string GetDeveloperSN()
  {
    return GetValueString("Licence");
  }

  public static string GetSamplesFolder() 
  {
    return GetValueString("SamplesFolder");
  }
  
}
