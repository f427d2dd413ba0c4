using System;
using System.IO;
using System.IO.Compression;

using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Windows.Forms;

using Microsoft.Win32;
using System.Security.AccessControl;
using System.Security.Principal;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// A routines class is meant to be a collection of predefined actions.  For instance, a routines class might be
    /// a set of validation procedures that can be applied to parameters.  This routines class provides some stock
    /// procedures.
    /// </summary>
    public class HelperRoutines
    {
        #region "Property Helper Methods"
        /// <summary>
        /// This method indicates whether the specified object has been instantiated or not.
        /// </summary>
        /// <param name="TestObject">The object to test for existence (an instance).</param>
        public static bool ObjectExists(object TestObject)
        {
            // Only checks for null; it does not treat DBNull as missing.
            if (TestObject != null) { return true; }
            else { return false; }
        }
        #endregion

        #region "DataSet Helper Methods"
        /// <summary>
        /// This method determines if a particular DataSet has any Records (as opposed to just structure).
        /// </summary>
        /// <param name="oDataSet"></param>
        /// <returns></returns>
        public static bool DataSetHasRecords(DataSet oDataSet)
        {
            // True when any table holds a row, not only the first table. Callers that then read
            // Tables[0] rely on the first table being the one filled.
            if (oDataSet.Tables.Count > 0)
            {
                foreach (DataTable oWorkTable in oDataSet.Tables)
                {
                    if (oWorkTable.Rows.Count > 0) { return true; }
                }
            }
            return false;
        }

        /// <summary>
        /// This method determines the number of rows within a set of Tables.
        /// </summary>
        /// <param name="oSourceDataSet"></param>
        /// <returns></returns>
        public static int GetRowCount(DataSet oSourceDataSet)
        {
            // Returns -1, not 0, when there are no records, so callers can tell "no rows" apart
            // from a count.
            int iReturnVal = -1;

            if (DataSetHasRecords(oSourceDataSet))
            {
                iReturnVal = 0;

                foreach (DataTable oWorkTable in oSourceDataSet.Tables)
                {
                    iReturnVal = iReturnVal + oWorkTable.Rows.Count;
                }
            }

            return iReturnVal;
        }
        #endregion "DataSet Helper Methods"

        #region "DataBase Methods"
        /// <summary>
        /// Parses a connection string to determine the database name.
        /// </summary>
        /// <param name="sConnectionString">The connection string.</param>
        public static string GetDatabaseNameFromConnectionString(string sConnectionString)
        {
            // Parses the string only and never opens the connection. A malformed string throws.
            SqlConnection workConnection = new SqlConnection(sConnectionString);

            return workConnection.Database;
        }

        /// <summary>
        /// This method make sure that the passed in value is safe for passing through as a string to a SQL statement.
        /// </summary>
        /// <param name="SourceString"></param>
        /// <returns></returns>
        public static string MakeStringSQLSafe(string SourceString)
        {
            string oReturnVal=SourceString;

            // Only doubles single quotes, for use inside quoted SQL literals. A null argument
            // throws.
            oReturnVal = oReturnVal.Replace("'", "''");

            return oReturnVal;
        }

        public static VersionDetails GetVersionDetails(string Version)
        {
            VersionDetails oReturnVal=new VersionDetails();

            string[] values = Version.Split(new string[] {"."}, System.StringSplitOptions.None);

            if (values.Length == 4)
            {
                oReturnVal.Major = Convert.ToInt32(values[0]);
                oReturnVal.Minor = Convert.ToInt32(values[1]);
                oReturnVal.Build = Convert.ToInt32(values[2]);
                oReturnVal.Revision = Convert.ToInt32(values[3]);
            }

            return oReturnVal;
        }
        #endregion "DataBase Methods"

        #region Registry Methods
        /// <summary>
        /// This method will write a value to the entry within the Registry for this application.
        /// </summary>
        /// <param name="ValueItemName">The name of the entry value (key) to set.</param>
        /// <param name="ValueItemValue">The value to store in the entry.</param>
        /// <param name="ValueItemValueType">The type of value to store in the entry.  This parameter helps the Registry to store the value.</param>
        public static void WriteRegistryValue(string ValueItemName, Object ValueItemValue, RegistryValueKind ValueItemValueType)
        {
            // This section is required for accessing the registry from administrative privileges
            // Get the user identity (formatted for NT security)
            string safeuser = Environment.UserDomainName + "\\" + Environment.UserName;

            // Create a new instance of the RegistrySecurity class. This object will host the ACEs that are to be added.
            RegistrySecurity rs = new RegistrySecurity();

            // Create a new AccessRule based on a new instance of the RegistryAccessRule class
            // We're going to pass the instance our username, the right we want to grant the username, what 
            // inheritance flags are to be applied to the ACE, whether the rights are to be propagated to parent 
            // or child objects and whether we want to Allow or Deny the rights specified.
            // In this case, as an example, we're granting the user the rights to perform actions on a Registry key 
            // that pertains to this application and all of this application's subkeys.
            RegistryAccessRule rar = new RegistryAccessRule(safeuser, RegistryRights.FullControl, InheritanceFlags.ContainerInherit, 
                                                            PropagationFlags.None, AccessControlType.Allow);

            // Next we add the rule to the RegstrySecurity object we created earlier.
            rs.AddAccessRule(rar);

            // Finally, add the ACE to new Registry keys.
            RegistryKey rkWork = Microsoft.Win32.Registry.CurrentUser;
            // Opens HKCU\Software for writing; the key path below is created one level at a time.
            rkWork = rkWork.OpenSubKey("Software", true);
            // The access rule applies only to keys created here; keys that already exist keep
            // their ACLs.
            if (!ObjectExists(rkWork.OpenSubKey("FENMERO Paradigm"))) { rkWork.CreateSubKey("FENMERO Paradigm", RegistryKeyPermissionCheck.ReadWriteSubTree, rs); }
            rkWork = rkWork.OpenSubKey("FENMERO Paradigm", true);
            if (!ObjectExists(rkWork.OpenSubKey("BOM Automation Tool"))) { rkWork.CreateSubKey("BOM Automation Tool", RegistryKeyPermissionCheck.ReadWriteSubTree, rs); }
            rkWork = rkWork.OpenSubKey("BOM Automation Tool", true);
            rkWork.SetValue(ValueItemName, ValueItemValue, ValueItemValueType);

        }

        /// <summary>
        /// This method will return the string version of the value stored in the entry within the Registry for this application.
        /// </summary>
        /// <param name="ValueName">The name of the entry value (key) to retrieve.</param>
        /// <returns>The value of the entry in string form.</returns>
        public static string ReadRegistryValue(string ValueName)
        {
            string oReturnVal = "";

            // This section is required for accessing the registry from administrative privileges
            // Get the user identity (formatted for NT security)
            string safeuser = Environment.UserDomainName + "\\" + Environment.UserName;
            // Create a new instance of the RegistrySecurity class. This object will host the ACEs that are to be added.
            RegistrySecurity rs = new RegistrySecurity();
            // Create a new AccessRule based on a new instance of the RegistryAccessRule class
            // Parameters are username, rights to grant, inheritance flags, propagation flags, and if rule should Allow or Deny
            // We're granting the user the rights to perform actions on a Registry key that pertains to this application and all of this application's subkeys.
            RegistryAccessRule rar = new RegistryAccessRule(safeuser, RegistryRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow);
            // Next we add the rule to the RegstrySecurity object we created earlier.
            rs.AddAccessRule(rar);

            RegistryKey rkWork = Microsoft.Win32.Registry.CurrentUser;
            rkWork = rkWork.OpenSubKey("Software", true);
            // Nothing is created on read. A missing key or value returns an empty string, never
            // null.
            if (ObjectExists(rkWork.OpenSubKey("FENMERO Paradigm")))
            {
                rkWork = rkWork.OpenSubKey("FENMERO Paradigm", true);
                if (ObjectExists(rkWork.OpenSubKey("BOM Automation Tool")))
                {
                    rkWork = rkWork.OpenSubKey("BOM Automation Tool", true);
                    if (ObjectExists(rkWork.GetValue(ValueName))) { oReturnVal = rkWork.GetValue(ValueName).ToString(); }
                }
            }

            return oReturnVal;
        }
        #endregion Registry Methods

        #region "Application Methods"
        /// <summary>
        /// This method will 'restart' the application by throwing a special ApplicationRestartException type, which the application's main method will trap.
        /// </summary>
        public static void RestartApplication()
        {
            // Throws every time; callers do not get control back from this method.
            throw new ApplicationRestartException();
        }
        #endregion "Application Methods"

        /// <summary>
        /// Any exception, including a bad connection string, comes back as false. The timeout
        /// applies to the query only, not to the connection attempt.
        /// </summary>
        public static bool DatabaseConnectionAvailable(string ConnectionString, int TimoutLength)
        {
            bool oReturnVal = false;

            // Connect to SQL
            SqlConnection objConn = new SqlConnection(ConnectionString);
            try
            {
                objConn.Open();
                // Reading one row proves the login can query the database, not just open a
                // connection.
                SqlDataAdapter objDataAdapter = new SqlDataAdapter("SELECT TOP 1 * FROM sysobjects", objConn);
                objDataAdapter.SelectCommand.CommandTimeout = TimoutLength;
                DataSet oDataSet = new DataSet();
                objDataAdapter.Fill(oDataSet);
                oReturnVal = true;
            }
            catch (Exception)
            {
                // do nothing 
            }
            finally
            {
                objConn.Dispose();
            }
            return oReturnVal;
        }

        #region "Share Object Methods"

        /// <summary>
        /// Decryption works only when DecryptString gets the same passphrase, salt, hash algorithm,
        /// iterations, IV and key size. keySize is given in bits, so 256 gives 32 key bytes. The IV
        /// must have as many ASCII bytes as the block size, 16 bytes by default.
        /// </summary>
        public static string EncryptString(string InputString, string passPhrase, string saltValue, string hashAlgorithm, int passwordIterations, string initVector, int keySize)
        {
            // Convert strings into byte arrays.
            // Let us assume that strings only contain ASCII codes.
            // If strings include Unicode characters, use Unicode, UTF7, or UTF8 encoding.
            byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);

            // Convert our plaintext into a byte array.
            // Let us assume that plaintext contains UTF8-encoded characters.
            byte[] plainTextBytes = System.Text.Encoding.UTF8.GetBytes(InputString);

            // First, we must create a password, from which the key will be derived.
            // This password will be generated from the specified passphrase and 
            // salt value. The password will be created using the specified hash 
            // algorithm. Password creation can be done in several iterations.
            PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);

            // Use the password to generate pseudo-random bytes for the encryption
            // key. Specify the size of the key in bytes (instead of bits).
            byte[] keyBytes = password.GetBytes(keySize / 8);

            // Create uninitialized Rijndael encryption object.
            RijndaelManaged symmetricKey = new RijndaelManaged();

            // It is reasonable to set encryption mode to Cipher Block Chaining
            // (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC;

            // Generate encryptor from the existing key bytes and initialization 
            // vector. Key size will be defined based on the number of the key 
            // bytes.
            ICryptoTransform encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);

            // Define memory stream which will be used to hold encrypted data.
            MemoryStream memoryStream = new MemoryStream();

            // Define cryptographic stream (always use Write mode for encryption).
            CryptoStream cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write);
            // Start encrypting.
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);

            // Finish encrypting.
            cryptoStream.FlushFinalBlock();

            // Convert our encrypted data from a memory stream into a byte array.
            byte[] cipherTextBytes = memoryStream.ToArray();

            // Close both streams.
            memoryStream.Close();
            // The output was already taken from the memory stream, so closing in this order does
            // not lose data.
            cryptoStream.Close();

            // Convert encrypted data into a base64-encoded string.
            string cipherText = Convert.ToBase64String(cipherTextBytes);

            // Return encrypted string.
            return cipherText;
        }

        /// <summary>
        /// Text that is not valid Base64 throws a FormatException, and a wrong key or IV usually
        /// throws a CryptographicException on padding.
        /// </summary>
        public static string DecryptString(string cipherText, string passPhrase, string saltValue, string hashAlgorithm, int passwordIterations, string initVector, int keySize)
        {
            // Convert strings defining encryption key characteristics into byte
            // arrays. Let us assume that strings only contain ASCII codes.
            // If strings include Unicode characters, use Unicode, UTF7, or UTF8
            // encoding.
            byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);

            // Convert our ciphertext into a byte array.
            byte[] cipherTextBytes = Convert.FromBase64String(cipherText);

            // First, we must create a password, from which the key will be 
            // derived. This password will be generated from the specified 
            // passphrase and salt value. The password will be created using
            // the specified hash algorithm. Password creation can be done in
            // several iterations.
            PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);

            // Use the password to generate pseudo-random bytes for the encryption
            // key. Specify the size of the key in bytes (instead of bits).
            byte[] keyBytes = password.GetBytes(keySize / 8);

            // Create uninitialized Rijndael encryption object.
            RijndaelManaged symmetricKey = new RijndaelManaged();

            // It is reasonable to set encryption mode to Cipher Block Chaining
            // (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC;

            // Generate decryptor from the existing key bytes and initialization 
            // vector. Key size will be defined based on the number of the key 
            // bytes.
            ICryptoTransform decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);

            // Define memory stream which will be used to hold encrypted data.
            MemoryStream memoryStream = new MemoryStream(cipherTextBytes);

            // Define cryptographic stream (always use Read mode for decryption).
            CryptoStream cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read);

            // Since at this point we don't know what the size of decrypted data
            // will be, allocate the buffer long enough to hold ciphertext;
            // plaintext is never longer than ciphertext.
            byte[] plainTextBytes = new byte[cipherTextBytes.Length];

            // Start decrypting.
            int decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);

            // Close both streams.
            memoryStream.Close();
            // A single Read is relied on to return the whole plaintext; decryptedByteCount limits
            // the string to the bytes actually read.
            cryptoStream.Close();

            // Convert decrypted data into a string. 
            // Let us assume that the original plaintext string was UTF8-encoded.
            string plainText = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);

            // Return decrypted string.   
            return plainText;
        }
        #endregion "Share Object Methods"
    }
}
