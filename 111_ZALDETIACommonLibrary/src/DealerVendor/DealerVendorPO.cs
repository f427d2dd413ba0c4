/*
 * Holds one purchase-order record for a dealer vendor as four integers and converts it to and from
 * an XML string and a versioned binary stream. DealerVendorPOList calls Clone and the XML methods
 * for each of its items. The XML reader tolerates missing or bad values, while the binary reader
 * requires the exact version and field order the writer used.
 */
using System;
using System.Text;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary.DealerVendor
{
    public class DealerVendorPO : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version written first in the binary stream; a reader that gets any other value throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region "Constructors"
        public DealerVendorPO()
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

        private int m_iPONumber;
        public int PONumber
        {
            get
            {
                return m_iPONumber;
            }
            set
            {
                m_iPONumber = value;
            }
        }

        private int m_iPOID;
        public int POID
        {
            get
            {
                return m_iPOID;
            }
            set
            {
                m_iPOID = value;
            }
        }

        private int m_iPOStatus;
        public int POStatus
        {
            get
            {
                return m_iPOStatus;
            }
            set
            {
                m_iPOStatus = value;
            }
        }
        #endregion

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public DealerVendorPO Clone()
        {
            // Copies all four fields; since they are integers, the copy shares no state with the
            // original.
            DealerVendorPO newObject = new DealerVendorPO();

            newObject.ID = this.ID;
            newObject.PONumber = this.PONumber;
            newObject.POID = this.POID;
            newObject.POStatus = this.POStatus;

            return newObject;
        }

        #region "Serialization"
        /// <summary>
        /// Writes a DealerVendorPO element with ID, PONumber, POID and POStatus as decimal text,
        /// under the element names LoadSerialization looks for.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("DealerVendorPO");

            xw.WriteStartElement("ID");
            xw.WriteString(this.ID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("PONumber");
            xw.WriteString(this.PONumber.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("POID");
            xw.WriteString(this.POID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("POStatus");
            xw.WriteString(this.POStatus.ToString());
            xw.WriteEndElement();

            xw.WriteEndElement(); // </DealerVendorPO>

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
        /// Each field is optional and is read straight into its backing field. A missing element
        /// leaves that field unchanged, while text that Int32.TryParse rejects sets it to 0,
        /// because TryParse assigns 0 on failure: "12" gives 12, "abc" gives 0.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xnTemp;

            xnTemp = node.SelectSingleNode("ID");
            if( xnTemp != null )
                Int32.TryParse( xnTemp.InnerText, out this.m_iID );

            xnTemp = node.SelectSingleNode("PONumber");
            if (xnTemp != null)
                Int32.TryParse( xnTemp.InnerText, out this.m_iPONumber );

            xnTemp = node.SelectSingleNode("POID");
            if (xnTemp != null)
                Int32.TryParse(xnTemp.InnerText, out this.m_iPOID);

            xnTemp = node.SelectSingleNode("POStatus");
            if (xnTemp != null)
                Int32.TryParse(xnTemp.InnerText, out this.m_iPOStatus);
        }
        #endregion

        #region "Binary Serialization"
        /// <summary>
        /// All four fields use the optimized integer encoding, in the same order
        /// LoadBinarySerialization reads them back with ReadOptimizedInt32.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            #region "All Binary Serializable attributues should be serialized here."
            writer.WriteOptimized(this.ID);
            writer.WriteOptimized(this.PONumber);
            writer.WriteOptimized(this.POID);
            writer.WriteOptimized(this.POStatus);
            #endregion

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A mismatched version throws before any field is read, so the object is left
            // unchanged.
            short iVersionRetrieved = reader.ReadOptimizedInt16();

            if (iVersionRetrieved != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            #region "All Binary Serializable attributues should be loaded here."
            this.ID = reader.ReadOptimizedInt32();
            this.PONumber = reader.ReadOptimizedInt32();
            this.POID = reader.ReadOptimizedInt32();
            this.POStatus = reader.ReadOptimizedInt32();
            #endregion

            // The reader stays open when a parent passed it in, so the parent can keep reading
            // from the same stream.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion
    }
}
