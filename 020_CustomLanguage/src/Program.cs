/*
 * Reads sample configuration strings from one HKEY_LOCAL_MACHINE key and throws when the key or
 * the requested value is absent.
 */
using System;
using Microsoft.Win32;

class FreConfig {
	private static string GetValueString(string valueName) {
		RegistryKey configureKey = Registry.LocalMachine.OpenSubKey(@"Software\ABBYY\SDK\10\FineReader Engine\Samples\");
		if (configureKey == null)
			throw new Exception("Error in registry.");
		object valueValue = configureKey.GetValue(valueName);
		// The key is closed before the null check, so a missing value still releases the handle.
		configureKey.Close();
		if (valueValue == null)
			throw new Exception("Error in registry.");
		return valueValue.ToString();
	}

	public static string GetDllFolder() {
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
