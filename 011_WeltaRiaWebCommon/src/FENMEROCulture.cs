using System;
using System.Xml;
using System.Text;
using System.Globalization;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// Represents a list of valid cultures
    /// </summary>
    public class FENMEROCultureList : WELLERIAWebServicesCommonBinarySerializationList<FENMEROCulture>
    {
        /// <summary>
        /// Must change together with the layout that FENMEROCulture writes. A reader built for one
        /// version rejects data from any other.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(FENMEROCulture); }
        }


        /// <summary>
        /// Serialize this list
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;

            XmlWriter w = XmlWriter.Create(sb, xws);

            w.WriteStartElement("FENMEROCultureList");

            foreach (FENMEROCulture culture in this)
            {
                // Each culture is inserted as raw markup, so its own XML sits inside the list root
                // unescaped.
                w.WriteRaw(culture.GetSerialization());
            }
            w.WriteEndElement();

            w.Flush();
            w.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Load a list from a serialized string
        /// </summary>
        /// <param name="sXML"></param>
        public void LoadSerialization(String sXML)
        {
            XmlDocument xml = new XmlDocument();
            xml.LoadXml(sXML);

            // Every child node becomes a culture, including whitespace or comment nodes if the
            // input has any. Such a node makes the FENMEROCulture constructor throw, because it has no
            // LCID child.
            foreach (XmlNode child in xml.DocumentElement.ChildNodes)
            {
                FENMEROCulture culture = new FENMEROCulture(child);
                this.Add(culture);
            }
        }
    }

    /// <summary>
    /// Simple class representing a culture
    /// </summary>
    public class FENMEROCulture : WELLERIAWebServicesCommonBinarySerialization
    {
        /// <summary>
        /// Version written first in the binary form. LoadBinarySerialization throws on any other
        /// value, so bump it whenever the field layout below changes.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Empty Consructor
        /// </summary>
        public FENMEROCulture()
        { }

        /// <summary>
        /// Constructor which will deserialize the given XmlNode
        /// </summary>
        /// <param name="node"></param>
        public FENMEROCulture(XmlNode node)
        {
            this.LoadSerialization(node);
        }
        public FENMEROCulture(int lcid, bool isParent, int? parentId)
        {
            this.LCID = lcid;
            this.IsParent = isParent;
            this.ParentId = parentId;
        }


        /// <summary>
        /// LCID of the culture
        /// </summary>
        public int LCID { get; private set; }

        /// <summary>
        /// Is this a parent culture?
        /// </summary>
        public bool IsParent { get; private set; }
        /// <summary>
        /// What is this cultures parent?
        /// </summary>
        public int? ParentId { get; private set; }

        #region Serialization

        /// <summary>
        /// Serializes this object into XML
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;

            XmlWriter w = XmlWriter.Create(sb, xws);

            // Invariant culture keeps the digits free of locale formatting, so the text parses
            // back with Int32.TryParse.
            IFormatProvider MyCI = System.Globalization.CultureInfo.InvariantCulture;

            w.WriteStartElement("FENMEROCulture");

            w.WriteStartElement("LCID");
            w.WriteString(this.LCID.ToString(MyCI));
            w.WriteEndElement();

            // IsParent is written only when true, as "1". When absent, the reader keeps the
            // default false.
            if (this.IsParent)
            {
                w.WriteStartElement("IsParent");
                w.WriteString(Convert.ToInt32(this.IsParent).ToString(MyCI));
                w.WriteEndElement();
            }
            
            // ParentId is left out when null. The reader then leaves it unset.
            if (this.ParentId != null)
            {
                w.WriteStartElement("ParentId");
                w.WriteString(this.ParentId.Value.ToString(MyCI));
                w.WriteEndElement();
            }

      


            w.WriteEndElement();

            w.Flush();
            w.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads a serialization from an XML string
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(String serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads a serialization from an XML node
        /// </summary>
        /// <param name="Root"></param>
        public void LoadSerialization(XmlNode Root)
        {
            IFormatProvider MyCI = System.Globalization.CultureInfo.InvariantCulture;
            int testint;

            // A missing LCID element makes node null, and reading InnerText then throws. Text that
            // is not an integer leaves LCID unchanged.
            XmlNode node = Root.SelectSingleNode("LCID");

            if (Int32.TryParse(node.InnerText, out testint))
            {
                this.LCID = testint;
            }
            
            node = Root.SelectSingleNode("IsParent");
            if (node != null && Int32.TryParse(node.InnerText, out testint))
            {
                   // Any non-zero integer counts as true. For example, "1" gives true and "0"
                   // gives false.
                   this.IsParent = Convert.ToBoolean(testint);
            }
            
            node = Root.SelectSingleNode("ParentId");
            if (node != null && Int32.TryParse(node.InnerText, out testint))
            {
                this.ParentId = testint;
            }
        }

        #endregion

        #region Binary Serialization

        /// <summary>
        /// Serialize this object
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //Raw data
            writer.WriteOptimized(this.LCID);
            // The field order (version, LCID, IsParent, presence flag, ParentId) must match
            // LoadBinarySerialization exactly.
            writer.Write(this.IsParent);
            if (this.ParentId.HasValue)
            {
                // The presence flag tells the reader whether a ParentId value follows. This is how
                // null is kept apart from zero.
                writer.Write(true);
                writer.WriteOptimized(this.ParentId.Value);
            }
            else
            {
                writer.Write(false);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Hydrate this object
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="CalledFromParent"></param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            //Raw data
            this.LCID = reader.ReadOptimizedInt32();
            this.IsParent = reader.ReadBoolean();
            if (reader.ReadBoolean())
            {
                this.ParentId = reader.ReadOptimizedInt32();
            }

            // Only a standalone call closes the reader. When called from a parent, the stream
            // stays open for the following items.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
}
