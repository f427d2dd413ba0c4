/*
 * Builds a read-only list of ClientExtraData entries from an XML element, adding one entry for
 * each child node and reading every setting from that child's "value" attribute.
 */
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    internal class ClientExtraDataConfiguration
    {
        private List<ClientExtraData> m_lExtraDataList;

        public ClientExtraDataConfiguration(XmlNode node)
        {
            m_lExtraDataList = new List<ClientExtraData>();
            LoadXML(node);
        }

        private void LoadXML(XmlNode rootnode)
        {
            XmlNode node;
            int max = 0;
            string caption = "";
            int actualIndexValue;

            // max and caption are declared outside the loop, so a child without MaxLength or
            // Caption takes the previous child's value instead of a fresh default.
            foreach (XmlNode m in rootnode.ChildNodes)
            {
                actualIndexValue = -1;

                node = m.SelectSingleNode("ActualIndexValue");

                if (node != null)
                {
                    actualIndexValue = System.Convert.ToInt32(node.Attributes["value"].Value);
                }

                // A positive ActualIndexValue wins. Otherwise IndexValue is shifted by five, so
                // IndexValue 3 maps to field index 8, and with neither present the index stays -1.
                if (actualIndexValue <= 0)
                {
                    node = m.SelectSingleNode("IndexValue");

                    if (node != null)
                    {
                        actualIndexValue = System.Convert.ToInt32(node.Attributes["value"].Value) + 5;
                    }
                }

                node = m.SelectSingleNode("MaxLength");
                if (node != null)
                {
                    max = System.Convert.ToInt32(node.Attributes["value"].Value);
                    // Lengths above 50 are capped, so a configured 80 becomes 50.
                    if (max > 50)
                        max = 50;
                }

                node = m.SelectSingleNode("Caption");
                if (node != null)
                {
                    caption = node.Attributes["value"].Value + ":";
                }

                m_lExtraDataList.Add(new ClientExtraData(max, caption, actualIndexValue));
            }
        }

        /// <summary>
        /// An enumerable list of Client Extra Data.
        /// </summary>
        public IReadOnlyList<ClientExtraData> ExtraDataList { get { return m_lExtraDataList; } }
    }
}
