using System;
using Microsoft.Win32;

namespace DbArchiveLib
{
   /// <summary>
   /// Registry wrappers. Every exception is caught and written to the console only, so SaveSetting
   /// gives the caller no sign of failure.
   /// </summary>
   public class RegEdit
   {
/// <summary>
/// Save the specfied value to a registry entry. If the key does not exist, it is created.
/// </summary>
/// <param name="key">Registry key e.g. HKEY_LOCAL_MACHINE\SOFTWARE\DbImport</param>
/// <param name="name">Name of field to set e.g. appbar</param>
/// <param name="Value">Value to set e.g. 1</param>
      public static void SaveSetting(string key, string name, object Value)
      {
          try {
              // Registry.SetValue creates the key if needed. The value kind follows the runtime
              // type, so an int is stored as a DWORD.
              Registry.SetValue(key, name, Value);
          } catch (Exception e) {
              Console.WriteLine("The process failed: {0}", e.ToString());
          }
      }
      /// <summary>
      /// Save the specfied value to a registry entry as a string value. If the key does not exist, it is created.
      /// </summary>
      /// <param name="key">Registry key e.g. HKEY_LOCAL_MACHINE\SOFTWARE\DbImport</param>
      /// <param name="name">Name of field to set e.g. appbar</param>
      /// <param name="Value">Value to set e.g. 1</param>
      public static void SaveSetting(string key, string name, int Value)
      {
          try {
              // Stored as a string so that GetSetting(int) can read it back. That overload casts
              // to string, and a DWORD value there would throw and yield the default.
              Registry.SetValue(key, name, Value.ToString());
          } catch (Exception e) {
              Console.WriteLine("The process failed: {0}", e.ToString());
          }
      }

/// <summary>
/// Get a string value stored in the registry
/// </summary>
/// <param name="key">Registry key e.g. HKEY_LOCAL_MACHINE\SOFTWARE\DbImport</param>
/// <param name="ValueName">Value - the name of the value in the Registry key.</param>
/// <param name="defaultval">Value - The default (quoted) string value if no setting is read. e.g. "3" or "-debug"</param>
/// <returns>string</returns>
      public static string GetSetting(string key, string ValueName, string defaultval)
      {
          try {
              // Registry.GetValue returns null when the key is absent, and that case gives the
              // default here. A value that is not a string throws on the cast, and the
              // default is returned.
              string nval = (string)Registry.GetValue(key, ValueName, defaultval);
              if (nval == null)
                  nval = defaultval;
              return nval;
          } catch (Exception e) {
              Console.WriteLine("The process failed: {0}", e.ToString());
              return defaultval;
          }
      }

      /// <summary>
      /// Get an integer value stored in the registry
      /// </summary>
      /// <param name="key">Registry key e.g. HKEY_LOCAL_MACHINE\SOFTWARE\DbImport</param>
      /// <param name="ValueName">Value - the name of the value in the Registry key.</param>
      /// <param name="ndefaultval">Value - The default (non-quoted) numeric value if no setting is read. e.g. 3</param>
      /// <returns>integer</returns>
      public static int GetSetting(string key, string ValueName, int ndefaultval)
      {
          string nval;
          int nresult=0;
          try
          {
              // A missing key gives the default. Text that does not parse gives the default too,
              // so "abc" returns ndefaultval.
              nval = (string)Registry.GetValue(key, ValueName, ndefaultval.ToString());
              if (nval == null)
                  nresult = ndefaultval;
              else
                  if (!int.TryParse(nval, out nresult))
                      return ndefaultval;
              return nresult;
          }
          catch (Exception e)
          {
              Console.WriteLine("The process failed: {0}", e.ToString());
              return ndefaultval;
          }
      }
   }
}
