/*
 * Keeps the service's schedule and launch settings in an XML file next to the running assembly.
 * The constructor loads that file if it exists; otherwise every value keeps its empty default.
 * WriteFile produces the same layout that LoadFile reads. The password is stored as Base64 text of
 * its Rijndael ciphertext, made with the fixed KEY and IV, so EncryptString and DecryptFromString
 * must use the same key, IV and cipher settings.
 */
using System;
using System.Text;
using System.IO;
using System.Security;
using System.Security.Cryptography;
using System.Xml;

namespace AutoloaderWindowsService
{
    public class AutoloaderServiceConfig
    {
        /// <summary>
        /// Begins with a separator because it is appended directly to a directory path that has no
        /// trailing separator.
        /// </summary>
        public const string CONFIGFILENAME = @"\AutoloaderServiceConfig.xml";

        /// <summary>
        /// The UTF-8 bytes of KEY must be a valid Rijndael key length and those of IV exactly 16
        /// bytes, the default block size; otherwise assigning Key or IV throws.
        /// </summary>
        private const string KEY = "KEY_PLACEHOLDER_";
        private const string IV = "IV_PLACEHOLDER__";

        private TimeSpan m_oTimeToRun;
        private string m_sAutoloaderPath;
        private string m_sUserName;
        private string m_sPassword;

        public AutoloaderServiceConfig()
        {
            m_oTimeToRun = new TimeSpan(0);
            m_sAutoloaderPath = "";
            m_sUserName = "";
            m_sPassword = "";

            string sDir = this.GetType().Assembly.Location;
            // Cuts the assembly file name off at the last slash or backslash, leaving only its
            // folder.
            sDir = sDir.Substring(0, sDir.LastIndexOfAny(new char[] { '\\', '/' }));

            string sFile = sDir + CONFIGFILENAME;

            // A missing file leaves TimeToRun at zero (midnight) and the strings empty, so HasData
            // returns false.
            if (File.Exists(sFile))
                LoadFile(sFile);
        }

        /// <summary>
        /// Only the autoloader path counts; a file with just credentials or a time still reports no
        /// data.
        /// </summary>
        public bool HasData()
        {
            return (m_sAutoloaderPath != "");
        }

        public static void WriteFile(string ConfigFilePath, string AutoloaderPath, string UserName, string Password, TimeSpan TimeToRun)
        {
            StringBuilder sbTemp = new StringBuilder();

            sbTemp.Append(@"<configuration>");

            sbTemp.Append(@"<timetorun>");
            // TimeSpan.ToString writes the constant format, for example 02:30:00, which
            // TimeSpan.TryParse in LoadFile reads back.
            sbTemp.Append(TimeToRun);
            sbTemp.Append(@"</timetorun>");

            sbTemp.Append(@"<autoloader>");
            sbTemp.Append(SecurityElement.Escape(AutoloaderPath));
            sbTemp.Append(@"</autoloader>");

            sbTemp.Append(@"<password>");
            // Not escaped, because Base64 output contains no XML special characters.
            sbTemp.Append(EncryptString(Password));
            sbTemp.Append(@"</password>");

            sbTemp.Append(@"<username>");
            sbTemp.Append(SecurityElement.Escape(UserName));
            sbTemp.Append(@"</username>");

            sbTemp.Append(@"</configuration>");

            File.WriteAllText(ConfigFilePath, sbTemp.ToString());
        }

        private void LoadFile(string sPath)
        {
            XmlTextReader oFile = new XmlTextReader(sPath);

            oFile.WhitespaceHandling = WhitespaceHandling.None;
            // With no resolver, external resources referenced by the document are not fetched.
            oFile.XmlResolver = null;

            XmlDocument oDoc = new XmlDocument();
            oDoc.XmlResolver = null;
            oDoc.Load(oFile);

            // Reads elements in any order and ignores unknown names; if an element repeats, the
            // last one wins. The root element's name is not checked.
            foreach (XmlNode oNode in oDoc.DocumentElement.ChildNodes)
            {
                if (oNode.NodeType == XmlNodeType.Element)
                {
                    switch (oNode.Name)
                    {
                        case "timetorun":
                            // If parsing fails, TryParse sets the out value to TimeSpan.Zero, so a
                            // bad value means midnight.
                            TimeSpan.TryParse(oNode.InnerText, out m_oTimeToRun);
                            break;
                        case "autoloader":
                            m_sAutoloaderPath = oNode.InnerText;
                            break;
                        case "password":
                            m_sPassword = DecryptFromString(oNode.InnerText);
                            break;
                        case "username":
                            m_sUserName = oNode.InnerText;
                            break;
                    }
                }
            }

            oFile.Close();
        }

        public string AutoloaderPath
        {
            get
            {
                return m_sAutoloaderPath;
            }
        }

        public string UserName
        {
            get
            {
                return m_sUserName;
            }
        }

        public string Password
        {
            get
            {
                return m_sPassword;
            }
        }

        public TimeSpan TimeToRun
        {
            get
            {
                return m_oTimeToRun;
            }
            set
            {
                m_oTimeToRun = value;
            }
        }

        private static string EncryptString(string stringToEncrypt)
        {
            string sData = "";
            // Null or empty input gives an empty string rather than ciphertext.
            if (stringToEncrypt != null && stringToEncrypt.Length > 0)
            {
                // RijndaelManaged defaults to CBC mode with PKCS7 padding, which DecryptFromString
                // relies on.
                RijndaelManaged oRijndael = new RijndaelManaged();

                byte[] baryteKey = Encoding.UTF8.GetBytes(KEY);
                oRijndael.Key = baryteKey;
                byte[] baryteInitVector = Encoding.UTF8.GetBytes(IV);
                oRijndael.IV = baryteInitVector;

                ICryptoTransform oTransform = oRijndael.CreateEncryptor(baryteKey, baryteInitVector);
                MemoryStream oMemStream = new MemoryStream();
                CryptoStream oCryptoStream = new CryptoStream(oMemStream, oTransform, CryptoStreamMode.Write);
                byte[] baryteBuffer = Encoding.UTF8.GetBytes(stringToEncrypt);
                oCryptoStream.Write(baryteBuffer, 0, baryteBuffer.Length);
                // Writes the final padded block before ToArray. Without it, the last block would
                // be missing. A 5-byte password pads to one 16-byte block, which becomes 24 Base64
                // characters.
                oCryptoStream.FlushFinalBlock();
                byte[] baryteEncryptedData = oMemStream.ToArray();
                oCryptoStream.Close();

                sData = Convert.ToBase64String(baryteEncryptedData);
            }

            return sData;
        }

        private static string DecryptFromString(string data)
        {
            byte[] baryteKey = Encoding.UTF8.GetBytes(KEY);
            byte[] baryteInitVector = Encoding.UTF8.GetBytes(IV);
            byte[] baryteEncryptedData = Convert.FromBase64String(data);

            RijndaelManaged oRijndael = new RijndaelManaged();
            oRijndael.Key = baryteKey;
            oRijndael.IV = baryteInitVector;

            ICryptoTransform oTransform = oRijndael.CreateDecryptor(baryteKey, baryteInitVector);
            MemoryStream oMemStream = new MemoryStream(baryteEncryptedData);
            CryptoStream oCryptoStream = new CryptoStream(oMemStream, oTransform, CryptoStreamMode.Read);
            // The buffer is sized to the ciphertext, which is always longer than the plaintext
            // because of padding. For a 5-byte password, 16 bytes are allocated, and the 11 unused
            // bytes stay zero.
            byte[] baryteBuffer = new byte[baryteEncryptedData.Length];
            oCryptoStream.Read(baryteBuffer, 0, baryteBuffer.Length);
            // Turns those zero bytes into spaces and trims them. As a result, leading or trailing
            // spaces in the stored password are removed as well.
            string sDecryptedData = Encoding.UTF8.GetString(baryteBuffer).Replace('\0', ' ').Trim();
            oCryptoStream.Close();

            return sDecryptedData;
        }
    }
}
