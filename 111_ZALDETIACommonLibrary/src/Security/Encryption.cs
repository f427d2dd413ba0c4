/*
 * Encrypts and decrypts configuration text with Rijndael (AES) using a 16-character key and IV,
 * and merges sets of encrypted configuration files with plain-text override files into a single
 * CONFIGURATION document. File decryption first tries the current key and, on any failure, retries
 * with a fixed alternative key. The merge methods read overrides from the plain files first, then
 * walk the decrypted files in order. They merge connection-string values through
 * ConnectionStringMergeUtilities, and append remaining overrides at the end. GetOrderedConfigFiles
 * supplies the base-then-numbered file order those merges expect, and a separate XOR helper offers
 * a reversible character transform.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary.Security
{
    /// <summary>
    /// Holds one key/IV pair per instance, so the same instance must be used to decrypt what it
    /// encrypted; no shared static state besides the split limit.
    /// </summary>
    public class Encryption
    {
        /// <summary>
        /// Normalised to exactly 16 characters by the constructor; as 16 ASCII characters it
        /// becomes 16 UTF-8 bytes, a 128-bit Rijndael key.
        /// </summary>
        private string Key;
        /// <summary>
        /// Used only by the string-based Encrypt and DecryptFromString; the stream and file methods
        /// pass the key bytes as the IV instead.
        /// </summary>
        private string IV;
        /// <summary>
        /// Highest numbered split file GetOrderedConfigFiles looks for; splits .1 through .10 are
        /// checked and any higher number is ignored.
        /// </summary>
        private static readonly int MAX_SPLITS_FOR_CONFIG_FILES = 10;

        /// <summary>
        /// Parameterless construction chains to the one-argument constructor, which chains again to
        /// supply the default IV, so all three end in the same normalisation.
        /// </summary>
        public Encryption() : this("KEY_PLACEHOLDER_") { }
        public Encryption(string sixteenCharKey) : this(sixteenCharKey, "IV_PLACEHOLDER__") { }
        /// <summary>
        /// Fallback key tried by Decrypt and DecryptFromString when decryption with Key throws; it
        /// is used as given, without padding or truncation.
        /// </summary>
        private string Old_Key = "IV_PLACEHOLDER__";
        public Encryption(string sixteenCharKey, string sixteenCharIV)
        {
            Key = sixteenCharKey;
            IV = sixteenCharIV;

            // Short values are right-padded with '0', e.g. "abc" becomes "abc" followed by
            // thirteen '0' characters; long values keep their first 16 characters, so two keys
            // that differ only after position 16 behave identically.
            if (  Key.Length < 16) { Key = PadKey(Key);  }
            if ( Key.Length > 16) { Key = TruncateKey(Key);  }
            if (IV.Length < 16) { IV = PadKey(IV); }
            if (IV.Length > 16) { IV = TruncateKey(IV); }
        }

        /// <summary>
        /// Returns a write-mode stream that encrypts into BackingStream; the caller must close it
        /// so the final padded block is flushed, and closing it also closes BackingStream.
        /// </summary>
        public CryptoStream GetEncryptionWriterStream(Stream BackingStream)
        {
            RijndaelManaged rmEncryption = new RijndaelManaged();
            byte[] Key = Encoding.UTF8.GetBytes(this.Key);
            // The key bytes are passed as both key and IV, matching the file Decrypt and
            // GetEncryptionReaderStream, so data written here is not readable by
            // DecryptFromString.
            return new CryptoStream(BackingStream, rmEncryption.CreateEncryptor(Key, Key), CryptoStreamMode.Write);
        }
        /// <summary>
        /// Counterpart of GetEncryptionWriterStream; reading to the end strips the padding and
        /// throws CryptographicException if the key does not match.
        /// </summary>
        public CryptoStream GetEncryptionReaderStream(Stream BackingStream)
        {
            RijndaelManaged rmEncryption = new RijndaelManaged();
            byte[] Key = Encoding.UTF8.GetBytes(this.Key);
            return new CryptoStream(BackingStream, rmEncryption.CreateDecryptor(Key, Key), CryptoStreamMode.Read);
        }

        /// <summary>
        /// Writes the UTF-8 text of stringToEncrypt, encrypted, to filedest, overwriting any
        /// existing file; Decrypt(string) reads such a file back.
        /// </summary>
        public void Encrypt(string stringToEncrypt, string filedest)
        {
            FileStream fsOut = new FileStream(filedest, FileMode.Create);
            CryptoStream encryptStream = GetEncryptionWriterStream(fsOut);
            StreamWriter swEncrypt = new StreamWriter(encryptStream);
            swEncrypt.Write(stringToEncrypt);

            swEncrypt.Flush();
            // Closing the writer closes the CryptoStream beneath it, which flushes the final block
            // and closes fsOut; the extra Close on encryptStream has no further effect.
            swEncrypt.Close();
            encryptStream.Close();
        }

        public string Encrypt(string stringToEncrypt)
        {
            // Produces Base64 text that DecryptFromString can turn back into the original string,
            // since both use Key and IV and UTF-8.
            return Encrypt(stringToEncrypt, Encoding.UTF8);
        }

        /// <summary>
        /// Null or empty input returns an empty string rather than an encrypted empty block, so
        /// encrypting "" and decrypting the result are not symmetric.
        /// </summary>
        internal string Encrypt(string stringToEncrypt, Encoding encoding)
        {
            string output = "";
            if (stringToEncrypt != null && stringToEncrypt.Length > 0)
            {
                RijndaelManaged  rmCrypto = new RijndaelManaged();
                byte[] key, bytIn, IV;

                key = Encoding.UTF8.GetBytes(Key);
                IV = Encoding.UTF8.GetBytes(this.IV);
                                
                rmCrypto.Key = key;
                rmCrypto.IV = IV;
                ICryptoTransform encryptor = rmCrypto.CreateEncryptor(key, IV);

                MemoryStream fsCrypt = new MemoryStream();
                CryptoStream csEncrypt = new CryptoStream(fsCrypt, encryptor, CryptoStreamMode.Write);
                bytIn = encoding.GetBytes(stringToEncrypt);
                csEncrypt.Write(bytIn, 0, bytIn.Length);
                // FlushFinalBlock must run before ToArray, otherwise the last padded block would
                // still be inside the CryptoStream and the output would be truncated.
                csEncrypt.FlushFinalBlock();
                byte[] outbytes = fsCrypt.ToArray();
                csEncrypt.Close();
                // Rijndael's default block is 16 bytes with PKCS7 padding, so a 5-byte input
                // yields 16 cipher bytes and a 24-character Base64 string.
                output = Convert.ToBase64String(outbytes);
            }

            return output;
        }

        /// <summary>
        /// Retries with Old_Key on any exception from the first attempt; if the second attempt also
        /// throws, that exception reaches the caller.
        /// </summary>
        public string Decrypt(string filesource)
        {
            
            try
            {
                return Decrypt(filesource, false);
            }
            catch
            {
                return Decrypt(filesource, true);
            }
        }

        /// <summary>
        /// Decrypts a file written by Encrypt(string, string) and returns its text; it throws on a
        /// wrong key either through padding failure or through the replacement-character check
        /// below.
        /// </summary>
        string Decrypt(string filesource, bool UseOldKey)
        {
            FileStream fsInput;

            // The file is opened before the try block, so a missing file throws
            // FileNotFoundException here, which the public overload then retries with the old key
            // and throws again.
            fsInput = new FileStream(filesource, FileMode.Open, FileAccess.Read);
            //Declare your CryptoServiceProvider
            RijndaelManaged rmEncryption = new RijndaelManaged();

            byte[] Key;
            if (UseOldKey) Key = Encoding.UTF8.GetBytes(this.Old_Key);
            else Key = Encoding.UTF8.GetBytes(this.Key);

            //Setup your decryption code
            CryptoStream CryptStream = new CryptoStream(fsInput, rmEncryption.CreateDecryptor(Key, Key), CryptoStreamMode.Read);
            StreamReader strReader = new StreamReader(CryptStream);
            string result = "";

            // Records a padding failure recognised by its exception message; only in that case are
            // the reader and CryptoStream left unclosed and just the file stream released.
            bool BadPad = false;
            try
            {
                // StreamReader decodes the decrypted bytes, as UTF-8 unless a byte-order mark says
                // otherwise, and substitutes U+FFFD for each invalid byte sequence.
                result = strReader.ReadToEnd();
            }
            catch (CryptographicException CEx)
            {
                if (CEx.Message == "Padding is invalid and cannot be removed.") BadPad = true;
                throw;
            }
            catch
            {
                throw;
            }
            finally
            {
                if (!BadPad)
                {
                    strReader.Close();
                    strReader.Dispose();
                    CryptStream.Close();
                    CryptStream.Dispose();
                }
                fsInput.Close();
                fsInput.Dispose();
            }

            string badcharacterrepla = char.ConvertFromUtf32(0xFFFD);
            // A wrong key that still produces valid padding yields random bytes, which almost
            // always decode to some U+FFFD characters; throwing here lets the public overload fall
            // back to Old_Key.
            if (result.Contains(badcharacterrepla))
            {
                throw new Exception("Invalid characters were found.");
            }

            return result;
        }

        /// <summary>
        /// Decrypts Base64 text produced by Encrypt(string), retrying with Old_Key when the first
        /// attempt throws for any reason, including invalid Base64.
        /// </summary>
        public string DecryptFromString(string data) 
        {
            try
            {
                return DecryptFromString(data, false);
            }
            catch
            {
                return DecryptFromString(data, true);
            }
        }

        string DecryptFromString(string data, bool UseOldKey)
        {
            byte[] Key;
            if (UseOldKey) Key = Encoding.UTF8.GetBytes(this.Old_Key);
            else Key = Encoding.UTF8.GetBytes(this.Key);
            // The IV always comes from this.IV, even on the Old_Key retry; only the key changes
            // between the two attempts.
            byte[] IV = Encoding.UTF8.GetBytes(this.IV);

            byte[] dataToBeDecryptedInBytes = Convert.FromBase64String(data);

            RijndaelManaged  rmCrypto = new RijndaelManaged();

            rmCrypto.Key = Key;
            rmCrypto.IV = IV;

            ICryptoTransform cryptoDecryptor = rmCrypto.CreateDecryptor(Key, IV);

            // Define memory stream which will be used to hold encrypted data.
            MemoryStream memStreamEncryptedData = new MemoryStream(dataToBeDecryptedInBytes);

            // Define memory stream which will be used to hold decrypted data.
            CryptoStream csDecryptedData = new CryptoStream(
                memStreamEncryptedData, cryptoDecryptor, CryptoStreamMode.Read);

            // Plaintext is never longer than the ciphertext, so a buffer of the cipher length is
            // enough; unused trailing bytes stay zero.
            byte[] byDecrypted = new byte[dataToBeDecryptedInBytes.Length];

            csDecryptedData.Read(byDecrypted, 0, byDecrypted.Length);

            // Trailing zero bytes in the buffer become spaces and Trim removes them, e.g. 16
            // cipher bytes holding "hello" leave 11 zeros that disappear; this also trims any
            // leading or trailing whitespace of the original text.
            string decryptedResult = Encoding.UTF8.GetString(byDecrypted).Replace((char)0x0000, ' ').Trim();

            string badcharacterrepla = char.ConvertFromUtf32(0xFFFD);
            if (decryptedResult.Contains(badcharacterrepla))
            {
                throw new Exception("Invalid characters were found.");
            }

            csDecryptedData.Close();

            return decryptedResult;
        }

        /// <summary>
        /// Wraps the single encrypted file and single override file in lists and runs the
        /// list-based merge.
        /// </summary>
        public string DecryptAndUpdateIP(string filesource, string ipfilesource)
        {
            List<FileInfo> EncryptedFiles = new List<FileInfo>();
            EncryptedFiles.Add(new FileInfo(filesource));
            List<FileInfo> UnEncryptedFiles = new List<FileInfo>();
            UnEncryptedFiles.Add(new FileInfo(ipfilesource));
            
            return DecryptAndUpdateIP(EncryptedFiles, UnEncryptedFiles);
        }

        /// <summary>
        /// Concatenates the decrypted text of all files under one CONFIGURATION root and applies no
        /// overrides.
        /// </summary>
        public string Decrypt(List<FileInfo> EncryptedFiles)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("<CONFIGURATION>");
            // IsMatch finds the tags anywhere in a line, so any line containing an opening or
            // closing CONFIGURATION tag is dropped, not only lines consisting of just the tag.
            Regex rgx = new Regex("(<CONFIGURATION>)|(</CONFIGURATION>)", RegexOptions.IgnoreCase);

            foreach (FileInfo file in EncryptedFiles)
            {
                StringReader stringreader = new StringReader(Decrypt(file.FullName));
                while (stringreader.Peek() > -1)
                {
                    string setting = stringreader.ReadLine().Trim();

                    if (!rgx.IsMatch(setting))
                    {
                        // Lines are trimmed and appended without separators, so the result is a
                        // single line of XML.
                        sb.Append(setting);
                    }
                }
                stringreader.Close();
            }

            sb.Append("</CONFIGURATION>");
            return sb.ToString();
        }

        /// <summary>
        /// Line-based merge that expects each setting on its own line as &lt;config
        /// name="value"/&gt;; lines that do not match that pattern are copied through unchanged.
        /// </summary>
        public string DecryptAndUpdateIP(List<FileInfo> EncryptedFiles, List<FileInfo> UnEncyptedFiles)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("<CONFIGURATION>");
            Regex startEndRegEx = new Regex("(<CONFIGURATION>)|(</CONFIGURATION>)", RegexOptions.IgnoreCase);
            // Group 1 captures the setting name (word characters only) and group 2 the quoted
            // value, e.g. <config db="a;b"/> gives "db" and "a;b"; the line must match completely
            // after trimming.
            Regex regexResult = new Regex("^<config\\s*(\\w*)\\s*=\\s*\"([^\"]*)\"\\s*/>$");
            int groupKeyIndex = 1;
            int groupValueIndex = 2;

            Dictionary<string, string> unencryptedSettings = new Dictionary<string, string>();
            List<string> special_setting_names = new List<string>();
 
            // Override files are read in list order, so when a name appears in several files the
            // last value read wins.
            foreach (FileInfo unencryptedFile in UnEncyptedFiles)
            {
                StreamReader stringreader = new StreamReader(unencryptedFile.OpenRead());
                while (stringreader.Peek() > -1)
                {
                    string setting = stringreader.ReadLine().Trim();
                    Match m = regexResult.Match(setting);

                    if (m.Success)
                    {
                        if (unencryptedSettings.ContainsKey(m.Groups[groupKeyIndex].Value))
                        {
                            unencryptedSettings[m.Groups[groupKeyIndex].Value] = m.Groups[groupValueIndex].Value;
                        }
                        else
                        {
                            unencryptedSettings.Add(m.Groups[groupKeyIndex].Value, m.Groups[groupValueIndex].Value);
                        }
                    }
                }
                stringreader.Close();
            }

            foreach (FileInfo file in EncryptedFiles)
            {
                StringReader stringreader = new StringReader(Decrypt(file.FullName));
                while (stringreader.Peek() > -1)
                {
                    string setting = stringreader.ReadLine().Trim();
                    if (!startEndRegEx.IsMatch(setting))
                    {
                        Match m = regexResult.Match(setting);
                        // An encrypted line whose name has an override is never copied as is: a
                        // value with ';' is merged here, and any other value is dropped so the
                        // override is written by the final loop.
                        if (m.Success && unencryptedSettings.ContainsKey(m.Groups[groupKeyIndex].Value))
                        {
                            if (m.Groups[groupValueIndex].Value.Contains(";"))
                            {
                                sb.Append("<config ");
                                sb.Append(m.Groups[groupKeyIndex].Value);
                                sb.Append("=\"");
                                // The merge keeps the encrypted connection string's keys, lets the
                                // override's keys replace or add to them, and moves a database or
                                // initial catalog entry to the end.
                                sb.Append(ConnectionStringMergeUtilities.MergeConnectionStrings(m.Groups[groupValueIndex].Value, unencryptedSettings[m.Groups[groupKeyIndex].Value]));
                                sb.Append("\"/>");

                                // Marks the name as already written so the final loop does not
                                // emit the override a second time.
                                special_setting_names.Add(m.Groups[groupKeyIndex].Value);
                            }
                        }
                        else
                        {
                            sb.Append(setting);
                        }
                    }
                }
                stringreader.Close();
            }

            // Emits every override not consumed by a connection-string merge, including names
            // absent from the encrypted files, after all encrypted content.
            foreach (string key in unencryptedSettings.Keys)
            {
                if (!special_setting_names.Contains(key))
                {
                    sb.Append("<config ");
                    sb.Append(key);
                    sb.Append("=\"");
                    sb.Append(unencryptedSettings[key]);
                    sb.Append("\"/>");
                }
            }

            sb.Append("</CONFIGURATION>");
            return sb.ToString();
        }
        /// <summary>
        /// XML-reader version of DecryptAndUpdateIP that also reports the final name/value pairs in
        /// oConfigSettings and whole non-config elements in oSpecialConfigSettings.
        /// </summary>
        public string DecryptAndUpdateIPWithXmlTextReader(List<FileInfo> EncryptedFiles, List<FileInfo> UnEncryptedFiles, out Dictionary<string, string> oConfigSettings, out Dictionary<string, string> oSpecialConfigSettings)
        {
            StringBuilder sb = new StringBuilder();

            XmlWriterSettings wsettings = new XmlWriterSettings();
            wsettings.Indent = true;
            wsettings.OmitXmlDeclaration = true;
            XmlWriter xmlWriter = XmlWriter.Create(sb, wsettings);

            xmlWriter.WriteStartElement("CONFIGURATION");

            oConfigSettings = new Dictionary<string, string>();
            oSpecialConfigSettings = new Dictionary<string,string>();
            Dictionary<string, string> unencryptedSettings = new Dictionary<string, string>();
            List<string> special_setting_names = new List<string>();

            foreach (FileInfo unencryptedFile in UnEncryptedFiles)
            {
                using (XmlTextReader reader = new XmlTextReader(unencryptedFile.FullName))
                {
                    // Setting XmlResolver to null stops the reader from resolving external DTDs or
                    // entities referenced by the file.
                    reader.XmlResolver = null;
                    while (reader.Read())
                    {
                        // Every attribute on every node is collected, so several attributes on one
                        // element each become their own override.
                        if (reader.HasAttributes)
                        {
                            for (int y = 0; y < reader.AttributeCount; y++)
                            {
                                reader.MoveToAttribute(y);
                                if (unencryptedSettings.ContainsKey(reader.Name))
                                {
                                    unencryptedSettings[reader.Name] = reader.Value;
                                }
                                else
                                {
                                    unencryptedSettings.Add(reader.Name, reader.Value);
                                }
                            }
                        }
                    }
                }
            }

            foreach (FileInfo encryptedFile in EncryptedFiles)
            {
                // Unlike the override files, only the first attribute of each element in the
                // decrypted text is examined; further attributes on the same element are ignored.
                XmlTextReader reader = new XmlTextReader(new StringReader(Decrypt(encryptedFile.FullName)));
                reader.XmlResolver = null;
                while (reader.Read())
                {
                    if (reader.HasAttributes)
                    {
                        // After moving to the attribute, reader.Name and reader.Value describe
                        // that attribute; the next Read continues with the node following the
                        // element.
                        reader.MoveToAttribute(0);
                        string mergedValue = string.Empty;
                        if (unencryptedSettings.ContainsKey(reader.Name))
                        {
                            // it is a connectionstring we need to reomve the initial catalog from the unencryptedSetting
                            // and append it to our merged setting
                            //
                            if (reader.Value.Contains(";"))
                            {
                                unencryptedSettings.TryGetValue(reader.Name, out mergedValue);
                                // Uses the split-and-match merger, which keeps the encrypted
                                // string's key order, substitutes matching override entries, drops
                                // override keys that the encrypted string lacks, and puts database
                                // or initial catalog last.
                                mergedValue = ConnectionStringMergeUtilities.MergeConnectionStringsSimple(reader.Value, mergedValue);
                                if (!special_setting_names.Contains(reader.Name))
                                {
                                    special_setting_names.Add(reader.Name);
                                }
                            }
                            else
                            {
                                // it is just an override value
                                mergedValue = reader.Value;
                            }
                        }
                        else
                        {
                            // it is an encrypted value we don't need to change
                            //
                            mergedValue = reader.Value;
                        }
                        // A name seen in several encrypted files keeps the last value in the
                        // dictionary, while each occurrence is still written as its own config
                        // element.
                        if (oConfigSettings.ContainsKey(reader.Name))
                        {
                            oConfigSettings[reader.Name] = mergedValue;
                        }
                        else
                        {
                            oConfigSettings.Add(reader.Name, mergedValue);
                        }
                        xmlWriter.WriteStartElement("config");
                        xmlWriter.WriteAttributeString(reader.Name, mergedValue);
                        xmlWriter.WriteEndElement();
                    }
                    else
                    {
                        // Elements without attributes, other than the root, are copied whole; e.g.
                        // a log4net block is stored by element name with its inner XML and written
                        // back raw.
                        if (reader.Name != "CONFIGURATION" && reader.NodeType == XmlNodeType.Element)
                        {
                            // this is used in cases where a configuration file has a setting not in config format like log4net
                            string name = reader.Name;
                            // ReadInnerXml advances the reader past the element's end tag, so its
                            // children are not visited again by the main loop.
                            string val = reader.ReadInnerXml();
                            if (oSpecialConfigSettings.ContainsKey(name))
                            {
                                oSpecialConfigSettings[name] = val;
                            }
                            else
                            {
                                oSpecialConfigSettings.Add(name,val);
                            }
                            xmlWriter.WriteStartElement(name);
                            xmlWriter.WriteRaw(val);
                            xmlWriter.WriteEndElement();
                        }
                    }
                }
            }

            // add in other override values
            //
            foreach (KeyValuePair<string, string> kvp in unencryptedSettings)
            {
                // Plain overrides were written above with the encrypted value, so this loop writes
                // a second config element with the override value and replaces the dictionary
                // entry, e.g. encrypted timeout=30 and override timeout=60 leave both elements in
                // the XML and 60 in oConfigSettings.
                if (!special_setting_names.Contains(kvp.Key))
                {
                    if (oConfigSettings.ContainsKey(kvp.Key))
                    {
                        oConfigSettings[kvp.Key] = kvp.Value;
                    }
                    else
                    {
                        oConfigSettings.Add(kvp.Key,kvp.Value);
                    }
                    xmlWriter.WriteStartElement("config");
                    xmlWriter.WriteAttributeString(kvp.Key, kvp.Value);
                    xmlWriter.WriteEndElement();
                }
            }
            // Closes the CONFIGURATION root; the writer must be flushed before sb holds the
            // complete indented text.
            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Gets a list of the configuration files, verifying the base exists.
        /// The list is ordered so that the base file will be first in the results.
        /// </summary>
        /// <param name="possibleFiles">a list of possible files that may be part of the config set</param>
        /// <param name="fileNamePrefix">the file name prefix that applies to this config set, e.g. "webconfig" or "StudentData"</param>
        /// <param name="fileNameSuffix">the file name suffix that applies to this config set.  "settings.ini" or "config.ini"</param>
        /// <returns>a list of config files using the spliting strategy (number between fileName and suffix and ordering)</returns>
        public static List<FileInfo> GetOrderedConfigFiles(FileInfo[] possibleFiles, string fileNamePrefix, string fileNameSuffix)
        {
            return GetOrderedConfigFiles(possibleFiles, fileNamePrefix, fileNameSuffix, false);
        }

        /// <summary>
        /// Gets a list of the configuration files, verifying the base exists.
        /// The list is ordered so that the base file will be first in the results.
        /// </summary>
        /// <param name="possibleFiles">a list of possible files that may be part of the config set</param>
        /// <param name="fileNamePrefix">the file name prefix that applies to this config set, e.g. "webconfig" or "StudentData"</param>
        /// <param name="fileNameSuffix">the file name suffix that applies to this config set.  "settings.ini" or "config.ini"</param>
        /// <param name="skipNoBaseFileException">if it is ok to proceed if the base file is not found.  (default is false)</param>
        /// <returns>a list of config files using the spliting strategy (number between fileName and suffix and ordering)</returns>
        public static List<FileInfo> GetOrderedConfigFiles(FileInfo[] possibleFiles, string fileNamePrefix, string fileNameSuffix, bool skipNoBaseFileException)
        {
            // An empty array throws even when skipNoBaseFileException is true; the flag only
            // covers a non-empty set without a base file.
            if (possibleFiles.Length == 0)
            {
                throw new FileNotFoundException("No configuration files found of the pattern " + fileNamePrefix + fileNameSuffix);
            }

            List<FileInfo> files = new List<FileInfo>();

            for (int i = 0; i < possibleFiles.Length; i++)
            {
                // The base name is prefix and suffix joined with nothing between them, compared
                // case-insensitively, e.g. "WebConfig" and "settings.ini" match
                // "webconfigsettings.ini".
                if (possibleFiles[i].Name.ToLowerInvariant() == fileNamePrefix.ToLowerInvariant() + fileNameSuffix)
                {
                    files.Add(possibleFiles[i]);
                    break;
                }
            }

            if (files.Count == 0) // no base file
            {
                if (skipNoBaseFileException)
                {
                    // Returns an empty list without looking for numbered splits, so splits without
                    // a base file are never returned.
                    return files;
                }
                if (possibleFiles.Length > 0)
                {
                    throw new FileNotFoundException("File not found: " + possibleFiles[0].DirectoryName + "\\" + fileNamePrefix + fileNameSuffix);
                }
            }

            // Looks for "prefix.1." through "prefix.10." in turn, e.g. "webconfig.2.settings.ini";
            // gaps are allowed, each number contributes at most its first matching file, and the
            // result is base first, then ascending split numbers.
            for (int i = 1; i <= MAX_SPLITS_FOR_CONFIG_FILES; i++)
            {
                for (int k = 0; k < possibleFiles.Length; k++)
                {
                    // Only the start of the name is tested, so the suffix of a split file is not
                    // checked against fileNameSuffix.
                    if (possibleFiles[k].Name.ToLowerInvariant().StartsWith(fileNamePrefix.ToLowerInvariant() + "." + i.ToString() + "."))
                    {
                        files.Add(possibleFiles[k]);
                        break;
                    }
                }
            }

            return files;
        }

        #region private functions

        private string PadKey(string key) // Default Pad Characters
        {
            // Pads to 16 characters with '0' so the UTF-8 key has the length Rijndael needs for a
            // 128-bit key.
            return key.PadRight(16, '0');
        }

        private string TruncateKey(string key)
        {
            // Keeps the first 16 characters; callers only reach this when the string is longer
            // than 16.
            return key.Substring(0,16);
        }

        #endregion
    }

    /// <summary>
    /// XORs every UTF-16 character with 0x81, so applying EncryptDecrypt twice returns the original
    /// text, e.g. 'A' (0x41) becomes 0xC0 and then 0x41 again.
    /// </summary>
    public static class XOREncryptorDecryptor
    {
        const int key = 0x81;
        /// <summary>
        /// Output length always equals input length; an empty string gives an empty string and null
        /// input throws when its length is read.
        /// </summary>
        public static string EncryptDecrypt(string textToEncrypt)
        {
            var inSb = new StringBuilder(textToEncrypt);
            var outSb = new StringBuilder(textToEncrypt.Length);
            char c;
            for (int i = 0; i < textToEncrypt.Length; i++)
            {
               c = inSb[i];
               c = (char)(c ^ key);
               outSb.Append(c);
            }
            return outSb.ToString();
        }
    }
}
