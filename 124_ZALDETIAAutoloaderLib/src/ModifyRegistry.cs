using System;
using Microsoft.Win32;

namespace ZALDETIA.AutoloaderLib
{
  /// <summary>
  /// Both methods upper-case the value name, so a name written here is read back under the same
  /// spelling.
  /// </summary>
  public class ModifyRegistry
  {
    /// <summary>
    /// Returns null when the subkey does not exist and an empty string when only the value is
    /// missing. Callers can tell the two apart.
    /// </summary>
    public static string Read(RegistryKey baseRegistryKey, string subKey, string KeyName)
    {
      // Opening the registry key
      RegistryKey rk = baseRegistryKey.OpenSubKey(subKey);
      // Open a subKey as read-only
      if (rk == null)
        return null;
      // If the RegistrySubKey doesn't exist -> (null)
      else
      {
        object registryValue = rk.GetValue(KeyName.ToUpper());
        if (registryValue != null)
          return registryValue.ToString();
        else
          return string.Empty;
      }
    }

    /// <summary>
    /// Any failure is reported as false instead of an exception. The subkey is created if it is
    /// absent.
    /// </summary>
    public static bool Write(RegistryKey baseRegistryKey, string subKey, string KeyName, object Value)
    {
      try
      {
        // Setting
        RegistryKey rk = baseRegistryKey.CreateSubKey(subKey);
        // I have to use CreateSubKey 
        // (create or open it if already exits), 
        // 'cause OpenSubKey open a subKey as read-only
        rk.SetValue(KeyName.ToUpper(), Value);
        // Save the value
        return true;
      }
      catch (Exception e)
      {
        // An error occurred
        return false;
      }
    }
  }
}
