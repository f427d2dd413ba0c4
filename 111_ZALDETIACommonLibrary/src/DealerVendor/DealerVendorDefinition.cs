/*
 * Holds one dealer vendor's connection settings (ID, name, install folder, login, caching, status,
 * type, remote-login flag) and an optional icon, and converts them to and from both an XML string
 * and a versioned binary stream. The icon lives in two forms: the compressed bytes in IconComp,
 * which both serializers carry, and an Image that the Icon getter decodes from those bytes on
 * first use. The XML writer and reader must agree on element names, and the binary writer and
 * reader must agree on the exact order and encoding of every field.
 */
using System;
using System.Linq;
using System.Text;

using System.Xml;
using System.IO;
using System.Drawing;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.DealerVendor
{
    /// <summary>
    /// The dealer vendor object represents a Paradigm+ Dealer 
    /// installation. 
    /// </summary>
    public class DealerVendorDefinition : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version written at the start of the binary stream. LoadBinarySerialization rejects any
        /// stream whose first value differs, so a change to the binary field layout goes with a
        /// change to this number.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region "Constructors"
        public DealerVendorDefinition()
        {
        }
        #endregion

        #region "Properites"
        private int m_iID;
        public int ID
        {
            get
            {
                return this.m_iID;
            }
            set
            {
                this.m_iID = value;
            }
        }

        private string m_sName;
        public string Name
        {
            get
            {
                return this.m_sName;
            }
            set
            {
                this.m_sName = value;
            }
        }

        private string m_sInstallLocation;
        public string InstallLocation
        {
            get
            {
                return this.m_sInstallLocation;
            }
            set
            {
                this.m_sInstallLocation = value;
            }
        }

        private string m_sUserName;
        public string UserName
        {
            get
            {
                return this.m_sUserName;
            }
            set
            {
                this.m_sUserName = value;
            }
        }

        private string m_sPassword;
        public string Password
        {
            get
            {
                return this.m_sPassword;
            }
            set
            {
                this.m_sPassword = value;
            }
        }

        private bool m_bEnableCaching;
        public bool EnableCaching
        {
            get
            {
                return this.m_bEnableCaching;
            }
            set
            {
                this.m_bEnableCaching = value;
            }
        }

        private int m_iCachePriority;
        public int CachePriority
        {
            get
            {
                return this.m_iCachePriority;
            }
            set
            {
                this.m_iCachePriority = value;
            }
        }

        private DealerVendorStatus m_eDealerVendorStatus;
        public DealerVendorStatus Status
        {
            get
            {
                return m_eDealerVendorStatus;
            }
            set
            {
                m_eDealerVendorStatus = value;
            }
        }

        private DealerVendorType m_eVendorType;
        public DealerVendorType Type
        {
            get
            {
                return m_eVendorType;
            }
            set
            {
                m_eVendorType = value;
            }
        }

        /// <summary>
        /// Image decoded from m_btIconComp, kept here once decoded or once assigned through the
        /// Icon setter.
        /// </summary>
        private Image m_oIcon;
        private byte[] m_btIconComp;
        /// <summary>
        /// Set once m_oIcon has been decoded or assigned, so the getter skips decoding while it is
        /// true.
        /// </summary>
        private bool m_bIconLoaded;
        public Image Icon
        {
            get
            {
                // Decoding happens only when the image is not yet loaded and there are compressed
                // bytes; with null or empty bytes the getter returns whatever m_oIcon holds, which
                // is null unless an image was assigned.
                if (!m_bIconLoaded && m_btIconComp != null && m_btIconComp.Length > 0)
                {
                    // The bytes are unzipped first and then read as an image stream, the reverse
                    // of the setter's save-then-zip order.
                    byte[] btArray = Zip.UnZipDataByte(m_btIconComp);
                    m_oIcon = Image.FromStream(BaseSerializationHelper.ReadFully(btArray));
                    m_bIconLoaded = true;
                }

                return m_oIcon;
            }
            // Setting null clears the image and the previous IconComp bytes.
            // GetSerialization writes IconComp only when it holds data.
            set
            {
                m_oIcon = value;
                m_bIconLoaded = true;

                if (m_oIcon != null)
                {
                    MemoryStream stream = new MemoryStream();
                    // The image is re-saved in the format chosen by GetSaveImageFormat and the
                    // result is zipped, so IconComp holds compressed image bytes ready for both
                    // serializers.
                    m_oIcon.Save(stream, this.GetSaveImageFormat(m_oIcon.RawFormat));
                    m_btIconComp = Zip.ZipData(stream.ToArray());
                }
                else
                {
                    m_btIconComp = null;
                }
            }
        }

        public byte[] IconComp
        {
            get
            {
                return this.m_btIconComp;
            }
            set
            {
                this.m_btIconComp = value;
            }
        }

        /// <summary>
        /// True only when a fixed executable file exists directly under InstallLocation.
        /// </summary>
        public bool InstallLocationExists 
        {
            get
            {
                // The path is built by plain string concatenation, so InstallLocation "C:\Dealer"
                // checks "C:\Dealer\" followed by the executable name; a null InstallLocation
                // leaves only the backslash and file name.
                bool bLocationExists = true;

                // If the installation does not exist then set accordingly.
                if (!File.Exists(this.InstallLocation + @"\ParadigmPlus.exe"))
                    bLocationExists = false;

                return bLocationExists;
            }
        }

        /// <summary>
        /// True only when UserName and Password are non-empty and InstallLocation is non-empty and
        /// passes InstallLocationExists; for example, a blank Password alone makes it false even
        /// with a valid install folder.
        /// </summary>
        public bool HasLoginAndPath
        {
            get
            {
                bool bHasLoginAndPath = true;

                if (this.UserName == null || this.UserName.Length == 0)
                    bHasLoginAndPath = false;

                if (this.Password == null || this.Password.Length == 0)
                    bHasLoginAndPath = false;

                // The null and length checks come first, so || skips the file-system check when
                // InstallLocation is empty.
                if (this.InstallLocation == null || this.InstallLocation.Length == 0
                    || !this.InstallLocationExists)
                {
                    bHasLoginAndPath = false;
                }

                return bHasLoginAndPath;
            }
        }

        public bool LoginRemotely
        {
            get;
            set;
        }
        #endregion

        /// <summary>
        /// Returns null unless the install executable is found; otherwise the images subfolder is
        /// appended with Path.Combine, so "C:\Dealer" gives "C:\Dealer\Configurators\PP\Images".
        /// </summary>
        public string GetWindowAndDoorConfiguratorImagesPath()
        {
            string sPath = null;
            if( InstallLocationExists == true )
            {
                sPath = System.IO.Path.Combine(InstallLocation, @"Configurators\PP\Images");
            }
            return sPath;
        }

        /// <summary>
        /// This function is used to display the dealer vendor to the user. Note that in C#
        /// when a function of this type "ToString" is defined then this function is automatically
        /// called to represent the object when it is displayed in a user interface such as a combo
        /// box, listbox, etc.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return this.m_sName;
        }

        /// <summary>
        /// Writes a DealerVendor element with one child per property in a fixed order, and
        /// LoadSerialization finds them by name. Booleans go out as "True" or "False" from
        /// ToString, which bool.Parse reads back, and Status and Type go out as their integer
        /// values. A null string property is written as an empty element, so after a round trip it
        /// comes back as an empty string, not null.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("DealerVendor");

            xw.WriteStartElement("CachePriority");
            xw.WriteString(this.CachePriority.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("EnableCaching");
            xw.WriteString(this.EnableCaching.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("ID");
            xw.WriteString(this.ID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("InstallLocation");
            xw.WriteString(this.InstallLocation);
            xw.WriteEndElement();

            xw.WriteStartElement("Name");
            xw.WriteString(this.Name);
            xw.WriteEndElement();

            xw.WriteStartElement("Password");
            xw.WriteString(this.Password);
            xw.WriteEndElement();

            xw.WriteStartElement("Status");
            xw.WriteString(Convert.ToInt32(this.Status).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("UserName");
            xw.WriteString(this.UserName);
            xw.WriteEndElement();

            xw.WriteStartElement("Type");
            xw.WriteString(Convert.ToInt32(this.Type).ToString());
            xw.WriteEndElement();

            // IconComp is the only element left out when empty; its bytes become base64 text,
            // which the loader turns back with Convert.FromBase64String.
            if (IconComp != null && IconComp.Length > 0)
            {
                xw.WriteStartElement("IconComp");
                // Convert the array to base64 format 
                xw.WriteBase64(IconComp, 0, IconComp.Length);
                xw.WriteEndElement();
            }

            xw.WriteStartElement("LoginRemotely");
            xw.WriteString(this.LoginRemotely.ToString());
            xw.WriteEndElement();

            xw.WriteEndElement(); // </DealerVendor>

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public void LoadSerialization(String serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);

            LoadSerialization(xd.DocumentElement);
        }

        /// <summary>
        /// Reads child elements by name, so their order in the XML does not matter. Every element
        /// before IconComp is required: a missing one leaves xnTemp null and the InnerText access
        /// throws. Non-numeric or non-boolean text makes the Parse calls throw, leaving the object
        /// partly updated.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xnTemp;

            xnTemp = node.SelectSingleNode("CachePriority");
            this.CachePriority = Int32.Parse(xnTemp.InnerText);

            xnTemp = node.SelectSingleNode("EnableCaching");
            this.EnableCaching = bool.Parse(xnTemp.InnerText);

            xnTemp = node.SelectSingleNode("ID");
            this.ID = Int32.Parse(xnTemp.InnerText);

            xnTemp = node.SelectSingleNode("InstallLocation");
            this.InstallLocation = xnTemp.InnerText;

            xnTemp = node.SelectSingleNode("Name");
            this.Name = xnTemp.InnerText;

            xnTemp = node.SelectSingleNode("Password");
            this.Password = xnTemp.InnerText;

            xnTemp = node.SelectSingleNode("Status");
            this.Status = (DealerVendorStatus)Int32.Parse(xnTemp.InnerText);

            xnTemp = node.SelectSingleNode("UserName");
            this.UserName = xnTemp.InnerText;

            xnTemp = node.SelectSingleNode("Type");
            this.Type = (DealerVendorType)Int32.Parse(xnTemp.InnerText);

            // IconComp and LoginRemotely are optional; when absent, the current values stay as
            // they were.
            xnTemp = node.SelectSingleNode("IconComp");
            if (xnTemp != null)
                this.IconComp = Convert.FromBase64String(xnTemp.InnerText);

            xnTemp = node.SelectSingleNode("LoginRemotely");
            if (xnTemp != null)
                this.LoginRemotely = Convert.ToBoolean(xnTemp.InnerText);
        }

        /// <summary>
        /// Writes the version, then each field in the order LoadBinarySerialization reads it, so
        /// any field added, removed or moved must change in both methods. CachePriority goes in
        /// plain and ID in optimized form, and the reader uses ReadInt32 and ReadOptimizedInt32 to
        /// match.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            #region "All Binary Serializable attributues should be serialized here."
            writer.Write(this.CachePriority);
            writer.Write(this.EnableCaching);
            writer.WriteOptimized(this.ID);
            writer.Write(this.InstallLocation);
            writer.Write(this.Name);
            writer.Write(this.Password);
            // Enums are stored as their integer values and cast back on load.
            writer.WriteOptimized(Convert.ToInt32(this.Status));             
            writer.Write(this.UserName);
            writer.WriteOptimized(Convert.ToInt32(this.Type));
            writer.Write(this.IconComp);
            writer.Write(this.LoginRemotely);
            #endregion

            // CalledFromParent is passed on to SerializationWriter.ReturnData, which produces the
            // returned bytes.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version must be the first value read, mirroring the first value written.
            short iVersionRetrieved = reader.ReadOptimizedInt16();

            if (iVersionRetrieved != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            #region "All Binary Serializable attributues should be loaded here."
            this.CachePriority = reader.ReadInt32();
            this.EnableCaching = reader.ReadBoolean();
            this.ID = reader.ReadOptimizedInt32();
            this.InstallLocation = reader.ReadString();
            this.Name = reader.ReadString();
            this.Password = reader.ReadString();
            this.Status = (DealerVendorStatus)reader.ReadOptimizedInt32();
            this.UserName = reader.ReadString();
            this.Type = (DealerVendorType)reader.ReadOptimizedInt32();
            this.IconComp = reader.ReadByteArray();
            this.LoginRemotely = reader.ReadBoolean();
            #endregion

            // The reader is closed only for a standalone load; when a parent passes its reader in,
            // it stays open so the parent can go on reading later objects from the same stream.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #region "Private Utilities"
        /// <summary>
        /// Maps the image's original format to a format to save it in: GIF, icon, JPEG and PNG keep
        /// their format, matched by Guid, and anything else, such as a bitmap, is saved as PNG.
        /// </summary>
        private System.Drawing.Imaging.ImageFormat GetSaveImageFormat(System.Drawing.Imaging.ImageFormat RawFormat)
        {
            System.Drawing.Imaging.ImageFormat imgFormat = System.Drawing.Imaging.ImageFormat.Png;

            if (RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Gif.Guid)
            {
                imgFormat = System.Drawing.Imaging.ImageFormat.Gif;
            }
            else if (RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Icon.Guid)
            {
                imgFormat = System.Drawing.Imaging.ImageFormat.Icon;
            }
            else if (RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Jpeg.Guid)
            {
                imgFormat = System.Drawing.Imaging.ImageFormat.Jpeg;
            }
            else if (RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Png.Guid)
            {
                imgFormat = System.Drawing.Imaging.ImageFormat.Png;
            }

            return imgFormat;
        }
        #endregion
        /// <summary>The user the vendor logs in as, when the vendor has its own login.</summary>
        public System.Guid? User_ID { get; set; }
    }
}
