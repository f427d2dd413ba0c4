/*
 * Encrypts and decrypts text and files with a 16-character Rijndael key and IV, and builds
 * configuration XML from several encrypted and plain files. The decrypt paths try the instance Key
 * first and, if that throws, try once more with a fixed fallback key. The file-list methods
 * decrypt each encrypted file through Decrypt(string) and drop its CONFIGURATION wrapper. They
 * then lay settings from unencrypted files over it, merging values that contain ';' through
 * ConnectionStringMergeUtilities. GetOrderedConfigFiles supplies the ordered list: a base file
 * followed by numbered split files. A char XOR helper and a TripleDES helper, which takes its key
 * and IV from the caller, sit alongside.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Security.Cryptography.X509Certificates;

namespace ZALDETIA.AutoloaderLib
{
    public class Encryption
    {
        /// <summary>
        /// Highest split number that GetOrderedConfigFiles probes. With 10, splits numbered 1
        /// through 10 are considered and any higher number is ignored.
        /// </summary>
        private static readonly int MAX_SPLITS_FOR_CONFIG_FILES = 10;
        string Key;
        string IV;
        /// <summary>
        /// Fallback key for the private Decrypt and DecryptFromString overloads, used on the second
        /// attempt after Key has thrown. In the file path it also serves as the IV.
        /// </summary>
        string Old_Key = "PLACEHOLDER_IV16";

        /// <summary>
        /// With no arguments, a fixed default key and a fixed default IV are used.
        /// </summary>
        public Encryption() : this("PLACEHOLDER_KEY_") { }

        /// <summary>
        /// Only the key is given; the IV takes the same fixed default as the parameterless form.
        /// </summary>
        public Encryption(string sixteenCharKey) : this(sixteenCharKey, "PLACEHOLDER_IV16") { }

        /// <summary>
        /// Normalizes both values to exactly 16 characters. Shorter ones are right-padded with '0',
        /// so "abc" becomes "abc0000000000000", and longer ones keep their first 16. A null
        /// argument throws on the first Length check. Both values are later UTF-8 encoded, so a
        /// non-ASCII character gives more than 16 bytes, and the key or IV size then differs from
        /// 16 bytes.
        /// </summary>
        public Encryption(string sixteenCharKey, string sixteenCharIV)
        {
            Key = sixteenCharKey;
            IV = sixteenCharIV;
            if (Key.Length < 16)
            {
                Key = PadKey(Key);
            }
            if (Key.Length > 16)
            {
                Key = TruncateKey(Key);
            }
            if (IV.Length < 16)
            {
                IV = PadKey(IV);
            }
            if (IV.Length > 16)
            {
                IV = TruncateKey(IV);
            }
        }

        /// <summary>
        /// Encrypts whatever is written to the returned stream, using the Key bytes as both key and
        /// IV; the IV field is not used. Output from this stream can be read back by
        /// GetEncryptionReaderStream or Decrypt(string). The caller must close the returned stream
        /// so that the final padded block is written.
        /// </summary>
        public CryptoStream GetEncryptionWriterStream(Stream BackingStream)
        {
            var rm = new RijndaelManaged();
            byte[] keyAndIv = System.Text.Encoding.UTF8.GetBytes(Key);
            return new CryptoStream(BackingStream, rm.CreateEncryptor(keyAndIv, keyAndIv), CryptoStreamMode.Write);
        }

        /// <summary>
        /// Counterpart of the writer: it decrypts while reading, again with the Key bytes as both
        /// key and IV.
        /// </summary>
        public CryptoStream GetEncryptionReaderStream(Stream BackingStream)
        {
            System.Security.Cryptography.RijndaelManaged rm = new System.Security.Cryptography.RijndaelManaged();
            byte[] keyAndIv = System.Text.Encoding.UTF8.GetBytes(Key);
            return new System.Security.Cryptography.CryptoStream(BackingStream, rm.CreateDecryptor(keyAndIv, keyAndIv), System.Security.Cryptography.CryptoStreamMode.Read);
        }

        /// <summary>
        /// Creates or overwrites filedest, producing the file form that Decrypt(filesource) reads.
        /// Closing the StreamWriter closes the CryptoStream below it, which writes the final padded
        /// block and closes the file.
        /// </summary>
        public void Encrypt(string stringToEncrypt, string filedest)
        {
            FileStream outputFileStream = new FileStream(filedest, FileMode.Create);
            CryptoStream cryptostreamEncr = this.GetEncryptionWriterStream(outputFileStream);
            StreamWriter encryptedFileStreamWriterTemp = new StreamWriter(cryptostreamEncr);
            encryptedFileStreamWriterTemp.Write(stringToEncrypt);
            encryptedFileStreamWriterTemp.Flush();
            encryptedFileStreamWriterTemp.Close();
            cryptostreamEncr.Close(); 
        }

        /// <summary>
        /// Returns Base64 ciphertext of the UTF-8 bytes; DecryptFromString reverses it.
        /// </summary>
        public string Encrypt(string stringToEncrypt)
        {
            return this.Encrypt(stringToEncrypt, Encoding.UTF8);
        }

        /// <summary>
        /// Uses Key and IV as separate values, unlike the stream helpers. Null or empty input
        /// returns an empty string rather than ciphertext. FlushFinalBlock must run before ToArray
        /// so that the last PKCS7-padded block is included. For example, 5 plaintext bytes become
        /// 16 ciphertext bytes and a 24-character Base64 string, and exactly 16 bytes become 32.
        /// </summary>
        internal string Encrypt(string stringToEncrypt, Encoding encoding)
        {
            string returnValue = "";
            if (stringToEncrypt != null && stringToEncrypt.Length > 0)
            {
                RijndaelManaged rm = new RijndaelManaged();
                byte[] keyAndIv = System.Text.Encoding.UTF8.GetBytes(Key);
                byte[] IV_temp = System.Text.Encoding.UTF8.GetBytes(IV);
                rm.Key = keyAndIv;
                rm.IV = IV_temp;
                ICryptoTransform encryptor = rm.CreateEncryptor(keyAndIv, IV_temp);
                MemoryStream memoryStream = new MemoryStream();
                CryptoStream encryptWriterStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write);
                byte[] tempExportMessageArray = encoding.GetBytes(stringToEncrypt);
                encryptWriterStream.Write(tempExportMessageArray, 0, tempExportMessageArray.Length);
                encryptWriterStream.FlushFinalBlock();
                byte[] encryptedMessage = memoryStream.ToArray();
                encryptWriterStream.Close();
                returnValue = Convert.ToBase64String(encryptedMessage);
            
            }
            return returnValue;
        }

        /// <summary>
        /// Any exception from the Key attempt leads to the Old_Key attempt: a padding failure,
        /// replacement characters in the text, or an unreadable file. If the second attempt also
        /// fails, its exception reaches the caller.
        /// </summary>
        public string Decrypt(string filesource)
        {
            try
            {
                return this.Decrypt(filesource, false);
            }
            catch
            {
                return this.Decrypt(filesource, true);
            }
        }

        /// <summary>
        /// Decrypts the whole file with the chosen key bytes used as both key and IV. StreamReader
        /// then decodes the text, detecting a byte order mark if one is present and otherwise using
        /// UTF-8.
        /// </summary>
        private string Decrypt(string filesource, bool UseOldKey)
        {
            FileStream inputfilestream = new FileStream(filesource, FileMode.Open, FileAccess.Read);
            RijndaelManaged rm = new RijndaelManaged();
            byte[] newkeyAndIV;
            if (UseOldKey)
            {
                newkeyAndIV = System.Text.Encoding.UTF8.GetBytes(Old_Key);
            }
            else
            {
                newkeyAndIV = System.Text.Encoding.UTF8.GetBytes(Key);
            }

            CryptoStream cryptostreamDecr = new 
                System.Security.Cryptography.CryptoStream(inputfilestream, rm.CreateDecryptor(newkeyAndIV,newkeyAndIV), System.Security.Cryptography.CryptoStreamMode.Read); 
            StreamReader reader = new StreamReader(cryptostreamDecr);
            bool badData = false;
            string output;
            
            try
            {
                output = reader.ReadToEnd();
            }
            catch (System.Security.Cryptography.CryptographicException ex)
            {
                // A wrong key usually shows up as this padding failure. The exception is rethrown
                // either way, so the public overload can retry with Old_Key.
                if (ex.Message == "Padding is invalid and cannot be removed.")
                {
                    badData = true;
                }
                throw;

            }
            catch
            {
                throw;
            }
            finally
            {

                if (!badData) //if bad data, stream will be corrupt and closing/disposing will throw exception anyway.
                {
                    reader.Close();
                    reader.Dispose();
                    cryptostreamDecr.Close();
                    cryptostreamDecr.Dispose();
                }
                // The file stream is closed on every path, so a failed first attempt does not hold
                // the file open during the retry.
                inputfilestream.Close();
                inputfilestream.Dispose();



            }

            // A wrong key can still pass the padding check by chance. Its bytes then decode into
            // U+FFFD characters, and this check turns them into an exception that triggers the
            // retry or reaches the caller.
            string invalidChars = char.ConvertFromUtf32(0xFFFD); //Unicode character value for invalid characters
            if (output.Contains(invalidChars))
            {
                throw new Exception("Invalid characters were found.");
            }

            return output;
        }

        /// <summary>
        /// Same retry pattern as Decrypt(string), applied to Base64 text from Encrypt(string).
        /// Malformed Base64 throws a FormatException on both attempts, and the second one is the
        /// exception the caller receives.
        /// </summary>
        public string DecryptFromString(string data)
        {
            try
            {
                return this.DecryptFromString(data, false);
            }
            catch
            {
                return this.DecryptFromString(data, true);
            }
        }

        /// <summary>
        /// Unlike the file path, the fallback changes only the key; both attempts keep the instance
        /// IV.
        /// </summary>
        private string DecryptFromString(string data, bool UseOldKey)
        {
            byte[] newkeyAndIV;
            if (UseOldKey)
            {
                newkeyAndIV = System.Text.Encoding.UTF8.GetBytes(Old_Key);
            }
            else
            {
                newkeyAndIV = System.Text.Encoding.UTF8.GetBytes(Key);
            }
            byte[] IV_temp = System.Text.Encoding.UTF8.GetBytes(IV);
            byte[] cipherBytes = Convert.FromBase64String(data);

            var alg = new RijndaelManaged() { Key=newkeyAndIV , IV=IV_temp };

            ICryptoTransform decryptor = alg.CreateDecryptor(newkeyAndIV, IV_temp);
            CryptoStream cryptostreamDecr = new 
                CryptoStream(new MemoryStream(cipherBytes), decryptor, CryptoStreamMode.Read);


            // The buffer is sized to the ciphertext, which is never shorter than the plaintext.
            // The count returned by Read is not used, so any unfilled positions stay zero, become
            // spaces and are trimmed. For example, 5 plaintext bytes in a 16-byte buffer leave 11
            // trailing spaces that Trim removes. Trim also strips any leading or trailing
            // whitespace the original text had.
            byte[] retBytes = new byte[cipherBytes.Length];
            cryptostreamDecr.Read(retBytes, 0, retBytes.Length);
            string retString = Encoding.UTF8.GetString(retBytes).Replace('\0', ' ').Trim();

            string invalidChars = char.ConvertFromUtf32(0xFFFD); //Unicode character value for invalid characters
            if (retString.Contains(invalidChars))
            {
                throw new Exception("Invalid characters were found.");
            }

            cryptostreamDecr.Close();
            return retString;
        }

        /// <summary>
        /// Wraps one encrypted file and one plain file in single-item lists for the list overload.
        /// </summary>
        public string DecryptAndUpdateIP(string filesource, string ipfilesource)
        {

            List<FileInfo>  fileIn = new List<FileInfo>();
            fileIn.Add(new FileInfo(filesource));
            List<FileInfo> ipfileIn = new List<FileInfo>();
            ipfileIn.Add(new FileInfo(ipfilesource));
            return this.DecryptAndUpdateIP(fileIn, ipfileIn);
         
        }

        /// <summary>
        /// Decrypts the specified encrypted files.
        /// </summary>
        /// <param name="EncryptedFiles">The encrypted files.</param>
        /// <returns>The decrypted and merged files.</returns>
        public string Decrypt(List<FileInfo> EncryptedFiles) 
        {
           
            // Decrypts the files in list order and trims each line. A line is dropped if an
            // opening or closing CONFIGURATION tag, in any letter case, appears anywhere in it.
            // The remaining lines are joined with no separator inside a single new CONFIGURATION
            // element, so an empty list yields only the empty wrapper.
            StringBuilder sb = new StringBuilder();
            sb.Append("<CONFIGURATION>");
            Regex rxConfig = new Regex("(<CONFIGURATION>)|(</CONFIGURATION>)", RegexOptions.IgnoreCase);
             
            foreach (FileInfo FI in EncryptedFiles)
            {
                StringReader str = new StringReader(this.Decrypt(FI.FullName));
                while (str.Peek() > -1)
                {
                    string temp = str.ReadLine().Trim();
                    if (!rxConfig.IsMatch(temp))
                    {
                        sb.Append(temp);
                    }
                }

                str.Close();
            }
            sb.Append("</CONFIGURATION>");
            return sb.ToString();
            
        }
        /// <summary>
        /// Decrypts the And update IP.
        /// </summary>
        /// <param name="EncryptedFiles">The encrypted files.</param>
        /// <param name="UnEncyptedFiles">The un encypted files.</param>
        /// <returns></returns>
        public string DecryptAndUpdateIP(List<FileInfo> EncryptedFiles, List<FileInfo> UnEncyptedFiles)
        {
            // Reads the plain files first; a later line with the same setting name replaces the
            // earlier value. An encrypted line is copied as-is unless it parses as a single
            // setting whose name also occurs in the plain files. Such a setting is emitted merged
            // only when its encrypted value contains ';'. Otherwise the line is omitted here and
            // the plain value is appended by the final loop.
            StringBuilder sb = new StringBuilder();
            sb.Append("<CONFIGURATION>");
            Regex rxConfig = new Regex("(<CONFIGURATION>)|(</CONFIGURATION>)", RegexOptions.IgnoreCase);
            // Matches a whole trimmed line such as <config Timeout = "30" />. Group 1 is the name,
            // made of word characters and possibly empty, and group 2 is the value inside the
            // quotes, which cannot itself contain a quote. The match is case-sensitive.
            Regex rxConfigSetting = new Regex("^<config\\s*(\\w*)\\s*=\\s*\"([^\"]*)\"\\s*/>$");
            int groupOne = 1;
            int groupTwo = 2;
            //Dictionary for the unencrypted files that we will care about.
            Dictionary<string,string> processedlines = new Dictionary<string,string>();
            //Used to hold keys to addressthe issue of duplicate keys in the label area of the configuration file. :(
            List<string> mergedKeys = new List<string>();

            foreach (FileInfo FI in UnEncyptedFiles)
            {
                StreamReader sr = new StreamReader(FI.OpenRead());
                while (sr.Peek() > -1)
                {
                    string str = sr.ReadLine().Trim();
                    Match m = rxConfigSetting.Match(str);
                    if (m.Success)
                    {
                        if (processedlines.ContainsKey(m.Groups[groupOne].Value))
                        {
                            processedlines[m.Groups[groupOne].Value] = m.Groups[groupTwo].Value; ;
                        }
                        else
                        {
                            processedlines.Add(m.Groups[groupOne].Value, m.Groups[groupTwo].Value);
                        }
                    }
                }
                sr.Close();
            }

            foreach (FileInfo FI in EncryptedFiles)
            {
                StringReader str = new StringReader(this.Decrypt(FI.FullName));
                while (str.Peek() > -1)
                {
                    string temp = str.ReadLine().Trim();
                    if (!rxConfig.IsMatch(temp))
                    {
                        Match mtemp = rxConfigSetting.Match(temp);
                        if (mtemp.Success && processedlines.ContainsKey(mtemp.Groups[groupOne].Value))
                        {
                            if (mtemp.Groups[groupTwo].Value.Contains(";"))
                            { 
                                sb.Append("<config ");
                                sb.Append(mtemp.Groups[groupOne].Value);
                                sb.Append("=\"");
                                sb.Append(ConnectionStringMergeUtilities.MergeConnectionStrings(mtemp.Groups[groupTwo].Value, processedlines[mtemp.Groups[groupOne].Value]));
                                sb.Append("\"/>");
                                // Recording the name stops the final loop from appending the plain
                                // value a second time. A name merged in several encrypted lines is
                                // recorded more than once, which Contains handles.
                                mergedKeys.Add(mtemp.Groups[groupOne].Value);
                            }
                        }
                        else
                        {
                            sb.Append(temp);
                        }
                    }
                }
                str.Close();

            }

            // Appends the plain settings that were not merged, after all encrypted content. This
            // includes names whose encrypted value had no ';' and was therefore skipped above.
            foreach (string key in processedlines.Keys)
            {
                //Add any values that didn't appear in encrypted settings files
                if (!mergedKeys.Contains(key))
                {
                    sb.Append("<config ");
                    sb.Append(key);
                    sb.Append("=\"");
                    sb.Append(processedlines[key]);
                    sb.Append("\"/>");
                }
            }

            
            sb.Append("</CONFIGURATION>");
            return sb.ToString();
        }
        
        /// <summary>
        /// Decrypts the And update IP with x XML.
        /// </summary>
        /// <param name="EncryptedFiles">The encrypted files.</param>
        /// <param name="UnEncryptedFiles">The un encrypted files.</param>
        /// <returns></returns>
        public string DecryptAndUpdateIPWithXmlTextReader(List<FileInfo> EncryptedFiles, List<FileInfo> UnEncryptedFiles, out Dictionary<string, string> oConfigSettings, out Dictionary<string, string> oSpecialConfigSettings)
        {
            // Builds indented CONFIGURATION XML with no declaration and also fills two lookups.
            // oConfigSettings maps each setting name to its final value, and
            // oSpecialConfigSettings maps each attribute-less child element to its inner XML.
            // Unlike the line-based version, every attribute of every element in the plain files
            // is collected, and every encrypted setting is written to the output.
            var sb = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement("CONFIGURATION");
            
            oConfigSettings = new Dictionary<string, string>();
            oSpecialConfigSettings = new Dictionary<string, string>();
            Dictionary<string, string> processedlines = new Dictionary<string, string>();
            //Used to hold keys to addressthe issue of duplicate keys in the label area of the configuration file. :(
            List<string> mergedKeys = new List<string>();

            //Read in the script files production settings 
            foreach (FileInfo FI in UnEncryptedFiles)
            {
                using (var xmlTextReader = new XmlTextReader(FI.FullName))
                {
                    // With the resolver set to null, the reader does not fetch external DTDs or
                    // entities.
                    xmlTextReader.XmlResolver = null;
                    while (xmlTextReader.Read())
                    {
                        if (xmlTextReader.HasAttributes)
                        {
                            for (int i = 0; i < xmlTextReader.AttributeCount; i++)
                            {
                                xmlTextReader.MoveToAttribute(i);

                                // A repeated attribute name, in the same file or a later one,
                                // overwrites the earlier value.
                                if (processedlines.ContainsKey(xmlTextReader.Name))
                                {
                                    processedlines[xmlTextReader.Name] = xmlTextReader.Value;
                                }
                                else
                                {
                                    processedlines.Add(xmlTextReader.Name, xmlTextReader.Value);
                                }
                            }
                        }
                    }
                }
            }

            //Read in the production default settimgs and merge them together
            foreach (FileInfo FI in EncryptedFiles)
            {
                var xmlTextReader2 = new XmlTextReader(new StringReader(this.Decrypt(FI.FullName)));
                xmlTextReader2.XmlResolver = null;
                while (xmlTextReader2.Read())
                {
                    if (xmlTextReader2.HasAttributes)
                    {
                        // Any element with attributes, the root included, is treated as a setting,
                        // and only its first attribute is read. For example, <config Db="x"
                        // Other="y"/> yields Db alone.
                        xmlTextReader2.MoveToAttribute(0);
                        string stAttributeOutput = string.Empty;

                        if (processedlines.ContainsKey(xmlTextReader2.Name))
                        {
                            if (xmlTextReader2.Value.Contains(";"))
                            {
                                processedlines.TryGetValue(xmlTextReader2.Name, out stAttributeOutput);
                                stAttributeOutput = ConnectionStringMergeUtilities.MergeConnectionStringsSimple(xmlTextReader2.Value, stAttributeOutput);
                                if (!mergedKeys.Contains(xmlTextReader2.Name))
                                {
                                    mergedKeys.Add(xmlTextReader2.Name);
                                }
                            }
                            else
                            {
                                // The encrypted value is written here, but the name is not added
                                // to mergedKeys. The final loop therefore also writes the plain
                                // value and replaces this entry in oConfigSettings.
                                stAttributeOutput = xmlTextReader2.Value;
                            }
                        }
                        else
                        {
                            stAttributeOutput = xmlTextReader2.Value;
                        }

                        if (oConfigSettings.ContainsKey(xmlTextReader2.Name))
                        {
                            oConfigSettings[xmlTextReader2.Name] = stAttributeOutput;

                        }
                        else
                        {
                            oConfigSettings.Add(xmlTextReader2.Name, stAttributeOutput);
                        }

                        writer.WriteStartElement("config");
                        writer.WriteAttributeString(xmlTextReader2.Name, stAttributeOutput);
                        writer.WriteEndElement();
                    }
                    else if (xmlTextReader2.Name != "CONFIGURATION" && xmlTextReader2.NodeType == XmlNodeType.Element)
                    {
                        string sectionName = xmlTextReader2.Name;
                        // ReadInnerXml captures the section's markup and moves the reader past the
                        // element. Its children are therefore not visited as separate settings.
                        string value = xmlTextReader2.ReadInnerXml();
                        if (oSpecialConfigSettings.ContainsKey(sectionName))
                        {
                            oSpecialConfigSettings[sectionName] = value;
                        }
                        else
                        {
                            oSpecialConfigSettings.Add(sectionName, value);
                        }
                        writer.WriteStartElement(sectionName);
                        // WriteRaw emits the captured markup without escaping it.
                        writer.WriteRaw(value);
                        writer.WriteEndElement();
                    }
                }
            }

            //Add any values that didn't appear in encrypted settings files
            foreach (KeyValuePair<string, string> line in processedlines)
            {
                // Names merged through ';' are skipped; every other plain setting is written again
                // and wins in oConfigSettings.
                if (!mergedKeys.Contains(line.Key))
                {
                    if (oConfigSettings.ContainsKey(line.Key))
                    {
                        oConfigSettings[line.Key] = line.Value;
                    }
                    else
                    {
                        oConfigSettings.Add(line.Key, line.Value);
                    }

                    writer.WriteStartElement("config");
                    writer.WriteAttributeString(line.Key, line.Value);
                    writer.WriteEndElement();
                }
            }

            // The root must be closed and the writer flushed before sb is read, because XmlWriter
            // buffers its output.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();          
        }

        /// <summary>
        /// Throws when the base file is missing.
        /// </summary>
        public static List<FileInfo> GetOrderedConfigFiles(FileInfo[] possibleFiles, string fileNamePrefix, string fileNameSuffix)
        { 
            return GetOrderedConfigFiles(possibleFiles, fileNamePrefix, fileNameSuffix, false);
        }

        /// <summary>
        /// Compares names case-insensitively on the prefix only; the suffix is used as given, so
        /// only a lower-case suffix can match a base file. With prefix "App" and suffix ".cfg",
        /// "app.cfg" becomes the base, and "APP.2.x" is taken as split 2. Split names are not
        /// checked against the suffix.
        /// </summary>
        public static List<FileInfo> GetOrderedConfigFiles(FileInfo[] possibleFiles, string fileNamePrefix, string fileNameSuffix, bool skipNoBaseFileException)
        {
            // An empty array throws even when skipNoBaseFileException is set.
            if (possibleFiles.Length == 0)
                throw new FileNotFoundException("No configuration files found of the pattern " + fileNamePrefix + fileNameSuffix);

            List<FileInfo> ConfigFileInfos = new List<FileInfo>();

            for (int currentFile = 0; currentFile < possibleFiles.Length; currentFile++)
            {
                if (possibleFiles[currentFile].Name.ToLowerInvariant() == fileNamePrefix.ToLowerInvariant() + fileNameSuffix)
                {
                    ConfigFileInfos.Add(possibleFiles[currentFile]);
                    break;
                }
            }
            // Without a base file the list is returned empty and no splits are looked for.
            if (ConfigFileInfos.Count == 0)
            {
                if(!skipNoBaseFileException)
                    throw new FileNotFoundException("File not found: " + possibleFiles[0].DirectoryName + @"\" + fileNamePrefix + fileNameSuffix);
                return ConfigFileInfos;
            }
            // A missing number does not stop the search: with splits 1 and 3 present, both are
            // added in that order. For each number, only the first matching file in the array is
            // taken.
            for (int nextSplitNumber = 1; nextSplitNumber <= MAX_SPLITS_FOR_CONFIG_FILES; nextSplitNumber++)
            {
                for (int currentFile = 0; currentFile < possibleFiles.Length; currentFile++)
                {
                    if (possibleFiles[currentFile].Name.ToLowerInvariant().StartsWith(fileNamePrefix.ToLowerInvariant() + "." + nextSplitNumber + "."))
                    {
                        ConfigFileInfos.Add(possibleFiles[currentFile]);
                        break;
                    }
                }
            }
            return ConfigFileInfos;
        }
        
        private string PadKey(string key)
        {
            return key.PadRight(16, '0');
        }

        private string TruncateKey(string key)
        {
            return key.Substring(0, 16);
        }
    }
    
    /// <summary>
    /// XORs each UTF-16 char with 129, so applying the method twice restores the input and one
    /// method serves for both directions. For example, 'A' (65) becomes char 192 and then goes back
    /// to 65. A null argument throws.
    /// </summary>
    public static class XOREncryptorDecryptor
    {
        const int key = 129;
        public static string EncryptDecrypt(string textToEncrypt)
        {
            StringBuilder textArray = new StringBuilder(textToEncrypt);
            StringBuilder outText = new StringBuilder(textToEncrypt.Length);

            for (int i = 0; i < textToEncrypt.Length; i++)
            {
                char c = textArray[i];
                c = (char)(c ^ key);
                outText.Append(c);
            }
            return outText.ToString();
        }
    }

    /// <summary>
    /// Static helpers only; the private constructor prevents instances.
    /// </summary>
    public class EncryptionTripleDES
    {
        private EncryptionTripleDES()
        {
        }

        /// <summary>
        /// Returns raw ciphertext bytes rather than Base64. The string DeCrypt overload expects
        /// them Base64-encoded. Key and IV must have valid TripleDES sizes (16 or 24 bytes and 8
        /// bytes), otherwise CreateEncryptor throws.
        /// </summary>
        public static byte[] EnCrypt(string DataToEncrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            var tdsc = new TripleDESCryptoServiceProvider();
            byte[] plaintext = System.Text.Encoding.UTF8.GetBytes(DataToEncrypt);

            MemoryStream ms = new MemoryStream();
            CryptoStream cs = new CryptoStream(ms,
               tdsc.CreateEncryptor(EncryptionKey, EncryptionIV),
               CryptoStreamMode.Write);

            cs.Write(plaintext, 0, plaintext.Length);
            cs.FlushFinalBlock();
            ms.Flush();
            byte[] arrTemp = ms.ToArray();
            cs.Close();
            return arrTemp;
        }

        public static string DeCrypt(string DataToDecrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            return DeCrypt(Convert.FromBase64String(DataToDecrypt), EncryptionKey, EncryptionIV);
        }


        /// <summary>
        /// Feeds the ciphertext byte by byte through a decrypting stream into memory.
        /// FlushFinalBlock checks and removes the padding, throwing CryptographicException for a
        /// wrong key or truncated data. The result is decoded as UTF-8.
        /// </summary>
        public static string DeCrypt(byte[] DataToDecrypt, byte[] EncryptionKey, byte[] EncryptionIV)
        {
            var tdsc = new TripleDESCryptoServiceProvider();
            var ms = new MemoryStream();
            int index = 0;

            CryptoStream cs = new CryptoStream(ms,
                tdsc.CreateDecryptor(EncryptionKey, EncryptionIV),
                CryptoStreamMode.Write);

            for (index = 0; index < DataToDecrypt.Length; index++)
            {
                cs.WriteByte((byte)DataToDecrypt[index]);
            }
            cs.FlushFinalBlock();

            byte[] arrOut = ms.ToArray();
            ms.Flush();
            cs.Close();
            return System.Text.Encoding.UTF8.GetString(arrOut);
        }

    }
}
