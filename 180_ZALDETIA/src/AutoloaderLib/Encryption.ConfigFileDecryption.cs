/*
 * Decrypts Rijndael-encrypted configuration files and merges their `<config name="value"/>` lines
 * with overrides read from plain-text files. GetOrderedConfigFiles picks the base file and any
 * numbered parts in order. DecryptAndUpdateIP then reads the plain files into a dictionary,
 * decrypts each encrypted file through Decrypt, and rewrites or appends entries. Decrypt tries the
 * current key first and then the old key. The result is one string wrapped in a single
 * CONFIGURATION element, with no line breaks between entries.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography;
using System.IO;
using System.Text.RegularExpressions;

namespace ZALDETIA.AutoloaderLib
{
    public class Encryption
    {
        /// <summary>
        /// Upper bound on numbered parts searched, so names like prefix.1. through prefix.10. are
        /// found.
        /// </summary>
        private static readonly int MAX_SPLITS_FOR_CONFIG_FILES = 10;

        private string Key;
        public Encryption()
            : this("REPLACE_ME_KEY16")
        {
            
        }

        private string Old_Key = "REPLACE_OLD_KEY_";
        /// <summary>
        /// The same ASCII bytes later serve as both key and IV, and the default 128-bit block needs
        /// a 16-byte IV, so the string must be 16 ASCII characters.
        /// </summary>
        public Encryption(string sixteenCharKey)
        {
            Key = sixteenCharKey;
        }

        /// <summary>
        /// Any exception under the current key triggers a retry with the old key, including a
        /// missing file, a padding failure or the replacement-character check. If the retry also
        /// fails, its exception propagates to the caller.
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

        private string Decrypt(string filesource, bool UseOldKey)
        {
            FileStream file = new FileStream(filesource, FileMode.Open, FileAccess.Read);
            RijndaelManaged rijndaelManaged = new RijndaelManaged();
            byte[] keyByteArray;
            if (UseOldKey)
            {
                keyByteArray = ASCIIEncoding.ASCII.GetBytes(Old_Key);
            }
            else
            {
                keyByteArray = ASCIIEncoding.ASCII.GetBytes(Key);
            }
            // RijndaelManaged defaults to CBC with PKCS7 padding. A wrong key usually fails the
            // padding check during ReadToEnd, which throws a CryptographicException.
            CryptoStream cryptoStream = new CryptoStream(file, rijndaelManaged.CreateDecryptor(keyByteArray, keyByteArray), CryptoStreamMode.Read);
            StreamReader streamReader = new StreamReader(cryptoStream);
            string returnString;
            try
            {
                returnString = streamReader.ReadToEnd();
            }
            catch
            {
                throw;
            }
            finally
            {
                // Closing in finally releases the file handle even when decryption throws, so the
                // old-key retry can open the same file again.
                file.Close();
                cryptoStream.Close();
                streamReader.Close();
            }
            //The replacement character marks invalid characters in the decrypted string, so we won't accept that decryption as successful
            string nullChar = Char.ConvertFromUtf32(65533);
            // StreamReader inserts U+FFFD for bytes that are invalid in its encoding. This catches
            // wrong-key output that happened to pass the padding check.
            if (returnString.Contains(nullChar))
            {
                throw new Exception("Invalid characters were found.");
            }

            return returnString;
        }

        public string DecryptAndUpdateIP(string filesource, string ipfilesource)
        {
            List<FileInfo> fiEnc = new List<FileInfo>();
            fiEnc.Add(new FileInfo(filesource));

            List<FileInfo> fiIP = new List<FileInfo>();
            fiIP.Add(new FileInfo(ipfilesource));

            return DecryptAndUpdateIP(fiEnc, fiIP);
        }

        /// <summary>
        /// Plain files are read in list order, and encrypted files are decrypted and processed in
        /// list order. Override keys never written during that pass are appended after all
        /// encrypted content.
        /// </summary>
        public string DecryptAndUpdateIP(List<FileInfo> EncryptedFiles, List<FileInfo> UnEncyptedFiles)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("<CONFIGURATION>");
            Regex match = new Regex(@"(<CONFIGURATION>)|(</CONFIGURATION>)", RegexOptions.IgnoreCase);
            // Group 1 is the attribute name and group 2 its quoted value. For example, `<config
            // Server="a;b"/>` gives Server and a;b. The pattern must match the whole trimmed line.
            Regex Pattern = new Regex(
                @"^<config\s*(\w*)=""([^""]*)""\s*/>$");

            //want to rewrite the key value pairs in the decrypted file with the once found in the IP file

            int key = 1, value = 2;

            Dictionary<string, string> overrideDict = new Dictionary<string, string>();
            //Create a dictionary of all of the key value pairs in the unencrypted IP config file
            foreach (FileInfo fi in UnEncyptedFiles)
            {
                using (FileStream fs = fi.OpenRead())
                {
                    using (StreamReader sr = new StreamReader(fs))
                    {
                        while (sr.Peek() > -1)
                        {
                            string line = sr.ReadLine().Trim();
                            Match m = Pattern.Match(line);
                            if (m.Success)
                            {
                                // A key seen again, in the same file or a later one, replaces the
                                // earlier value, so the last occurrence wins.
                                if (overrideDict.ContainsKey(m.Groups[key].Value))
                                {
                                    overrideDict[m.Groups[key].Value] = m.Groups[value].Value;
                                }
                                else
                                {
                                    overrideDict.Add(m.Groups[key].Value, m.Groups[value].Value);
                                }
                            }
                        }
                    }
                }
            }

            List<string> lstOverriden = new List<string>();
            //Loop through the encrypted files and replace the lines from the decrypted files with any match we found in the IP configuration dictionary.
            foreach (FileInfo fiEncrypted in EncryptedFiles)
            {
                string strEncryptedText = Decrypt(fiEncrypted.FullName);

                // The text is re-encoded as ASCII, so any non-ASCII character becomes '?' before
                // the lines are read back.
                MemoryStream decryptStream = new MemoryStream(Encoding.ASCII.GetBytes(strEncryptedText));
                using (StreamReader sr = new StreamReader(decryptStream))
                {
                    while (sr.Peek() > -1)
                    {
                        string line = sr.ReadLine().Trim();
                        // Each decrypted file's own CONFIGURATION tags are dropped because the
                        // builder writes a single wrapping pair.
                        if (!match.IsMatch(line))
                        {
                            Match m = Pattern.Match(line);
                            // An overridden line is rewritten only when its value contains ';'.
                            // The override replaces the part before the first ';' and the rest is
                            // kept. For example, "old;port=5" with override "new" becomes
                            // "new;port=5". A matching line without ';' is dropped here and
                            // re-added by the final loop.
                            if (m.Success && overrideDict.ContainsKey(m.Groups[key].Value))
                            {
                                if (m.Groups[value].Value.Contains(";"))
                                {
                                    int idx = m.Groups[value].Value.IndexOf(';');
                                    sb.Append(@"<config ");
                                    sb.Append(m.Groups[key].Value);
                                    sb.Append(@"=""");
                                    sb.Append(overrideDict[m.Groups[key].Value]);
                                    sb.Append(m.Groups[value].Value.Substring(idx));
                                    sb.Append(@"""/>");
                                    
                                    // Recording the key keeps the final loop from appending it a
                                    // second time.
                                    lstOverriden.Add(m.Groups[key].Value);
                                }
                            }
                            else
                            {
                                // Lines that fail the pattern, or whose key has no override, are
                                // copied as trimmed text.
                                sb.Append(line);
                            }
                        }

                    }
                    sr.Close();
                }
            }
            //Add any remaining key value pairs that were in the IP configuration file and not found in the decrypted one
            foreach (string key2 in overrideDict.Keys)
            {
                if (!lstOverriden.Contains(key2))
                {
                    sb.Append(@"<config ");
                    sb.Append(key2);
                    sb.Append(@"=""");
                    sb.Append(overrideDict[key2]);
                    sb.Append(@"""/>");
                }
            }
            sb.Append("</CONFIGURATION>");
            return sb.ToString();
        }

        /// <summary>
        /// Returns the base file first, then numbered parts. The list can be empty only for the
        /// exempt cases handled below.
        /// </summary>
        public static List<FileInfo> GetOrderedConfigFiles(FileInfo[] oPossibleEncFiles, string sFileNamePrefix, string sFileNameSuffix, bool bIsLocalized)
        {
            List<FileInfo> oFilesByOrder = new List<FileInfo>();

            if (oPossibleEncFiles.Length == 0)
            {
                throw new FileNotFoundException("No configuration files found of the pattern " + sFileNamePrefix + sFileNameSuffix);
            }

            for (int i = 0; i < oPossibleEncFiles.Length; i++)
            {
                // The base file must match prefix plus suffix exactly, ignoring case.
                if (oPossibleEncFiles[i].Name.ToLowerInvariant() == sFileNamePrefix.ToLowerInvariant() + sFileNameSuffix)
                {
                    oFilesByOrder.Add(oPossibleEncFiles[i]);
                    break;
                }
            }

            if (oFilesByOrder.Count == 0)
            {
                // A missing base file throws, except for one fixed prefix or a localized lookup,
                // which return an empty list instead.
                if (sFileNamePrefix != "BaseCampAutoloaderIP" && !bIsLocalized)
                {
                    // Index 0 exists because an empty array was rejected above.
                    throw new FileNotFoundException("File not found: " + oPossibleEncFiles[0].DirectoryName + "\\" + sFileNamePrefix + sFileNameSuffix);
                }
                else
                {
                    //We're allowing the IP file to not exist, so will return an empty list of files to the caller.
                    return oFilesByOrder;
                }
            }
            
            // Parts are added in counter order, taking the first match for each number. A gap does
            // not stop the search, so parts 1 and 3 give base, 1, 3.
            for (int iFileCounter = 1; iFileCounter <= MAX_SPLITS_FOR_CONFIG_FILES; iFileCounter++)
            {
                for (int i = 0; i < oPossibleEncFiles.Length; i++)
                {
                    // Only the prefix and number are compared here; the suffix is not checked.
                    if (oPossibleEncFiles[i].Name.ToLowerInvariant().StartsWith(sFileNamePrefix.ToLowerInvariant() + "." + iFileCounter.ToString() + "."))
                    {
                        oFilesByOrder.Add(oPossibleEncFiles[i]);
                        break;
                    }
                }
            }

            return oFilesByOrder;
        }
    }
}
