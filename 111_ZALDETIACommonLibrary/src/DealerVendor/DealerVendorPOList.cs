/*
 * Keeps an ordered list of DealerVendorPO items and handles copying and XML storage of the whole
 * list by delegating to each item's own Clone and serialization methods; binary handling comes
 * from the base list type, which is given the version and item type here.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.DealerVendor
{
    public class DealerVendorPOList : WELLERIABinarySerializationList<DealerVendorPO>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Creates a new list that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new list that is a copy of this instance.
        /// </returns>
        public DealerVendorPOList Clone()
        {
            DealerVendorPOList newList = new DealerVendorPOList();

            foreach (DealerVendorPO item in this)
            {
                // Each item is cloned, so changes to the copy's items do not reach this list.
                newList.Add(item.Clone());
            }

            return newList;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("DealerVendorPOs");

            foreach (DealerVendorPO dealerVendor in this)
            {
                xw.WriteRaw(dealerVendor.GetSerialization());
            }

            xw.WriteEndElement(); // </DealerVendorPOs>

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Items are appended to whatever the list already holds, one DealerVendorPO for each child
        /// node of the root.
        /// </summary>
        public void LoadSerialization(String sXML)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(sXML);

            foreach (XmlNode xnVendorPO in xd.DocumentElement.ChildNodes)
            {
                DealerVendorPO aVendorPO = new DealerVendorPO();
                aVendorPO.LoadSerialization(xnVendorPO);
                this.Add(aVendorPO);
            }
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(DealerVendorPO); }
        }
    }
}
