/*
 * Reads sample settings as strings from one fixed HKEY_LOCAL_MACHINE key; each public getter
 * passes its value name to a shared helper that throws when the key or the value is absent.
 */
using System;
using Microsoft.Win32;

/**
* This class reads the engine folders from the registry. It also contains information about
* registration numbers.
*/
class FreConfig
{
    private static string GetValueString(string valueName)
    {
        RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"Software\ABBYY\SDK\10\FineReader Engine\Samples\");
        if (regkey == null)
        {
            throw new Exception("Error in registry.");
        }
        // A missing key and a missing value throw the same message.
        object value = regkey.GetValue(valueName);
        if (value == null)
        {
            throw new Exception("Error in registry.");
        }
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
