using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.Xml;

namespace ZALDETIA.CommonLibrary.DealerVendor
{
    /// <summary>
    /// The XML root element is DealerVendorList, with one DealerVendor element per entry.
    /// </summary>
    public class DealerVendorDefinitionList : WELLERIABinarySerializationList<DealerVendorDefinition>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns the dealer vendor specified by the integer ID
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public DealerVendorDefinition GetVendor(int ID)
        {
            DealerVendorDefinition dealerVendor = null;

            foreach (DealerVendorDefinition vendor in this)
            {
                if (vendor.ID == ID)
                {
                    dealerVendor = vendor;
                    break;
                }
            }

            return dealerVendor;
        }

        /// <summary>
        /// Returns the first dealer vendor in the list while removing it from the list.
        /// This is used to ensure that recursive loops always have a condition for 
        /// ending. Each time your loop executes you pop one dealer vendor out of the list.
        /// </summary>
        /// <returns></returns>
        public DealerVendorDefinition PopVendor()
        {
            DealerVendorDefinition vendor = null;

            if (this.Count > 0)
            {
                vendor = this[0];
                // Remove takes out the first equal item. For these objects that is the reference
                // at index 0.
                this.Remove(vendor);
            }

            return vendor;
        }

        /// <summary>
        /// Checks to see if the current list of dealer vendors is comprised of remote vendors or
        /// only local vendors.
        /// </summary>
        public bool HasRemoteVendors
        {
            get
            {
                foreach (DealerVendorDefinition vendor in this)
                {
                    if (vendor.Type == DealerVendorType.Remote)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            {
                xw.WriteStartElement("DealerVendorList");

                foreach (DealerVendorDefinition vendor in this)
                {
                    // Each vendor's XML is inserted as raw text, so the writer does not check or
                    // escape it.
                    xw.WriteRaw(vendor.GetSerialization());
                }

                xw.WriteEndElement(); // </DealerVendorList>

                xw.Flush();
                xw.Close();
            }

            return sb.ToString();
        }

        /// <summary>
        /// Entries are appended to whatever the list already holds, so loading twice duplicates
        /// vendors. Every child node is treated as a vendor, including comments or whitespace nodes
        /// if they are present.
        /// </summary>
        public void LoadSerialization(String sXML)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(sXML);

            foreach (XmlNode xnVendor in xd.DocumentElement.ChildNodes)
            {
                DealerVendorDefinition aVendor = new DealerVendorDefinition();
                aVendor.LoadSerialization(xnVendor);
                this.Add(aVendor);
            }
        }

        /// <summary>
        /// This is the version the base class uses for the list's binary form. It is separate from
        /// each item's own version.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(DealerVendorDefinition); }
        }
    }
}
