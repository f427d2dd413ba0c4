using System;
using Microsoft.Win32;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// A helper class which makes dealing with the registery easier in C#
    /// </summary>
    public class ModifyRegistry
    {
        /// <summary>
        /// Reads a Value from the registry.  Returns null if the specified
        /// subkey does not exist, and an empty string if the keyname does not
        /// exist in the specified registry subkey.
        /// </summary>
        /// <param name="baseRegistryKey">The base registry key where the key value can be found</param>
        /// <param name="subKey">The subkey where the key value can be found</param>
        /// <param name="KeyName">The key name</param>
        /// <returns>The value from the registry.  Null if the subkey is not found.</returns>
        public static string Read(RegistryKey baseRegistryKey, string subKey, string KeyName)
        {
            // Opening the registry key
            RegistryKey rk = baseRegistryKey;
            // Open a subKey as read-only
            RegistryKey sk1 = rk.OpenSubKey(subKey);
            // If couldn't open the subkey (doesn't exist?) return null
            if (sk1 == null)
                   return null;
            else
            {
                // If the value doesn't exist -> (null)
                object value = sk1.GetValue(KeyName.ToUpper());
                // Value names are upper-cased on both read and write, so Read and Write agree.
                // Windows matches value names without regard to case anyway.
                if (value != null)
                    return value.ToString();
                // A missing value and a value that is present but empty both come back as an empty
                // string. Only a missing subkey gives null.
                return string.Empty;
            }
        }
        
        /// <summary>
        /// Write a new Value to the registry
        /// </summary>
        /// <param name="baseRegistryKey">The base registry key where the key value can be found</param>
        /// <param name="subKey">The subkey where the key value can be found</param>
        /// <param name="KeyName">The key name</param>
        /// <param name="Value">The value to be written</param>
        /// <returns>Success or failure of the write</returns>
        public static bool Write(RegistryKey baseRegistryKey, string subKey, string KeyName, object Value)
        {
            // Any failure, such as denied access or a null KeyName, is caught and reported only as
            // false.
            try
            {
                // Setting
                RegistryKey rk = baseRegistryKey;
                // I have to use CreateSubKey 
                // (create or open it if already exits), 
                // 'cause OpenSubKey open a subKey as read-only
                RegistryKey sk1 = rk.CreateSubKey(subKey);
                // Save the value
                sk1.SetValue(KeyName.ToUpper(), Value);
                // CreateSubKey opens the subkey for writing and creates it and any missing parents
                // first.
                return true;
            }
            catch
            {
                return false;
            }
        }
    }
}
