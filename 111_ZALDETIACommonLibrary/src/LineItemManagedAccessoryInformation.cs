/*
 * Holds one line item's managed accessory settings (a code and two flags) and moves them through
 * two formats. GetSerialization builds a small XML document and either LoadSerialization overload
 * reads it back, keeping each value in the first attribute of a named child element. The two
 * binary overrides, called by the WELLERIABinarySerialization base, write a version number and
 * then the fields in a fixed order that the loader must read back the same way.
 * AccessoryManagementInformation, in the same file, is a separate property holder with no
 * serialization of its own.
 */
using System;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Line item managed accessory information object.
    /// </summary>
    public class LineItemManagedAccessoryInformation : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written ahead of the fields in the binary stream; LoadBinarySerialization rejects any
        /// stream whose leading value differs from this one.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private string m_sManagedAccessoryCode;
        private bool m_bPackageSeparate;
        private bool m_bLockOutServiceFlag;
		
		/// <summary>
		/// Default constructor.
		/// </summary>
		public LineItemManagedAccessoryInformation()
		{	
            m_sManagedAccessoryCode = "";
            m_bPackageSeparate = false;
            m_bLockOutServiceFlag=false;
        }

        /// <summary>
        /// Create a copy of the object.
        /// </summary>
        /// <returns>A copy of the object.</returns>
        public LineItemManagedAccessoryInformation Clone()
        {
            // Copies the three values through the public setters into a new instance; the code
            // string is shared, but strings are immutable, so later changes to either object do
            // not reach the other.
            return new LineItemManagedAccessoryInformation()
            {
                ManagedAccessoryCode = this.ManagedAccessoryCode,
                PackageSeparate = this.PackageSeparate,
                LockOutServiceFlag = this.LockOutServiceFlag
            };
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="ManagedAccessoryCode">The managed accessory code.</param>
		public LineItemManagedAccessoryInformation(string  ManagedAccessoryCode)
		{	
            m_sManagedAccessoryCode = ManagedAccessoryCode;
            m_bPackageSeparate = false;
            m_bLockOutServiceFlag = false;
		}

        
        /// <summary>
        /// Same as the one-argument constructor but also sets the package-separate flag; the
        /// lock-out flag still starts false.
        /// </summary>
        public LineItemManagedAccessoryInformation(string ManagedAccessoryCode, bool PackageSeparate)
		{	
            m_sManagedAccessoryCode = ManagedAccessoryCode;
            m_bPackageSeparate = PackageSeparate;
            m_bLockOutServiceFlag = false;
		}
		
        /// <summary>
        /// Sets all three values at once; equivalent to the default constructor followed by the
        /// three property setters.
        /// </summary>
        public LineItemManagedAccessoryInformation(string ManagedAccessoryCode, bool PackageSeparate, bool LockOutServiceFlag)
		{	
            m_sManagedAccessoryCode = ManagedAccessoryCode;
            m_bPackageSeparate = PackageSeparate;
            m_bLockOutServiceFlag = LockOutServiceFlag;
		}
		/// <summary>
		/// The managed accessory code.
		/// </summary>
		public string ManagedAccessoryCode
		{
			set{m_sManagedAccessoryCode = value;}
            get { return m_sManagedAccessoryCode; }
		}
        public bool PackageSeparate
        {
            set { m_bPackageSeparate = value; }
            get { return m_bPackageSeparate; }
        }
        public bool LockOutServiceFlag
        {
            set { m_bLockOutServiceFlag = value; }
            get { return m_bLockOutServiceFlag; }
        }
        /// <summary>
        /// Writes a ManagedAccessoryInformation root with ManagedAccessoryCode, PackageSeparate and
        /// LockOutServiceFlag children, each holding its value in a Value attribute. For code "A1"
        /// with only PackageSeparate set, the children carry Value="A1", Value="True" and
        /// Value="False", because bool.ToString yields "True" or "False".
        /// </summary>
        public string GetSerialization()
        {
            
            StringBuilder sbserialize = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sbserialize, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ManagedAccessoryInformation");
                writer.WriteStartElement("ManagedAccessoryCode");
                    writer.WriteAttributeString("Value", m_sManagedAccessoryCode);
                writer.WriteEndElement();
           
                writer.WriteStartElement("PackageSeparate");
                    writer.WriteAttributeString("Value", m_bPackageSeparate.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("LockOutServiceFlag");
                    writer.WriteAttributeString("Value", m_bLockOutServiceFlag.ToString());
                writer.WriteEndElement();
            writer.WriteEndElement();
            // Flush and Close push everything buffered into the StringBuilder; reading it before
            // this point could return partial XML.
            writer.Flush();
            writer.Close();

            return sbserialize.ToString();
        }
        /// <summary>
        /// Parses the string and passes the root element to the node overload, so the child lookups
        /// there run against the root's direct children; malformed XML makes LoadXml throw
        /// XmlException.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(serialization);
            LoadSerialization(xdoc.DocumentElement);
        }

        /// <summary>
        /// Each value comes from the first attribute of the matching direct child of node; when a
        /// child is missing, the current value is left as it was.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode tempNode;
            tempNode = node.SelectSingleNode("ManagedAccessoryCode");
            if (tempNode != null)
            {
                // A child element with no attributes makes GetAttrValue return null, so the code
                // becomes null.
                m_sManagedAccessoryCode = GetAttrValue(tempNode, 0);
            }
            tempNode = node.SelectSingleNode("PackageSeparate");
            if (tempNode != null)
            {
                // TryParse writes false into the field when the text is null or not "true"/"false"
                // (case-insensitive), so an unreadable value clears the flag instead of keeping
                // its old value; the "True"/"False" written by GetSerialization round-trips.
                bool.TryParse(GetAttrValue(tempNode, 0), out m_bPackageSeparate);
            }
            tempNode = node.SelectSingleNode("LockOutServiceFlag");
            if (tempNode != null)
            {
                bool.TryParse(GetAttrValue(tempNode, 0), out m_bLockOutServiceFlag);
            }
        }

        /// <summary>
        /// Method that retrieves an attribute value from a specific node
        /// </summary>
        /// <param name="node">node to get attribute from</param>
        /// <returns>attribute value</returns>
        private string GetAttrValue(System.Xml.XmlNode node, int Count)
        {

            System.Xml.XmlNamedNodeMap attrColl = node.Attributes;
            if (attrColl.Count > 0)
            {
                return attrColl.Item(Count).Value;
            }
            return null;
        }

        /// <summary>
        /// Create a binary serialization of this object.
        /// </summary>
        /// <param name="writer">The serialization writer.</param>
        /// <param name="CalledFromParent">If true will not return a serialization.</param>
        /// <returns>The serialization data, if any.</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The fields go in alphabetical order of property name: lock-out flag, code,
            // package-separate flag. LoadBinarySerialization must read them in the same order,
            // since the stream carries no field names.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.LockOutServiceFlag);
            writer.Write(this.ManagedAccessoryCode);
            writer.Write(this.PackageSeparate);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Load the binary serialization.
        /// </summary>
        /// <param name="reader">The serialization reader.</param>
        /// <param name="CalledFromParent">If true will not close the reader after loading the object</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            // A mismatch throws a plain Exception before any field is read.
            if (Version != m_iBinarySerializeVersion) throw new Exception(SerializationReader.GetVersionMismatchMessage());
            LockOutServiceFlag=reader.ReadBoolean();
            ManagedAccessoryCode=reader.ReadString();
            PackageSeparate=reader.ReadBoolean();
            // When loaded as part of a parent, the reader stays open so the parent can go on
            // reading its own fields after this object's.
            if (!CalledFromParent) reader.Close();
        }
	}

	/// <summary>
	/// Stores only what callers assign; the default constructor leaves the strings null, the
	/// numbers 0 and LastUpdated at DateTime.MinValue.
	/// </summary>
	public class AccessoryManagementInformation
	{

        public int AccessoryManagementID
        {
            get
            {
                return m_iAccessoryManagementID;
            }
            set
            {
                m_iAccessoryManagementID = value;
            }
        }

        public string Code
        {
            get
            {
                return m_sCode;
            }
            set
            {
                m_sCode = value;
            }
        }

        public string Description
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }

        public int OrderBy
        {
            get
            {
                return m_iOrderBy;
            }
            set
            {
                m_iOrderBy = value;
            }
        }

        public string Security
        {
            get
            {
                return m_sSecurity;
            }
            set
            {
                m_sSecurity = value;
            }
        }

        public DateTime LastUpdated
        {
            get
            {
                return m_dtLastUpdated;
            }
            set
            {
                m_dtLastUpdated = value;
            }
        }

        public int Deleted
        {
            get
            {
                return m_iDeleted;
            }
            set
            {
                m_iDeleted = value;
            }
        }

		public AccessoryManagementInformation()
		{

		}

        private int m_iAccessoryManagementID;
        private string m_sCode;
        private string m_sDescription;
        private int m_iOrderBy;
        private string m_sSecurity;
        private DateTime m_dtLastUpdated;
        private int m_iDeleted;
	}
}
