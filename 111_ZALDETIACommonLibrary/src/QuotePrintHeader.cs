/*
 * Holds printable quote headers (name, address text, logo, default flag, user assignments and an
 * optional action) and a list of them. Each header is persisted three ways: as XML with one
 * element per field through XmlWriter, by parsing that XML back through XmlDocument, and as
 * versioned binary through the base class's SerializationWriter and SerializationReader. The name
 * is stored once without decoration and shown with a leading asterisk while the header is the
 * default. Every serializer writes and reads that raw name, and the list matches headers by it.
 * The list's Default setter moves the default flag from one name to another.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class holds information for a QuotePrintHeader
    /// </summary>
    public class QuotePrintHeader : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version tag written first in the binary form. LoadBinarySerialization throws on any
        /// other value, so adding, removing or reordering binary fields means changing this number
        /// together with both binary methods.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = (Int16)2;
        public Guid? QuotePrintHeaderID { get; set; }

        /// <summary>
        /// Raw stored name shared by Name and RealName. It is never decorated, because only the
        /// Name getter adds the asterisk.
        /// </summary>
        private String m_sName = String.Empty;

        /// <summary>
        /// Display name. When Default is true it prefixes "*" unless the stored name already
        /// contains an asterisk anywhere, so "Main" shows as "*Main" while "A*B" shows unchanged.
        /// The setter stores the value exactly as given, so assigning a displayed name back here
        /// would save the asterisk into the raw name.
        /// </summary>
        public String Name
        {
            get
            {
                if (Default)
                {
                    if (m_sName.Contains("*"))
                    {
                        return m_sName;
                    }
                    return String.Format("*{0}", m_sName);
                }
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }
        /// <summary>
        /// Undecorated access to the same field. The loaders and the list's lookups use this, so
        /// the default marker never takes part in matching or storage.
        /// </summary>
        public String RealName
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public String FormattedAddressInfomation { get; set; }
        public string LogoID { get; set; }
        public Byte[] Logo { get; set; }
        /// <summary>
        /// Read by Name, ToString and the list's Default property. Copy and Clone both produce a
        /// header with this set to false.
        /// </summary>
        public Boolean Default { get; set; }

        public int AssignedBy { get; set; }
        public Guid UserID { get; set; }

        public Guid? AssignedUserID { get; set; }
        public List<Guid> RelatedUsers { get; set; }
        public QuotePrintHeaderAction? Action { get; set; }
        /// <summary>
        /// Returns the QuotePrintHeader's "nicename"
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Same marking rule as the Name getter, so wherever the header is shown through
            // ToString it matches Name.
            if (Default)
            {
                if (m_sName.Contains("*"))
                {
                    return m_sName;
                }
                return String.Format("*{0}", m_sName);
            }
            return m_sName;
        }
        /// <summary>
        /// Makes a duplicate of the QuotePrintHeader
        /// </summary>
        /// <returns></returns>
        public QuotePrintHeader Copy()
        {
            // Builds a new header with a fresh ID, the name "Copy of " plus the raw name and
            // Default off. For example, a default header whose name shows as "*Main" yields "Copy
            // of Main". The Logo array and RelatedUsers list are the same instances as in the
            // source, and Action is not carried over.
            return new QuotePrintHeader
            {
                QuotePrintHeaderID = Guid.NewGuid(),
                Name = String.Format("Copy of {0}", m_sName),
                FormattedAddressInfomation = this.FormattedAddressInfomation,
                LogoID = this.LogoID,
                Logo = this.Logo,
                Default = false,
                AssignedBy = this.AssignedBy,
                AssignedUserID = this.AssignedUserID,
                UserID = this.UserID,
                RelatedUsers = this.RelatedUsers
            };
        }

        /// <summary>
        /// Keeps the same ID and raw name, but sets Default to false and AssignedBy to 0.
        /// AssignedUserID and Action are not carried over. The Logo array and RelatedUsers list are
        /// the same instances as in this header.
        /// </summary>
        public QuotePrintHeader Clone()
        {
            return new QuotePrintHeader
            {
                QuotePrintHeaderID = this.QuotePrintHeaderID,
                Name = this.m_sName,
                FormattedAddressInfomation = this.FormattedAddressInfomation,
                LogoID = this.LogoID,
                Logo = this.Logo,
                Default = false,
                AssignedBy = 0,
                UserID = this.UserID,
                RelatedUsers = this.RelatedUsers
            };
        }
        #region Serialization
        /// <summary>
        /// Writes one QuotePrintHeader element with a child per field in a fixed order. The loader
        /// looks children up by name, so it does not depend on this order. Null nullable values and
        /// a null Logo become empty elements, which the loader treats as "leave unset".
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("QuotePrintHeader");

            myXmlTextWriter.WriteStartElement("QuotePrintHeaderID");
            myXmlTextWriter.WriteString(this.QuotePrintHeaderID.HasValue ? this.QuotePrintHeaderID.Value.ToString() : String.Empty);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(m_sName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("FormattedAddressInfomation");
            // A null FormattedAddressInfomation is written as empty text.
            myXmlTextWriter.WriteString(this.FormattedAddressInfomation);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LogoID");
            myXmlTextWriter.WriteString(this.LogoID);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Logo");
            if (this.Logo != null)
            {
                // Logo bytes are written as Base64 text so arbitrary binary content fits in an XML
                // text node. LoadSerialization decodes it with Convert.FromBase64String.
                myXmlTextWriter.WriteString(Convert.ToBase64String(this.Logo));
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Default");
            // bool.ToString yields "True" or "False", which bool.Parse accepts on load.
            myXmlTextWriter.WriteString(this.Default.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("AssignedBy");
            myXmlTextWriter.WriteString(this.AssignedBy.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UserID");
            myXmlTextWriter.WriteString(this.UserID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("AssignedUserID");
            myXmlTextWriter.WriteString(this.AssignedUserID.HasValue ? this.AssignedUserID.Value.ToString() : String.Empty);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RelatedUsers");
            // Guids are joined with commas, so two users give "guid1,guid2". A null list and an
            // empty list both produce empty text, which the loader skips, leaving RelatedUsers
            // untouched.
            List<string> ruList = new List<string>();
            if (this.RelatedUsers != null)
            {
                foreach (Guid ruID in RelatedUsers)
                {
                    ruList.Add(ruID.ToString());
                }
            }
            myXmlTextWriter.WriteString(String.Join(",", ruList.ToArray()));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Action");
            // The enum is stored by its member name. Enum.Parse on load needs that name to still
            // exist in QuotePrintHeaderAction.
            myXmlTextWriter.WriteString(this.Action.HasValue ? this.Action.Value.ToString() : String.Empty);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Returns a string which represents the serialization of the current object
        /// </summary>
        /// <returns>A string(xml) of the serialized object</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The writer is flushed and closed before the StringBuilder is read, so buffered
            // output is complete in the returned string.
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            GetSerialization(xw);
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="serialization">String which represents the serialization data of this object</param>
        public void LoadSerialization(string serialization)
        {
            // Parses the whole string, then hands its document element to the node overload as the
            // header's root.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            XmlNode root = doc.DocumentElement;

            this.LoadSerialization(root);
        }

        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="Root">XmlNode for the root of the item in question(this object)</param>
        public void LoadSerialization(XmlNode Root)
        {
            // Every element except Logo must be present, because SelectSingleNode yields null for
            // a missing child and reading InnerText from null throws. Default, AssignedBy and
            // UserID must also hold parseable text. Empty QuotePrintHeaderID, AssignedUserID,
            // RelatedUsers and Action elements leave those properties as they were.
            CultureInfo ci = CultureInfo.InvariantCulture;

            XmlNode node = Root.SelectSingleNode("QuotePrintHeaderID");
            if (!String.IsNullOrEmpty(node.InnerText))
                this.QuotePrintHeaderID = new Guid(node.InnerText);

            node = Root.SelectSingleNode("Name");
            // RealName rather than Name, so the text is stored exactly as it was written, with no
            // asterisk handling.
            this.RealName = node.InnerText;

            node = Root.SelectSingleNode("FormattedAddressInfomation");
            this.FormattedAddressInfomation = node.InnerText;

            node = Root.SelectSingleNode("LogoID");
            this.LogoID = node.InnerText;

            node = Root.SelectSingleNode("Logo");
            if (node != null && !String.IsNullOrEmpty(node.InnerText))
                this.Logo = Convert.FromBase64String(node.InnerText);

            node = Root.SelectSingleNode("Default");
            this.Default = bool.Parse(node.InnerText);

            node = Root.SelectSingleNode("AssignedBy");
            this.AssignedBy = int.Parse(node.InnerText);

            node = Root.SelectSingleNode("UserID");
            this.UserID = new Guid(node.InnerText);

            node = Root.SelectSingleNode("AssignedUserID");
            if (!String.IsNullOrEmpty(node.InnerText))
                this.AssignedUserID = new Guid(node.InnerText);

            node = Root.SelectSingleNode("RelatedUsers");
            // Empty text is skipped. Otherwise a new list replaces any existing one, and each
            // comma-separated piece must be a valid Guid. An empty piece, such as one produced by
            // a trailing comma, makes new Guid throw.
            if (!String.IsNullOrEmpty(node.InnerText))
            {
                this.RelatedUsers = new List<Guid>();
                string[] ruIDs = node.InnerText.Split(',');
                if (ruIDs != null && ruIDs.Length > 0)
                {
                    foreach (string ruID in ruIDs)
                    {
                        Guid id = new Guid(ruID);
                        this.RelatedUsers.Add(id);
                    }
                }
            }

            node = Root.SelectSingleNode("Action");
            if (!String.IsNullOrEmpty(node.InnerText))
                this.Action = (QuotePrintHeaderAction)Enum.Parse(typeof(QuotePrintHeaderAction), node.InnerText);
        }
        #endregion

        #region Binary Serialization
        /// <summary>
        /// After the version, fields go out in a fixed order that LoadBinarySerialization reads
        /// back with matching types, so the two methods must change together. Null IDs are written
        /// as Guid.Empty and a missing Action as an empty string.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.QuotePrintHeaderID.HasValue ? this.QuotePrintHeaderID.Value : Guid.Empty);
            writer.Write(this.m_sName);
            writer.Write(this.FormattedAddressInfomation);
            writer.Write(this.LogoID);
            writer.Write(this.Logo);
            writer.Write(this.Default);

            writer.Write(this.AssignedBy);
            writer.Write(this.UserID);

            writer.Write(this.AssignedUserID.HasValue ? this.AssignedUserID.Value : Guid.Empty);
            writer.Write(this.RelatedUsers);
            writer.Write(this.Action.HasValue ? this.Action.Value.ToString() : String.Empty);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // A null ID saved as Guid.Empty is read back as Guid.Empty, not null. AssignedUserID
            // below behaves the same way.
            QuotePrintHeaderID = reader.ReadGuid();
            RealName = reader.ReadString();
            FormattedAddressInfomation = reader.ReadString();
            LogoID = reader.ReadString();
            Logo = reader.ReadByteArray();
            Default = reader.ReadBoolean();
            AssignedBy = reader.ReadInt32();

            UserID = reader.ReadGuid();
            AssignedUserID = reader.ReadGuid();
            Guid[] ruIDs = reader.ReadGuidArray();
            RelatedUsers = ruIDs.ToList();
            string actionString = reader.ReadString();
            // An empty string means no action was saved, so Action keeps its current value.
            if (!String.IsNullOrEmpty(actionString))
            {
                Action = (QuotePrintHeaderAction)Enum.Parse(typeof(QuotePrintHeaderAction), actionString);
            }
            // The reader is closed only on a top-level load. When CalledFromParent is true it
            // stays open so the caller can keep reading from it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// Header collection that adds lookup by raw name, a single default header, and XML and binary
    /// persistence of all items.
    /// </summary>
    public class QuotePrintHeaderList : WELLERIABinarySerializationList<QuotePrintHeader>
    {
        private const Int16 m_iBinarySerializeVersion = (Int16)1;

        /// <summary>
        /// Returns the first header with Default set, or null when none is flagged.
        /// </summary>
        public QuotePrintHeader Default
        {
            get
            {
                foreach (QuotePrintHeader q in this)
                {
                    if (q.Default)
                        return q;
                }
                return null;
            }
            // Matches by RealName. The value is added only if no header already has its name. The
            // first header already flagged default is then cleared, and every header whose
            // RealName equals value's is flagged. For example, with [A (default), B], setting
            // Default = B leaves A false and B true, while setting a new header C appends C and
            // flags it. A null value throws when value.RealName is read.
            set
            {
                if (this.Find(qph => qph.RealName == value.RealName) == null)
                {
                    Add(value);
                }
                var oldDefaultHeader = this.Find(qph => qph.Default);
                if (oldDefaultHeader != null)
                {
                    oldDefaultHeader.Default = false;
                }
                foreach (QuotePrintHeader q in this)
                {
                    if (q.RealName == value.RealName)
                        q.Default = true;
                }
            }
        }

        /// <summary>
        /// Case-sensitive exact match on the raw name, returning the first hit or null. A displayed
        /// name such as "*Main" does not match a header stored as "Main".
        /// </summary>
        public QuotePrintHeader this[string QuoteHeaderName]
        {
            get
            {
                foreach (QuotePrintHeader q in this)
                {
                    if (q.RealName == QuoteHeaderName)
                        return q;
                }
                return null;
            }
        }
        /// <summary>
        /// Wraps the elements of all headers in one QuotePrintHeaderList element, whose children
        /// are what LoadSerialization(XmlNode) iterates over.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuotePrintHeaderList");

            foreach (QuotePrintHeader q in this)
            {
                q.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }
        /// <summary>
        /// Returns a string which represents the serialization of the current object
        /// </summary>
        /// <returns>A string(xml) of the serialized object</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            GetSerialization(xw);
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="sXML">String which represents the serialization data of this object</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="RootNode">XmlNode for the root of the item in question(this object)</param>
        public void LoadSerialization(XmlNode RootNode)
        {
            // Each child node becomes a new header appended after the current items. Nothing is
            // cleared first, so loading the same XML twice duplicates every header.
            foreach (XmlNode node in RootNode.ChildNodes)
            {
                QuotePrintHeader q = new QuotePrintHeader();
                q.LoadSerialization(node);

                Add(q);
            }
        }

        /// <summary>
        /// Version tag for the list's own binary form, separate from the version 2 tag that each
        /// header writes.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return QuotePrintHeaderList.m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(QuotePrintHeader);
            }
        }
    }
}
