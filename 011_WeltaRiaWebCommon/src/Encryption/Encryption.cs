/*
 * Groups RSA-style key material for a client and a server and reads, writes and converts files
 * that may be stored encrypted. AsymmetricServerAndClientKeys pairs a client's full
 * AsymmetricKeyContainer with the server's public key. FENMEROEncryptedFile does all its work in
 * its constructor: it classifies the file by extension, detects an encrypted header and fills both
 * the plain and encrypted forms of the bytes. FENMEROEncryptedHelper builds on that object to
 * return an icon, image, string or temporary file, and decides what it can return from the
 * extension-based file type.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Drawing;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;

namespace WeltaRia.WebCommon.Encryption
{
    /// <summary>
    /// Contains the client's public and private keys and the server's public key.
    /// </summary>
    public class AsymmetricServerAndClientKeys
    {
        #region PrivateVariables
        
        private AsymmetricKeyContainer m_oClientKeys;
        private Asymmetric.PublicKey m_oServerPublicKey;

        #endregion

        #region Constructor

        /// <summary>
        /// ClientKeys stays null after this constructor until the property is set, while the server
        /// key starts as a fresh empty PublicKey.
        /// </summary>
        public AsymmetricServerAndClientKeys()
        {
            m_oServerPublicKey = new Asymmetric.PublicKey ();
        }
        

        public AsymmetricServerAndClientKeys( AsymmetricKeyContainer clientKeys)
        {
            m_oClientKeys = clientKeys;
            m_oServerPublicKey = new Asymmetric.PublicKey ();
        }

        #endregion

        #region PublicProperties

        public AsymmetricKeyContainer ClientKeys
        {
            get { return m_oClientKeys; }
            set { m_oClientKeys = value; }
        }
        

        public Asymmetric.PublicKey ServerPublicKey
        {
            get { return m_oServerPublicKey; }
            set { m_oServerPublicKey = value; }
        }
        
        #endregion
    }


    /// <summary>
    /// Contains everything we need for building and sending a request.
    /// </summary>
    public class AsymmetricKeyContainer
    {
        /// <summary>
        /// Bit size used by the parameterless constructor when it chains into the key-generating
        /// constructor.
        /// </summary>
        const int KEY_SIZE = 2048;

        #region Variables

        private Asymmetric m_oSym;

        private Asymmetric.PublicKey m_oPublicKey;
        private Asymmetric.PrivateKey m_oPrivateKey;
        #endregion
         
        #region Constructors

        /// <summary>
        /// The new Asymmetric engine fills both key fields through the ref arguments, so every
        /// instance built this way has its own freshly generated keyset.
        /// </summary>
        public AsymmetricKeyContainer(int KeySize)
        {
             m_oSym = new Asymmetric(KeySize);
            m_oSym.GenerateNewKeyset(ref m_oPublicKey, ref m_oPrivateKey);
        }

        /// <summary>
        /// Wraps existing keys without generating any; only the engine is new, sized by KeySize.
        /// </summary>
        public AsymmetricKeyContainer(int KeySize, Asymmetric.PublicKey publicKey, Asymmetric.PrivateKey privateKey)
        {
             m_oSym = new Asymmetric(KeySize);

            m_oPublicKey = publicKey;
            m_oPrivateKey = privateKey;
        }
        
        /// <summary>
        /// The copy gets a new engine of the same bit size but is handed the current key objects,
        /// so no new keyset is generated.
        /// </summary>
        public AsymmetricKeyContainer Clone()
        {
            return( new AsymmetricKeyContainer(m_oSym.KeySizeBits, m_oPublicKey,m_oPrivateKey));
        }
        
        public AsymmetricKeyContainer() : this(KEY_SIZE)
        {
        }
        
        #endregion

        #region Properties

        /// <summary>
        /// Replacing the engine leaves the stored public and private keys unchanged.
        /// </summary>
        public Asymmetric Engine
        {
            get { return m_oSym; }
            set { m_oSym = value; }
        }
        

        public Asymmetric.PublicKey PublicKey
        {
            get { return m_oPublicKey; }
        }
        
        public Asymmetric.PrivateKey PrivateKey
        {
            get { return m_oPrivateKey; }
        }
        
        #endregion
    }
}
namespace WeltaRia.WebCommon.Encryption
{
    public static class FENMEROEncryptedHelper
    {
        /// <summary>
        /// Returns null when the extension does not mark the file as an image; whether the bytes
        /// are encrypted is handled by FENMEROEncryptedFile.
        /// </summary>
        public static System.Drawing.Icon LoadIcon(string File)
        {
            System.Drawing.Icon oIcon = null;

            FENMEROEncryptedFile EncFile = new FENMEROEncryptedFile(File);
            if (EncFile.FileType == FENMEROEncryptedClassTypes.Image)
            {
                oIcon = new System.Drawing.Icon(new MemoryStream(EncFile.DecryptedData));
            }

            return oIcon;
        }

        public static Image LoadImage(string File)
        {
            System.Drawing.Image oImage = null;

            FENMEROEncryptedFile EncFile = new FENMEROEncryptedFile(File);
            if (EncFile.FileType == FENMEROEncryptedClassTypes.Image)
            {
                oImage = System.Drawing.Image.FromStream(new MemoryStream(EncFile.DecryptedData));
            }

            return oImage;
        }

        /// <summary>
        /// The out parameter is always assigned, so callers get the parsed file even when the
        /// result is empty because the extension is not a web page type.
        /// </summary>
        public static string LoadString(string File, out FENMEROEncryptedFile FENMEROEncFile)
        {
            string Page = string.Empty;

            FENMEROEncFile = new FENMEROEncryptedFile(File);

            if (FENMEROEncFile.FileType == FENMEROEncryptedClassTypes.WebPage)
            {
                Page = Encoding.UTF8.GetString(FENMEROEncFile.DecryptedData);
            }

            return Page;
        }

        /// <summary>
        /// The temporary name has ".tmp" swapped for the source file's extension, so for example
        /// "tmpAB12.tmp" with ".png" becomes "tmpAB12.png" and the file carries the original type;
        /// the decrypted bytes are then written into it and the new path is returned.
        /// </summary>
        public static string CreateTempFile(FENMEROEncryptedFile FENMEROEncFile)
        {
            var TempFileName = Path.GetTempFileName();
            var FileName = TempFileName.Replace(".tmp", FENMEROEncFile.FileExtension);

            File.Move(TempFileName, FileName);

            var Stream = new System.IO.FileStream(FileName, System.IO.FileMode.OpenOrCreate);
            var Writer = new System.IO.BinaryWriter(Stream);
            Writer.Write(FENMEROEncFile.DecryptedData);

            Writer.Close();
            Stream.Close();

            return FileName;
        }
    }

    public class FENMEROEncryptedFile
    {
        private Symmetric m_oSym;

        /// <summary>
        /// Version number written at the front of the encrypted layout and serialized again in
        /// SetEncrypted to work out the minimum length of a file that can hold a header.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private const string m_sFENMEROEncryptedHeader = "WTSENCFILE";
        private const int m_iBinarySerializationHeaderLength = 7;

        public string File { get; private set; }

        public bool Encrypted { get; private set; }

        public string FileExtension { get; private set; }

        public byte[] DecryptedData { get; private set; }

        public byte[] EncryptedData { get; private set; }

        public byte[] EncryptedHeaderWithData { get; private set; }

        public FENMEROEncryptedClassTypes FileType
        {
            get;
            private set;
        }

        /// <summary>
        /// All reading, classification and encryption or decryption happen here, so constructing an
        /// instance opens the file twice and throws if it cannot be read.
        /// </summary>
        public FENMEROEncryptedFile(string File)
        {
            this.File = File;

            Initialize();
        }

        /// <summary>
        /// Order matters: the file type is derived from the extension, the encrypted flag must be
        /// known before SetData picks a branch, and SetData needs the cipher from SetSymmetric.
        /// </summary>
        private void Initialize()
        {
            SetSymmetric();
            SetFileExtension();
            SetFileType();
            SetEncrypted();
            SetData();
        }

        private Boolean ByteArrayCompare(byte[] a1, byte[] a2)
        {
            if (a1.Length != a2.Length)
                return (false);

            for (int i = 0; i < a1.Length; i++)
                if (a1[i] != a2[i])
                    return (false);

            return (true);
        }

        private void SetEncrypted()
        {
            using (var Stream = new FileStream(File, FileMode.Open))
            {
                using (var binReader = new BinaryReader(Stream))
                {
                    using (var SW = new SerializationWriter())
                    {
                        SW.WriteOptimized((short)m_iBinarySerializeVersion);

                        // Files too short to hold the serialized version plus the header text
                        // leave Encrypted at its default of false and are treated as plain.
                        if (Stream.Length >= (m_sFENMEROEncryptedHeader.Length + SW.ToArray().Length))
                        {
                            byte[] ByteArray = new byte[m_sFENMEROEncryptedHeader.Length];

                            binReader.ReadBytes(m_iBinarySerializationHeaderLength); //bytes written for ZALDETIA Serialization prefix. Version short + 2 bytes wide length
                            binReader.Read(ByteArray, 0, m_sFENMEROEncryptedHeader.Length);

                            // The header is read with the string's character count as its byte
                            // count, then compared byte for byte against its UTF-8 form.
                            Encrypted = ByteArrayCompare(ByteArray, Encoding.UTF8.GetBytes(m_sFENMEROEncryptedHeader));
                        }
                    }
                }
            }
        }

        private void SetFileExtension()
        {
            FileExtension = Path.GetExtension(File);
        }

        private void SetFileType()
        {
            List<string> Ext = new List<string>();
            List<string> WebPExt = new List<string>();

            Ext.AddRange(".gif,.jpeg,.jpg,.png,.bmp,.tiff,.ico".Split(','));
            WebPExt.AddRange(".html,.htm,.mht".Split(','));

            // List.Contains uses exact string equality, so ".PNG" or ".Jpg" falls through to
            // Unknown.
            if (Ext.Contains(FileExtension))
            {
                FileType = FENMEROEncryptedClassTypes.Image;
            }
            else if (WebPExt.Contains(FileExtension))
            {
                FileType = FENMEROEncryptedClassTypes.WebPage;
            }
            else
            {
                FileType = FENMEROEncryptedClassTypes.Unknown;
            }
        }

        private void SetData()
        {
            byte[] ByteArray = System.IO.File.ReadAllBytes(File);

            // Encrypted files are unpacked and decrypted; plain files are kept as they are and
            // encrypted, so both DecryptedData and EncryptedData are always set.
            if (Encrypted)
            {
                using (var SR = new SerializationReader(ByteArray))
                {
                    SR.ReadOptimizedInt16(); //FENMERO Encrypted File Version
                    SR.ReadByteArray(); //Header
                    EncryptedData = SR.ReadByteArray();
                    DecryptedData = DecryptData(EncryptedData);
                }
            }
            else
            {
                DecryptedData = ByteArray;
                EncryptedData = EncryptData(ByteArray);
            }

            // Packs the version, header and encrypted bytes in the same order the encrypted branch
            // reads them back, so saving EncryptedHeaderWithData yields a file this class later
            // detects as encrypted.
            using (var SW = new SerializationWriter())
            {
                SW.WriteOptimized((short)m_iBinarySerializeVersion);
                SW.Write(Encoding.UTF8.GetBytes(m_sFENMEROEncryptedHeader));
                SW.Write(EncryptedData);
                SW.Flush();

                EncryptedHeaderWithData = SW.ToArray();
            }
        }

        private void SetSymmetric()
        {
            // Every instance builds the same Rijndael cipher with a fixed 128-bit key, so data
            // encrypted by one instance can be decrypted by any other.
            m_oSym = new Symmetric(Symmetric.Provider.Rijndael, true);
            m_oSym.KeySizeBits = 128;
            m_oSym.Key = new Data("PLACEHOLDER_KEY!", Encoding.UTF8);
        }

        private byte[] DecryptData(byte[] data)
        {
            Data bytes = new Data(data);

            return m_oSym.Decrypt(bytes).Bytes;
        }

        private byte[] EncryptData(byte[] data)
        {
            Data bytes = new Data(data);

            return m_oSym.Encrypt(bytes).Bytes;
        }

    }

}
