/*
 * Holds the outcome of one unit test, keyed by window-set id, and converts it to and from a small
 * XML element. GetSerialization writes WSID, Passed, Name and Time as child elements of
 * UnitTestResult, with Time in invariant culture. The string overload of LoadSerialization parses
 * such text and passes its root to the node overload, which reads the same four children back.
 * UnitTestResultList calls the node overload for each of its child elements.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary;
using System.Globalization;
using System.Text;

namespace WeltaRia
{
    public class UnitTestResult
    {
        private int m_iWSID;
        private bool m_bPassed;
        private string m_sName;
        private double m_tTime;

        public int WSID
        {
            get
            {
                return m_iWSID;
            }
            set
            {
                m_iWSID = value;
            }
        }

        public bool Passed
        {
            get
            {
                return m_bPassed;
            }
            set
            {
                m_bPassed = value;
            }
        }

        public string Name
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

        public double Time
        {
            get
            {
                return m_tTime;
            }
            set
            {
                m_tTime = value;
            }
        }


        /// <summary>
        /// Returns only the id, so 42 gives "42" and the text carries no name or outcome.
        /// </summary>
        public override string ToString()
        {
            return m_iWSID.ToString();
        }

        public string GetSerialization()
        {
            XmlWriter oXmlWriter;
            StringBuilder oStringBuilder = new StringBuilder();
            oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oXmlWriter.WriteStartElement("UnitTestResult");

            IFormatProvider fmtProv = System.Globalization.CultureInfo.InvariantCulture;

            oXmlWriter.WriteStartElement("WSID", null);
            oXmlWriter.WriteString(this.WSID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Passed", null);
            // bool.ToString writes "True" or "False", and Boolean.Parse accepts these when the
            // element is loaded.
            oXmlWriter.WriteString(this.Passed.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Name", null);
            oXmlWriter.WriteString(this.Name);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Time", null);
            // Invariant culture keeps a decimal point, so 1.5 is written "1.5" whatever the
            // machine's locale.
            oXmlWriter.WriteString(this.Time.ToString(fmtProv));
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();

            return oStringBuilder.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument oXmlDocument;

            oXmlDocument = new XmlDocument();
            // With no resolver, DTDs or entities that the input refers to are not fetched during
            // parsing.
            oXmlDocument.XmlResolver = null;
            oXmlDocument.LoadXml(serialization);
            LoadSerialization(oXmlDocument.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode oXmlNode;

            IFormatProvider fmtProv =System.Globalization.CultureInfo.InvariantCulture;

            // An optional CultureInfo attribute overrides the invariant culture for Time only. For
            // example, with "de-DE" the text "1,5" parses to 1.5. GetSerialization never writes
            // this attribute.
            if (node.Attributes != null)
            {
                oXmlNode = node.Attributes.GetNamedItem("CultureInfo");
                if (oXmlNode != null)
                {
                    fmtProv = new CultureInfo(oXmlNode.Value, true);
                }
            }

            // Each child must exist, because SelectSingleNode returns null for a missing one and
            // reading InnerText then throws.
            this.WSID = int.Parse(node.SelectSingleNode("WSID").InnerText);

            this.Name = node.SelectSingleNode("Name").InnerText;

            this.Passed = Boolean.Parse(node.SelectSingleNode("Passed").InnerText);
            
            this.Time = Double.Parse(node.SelectSingleNode("Time").InnerText, fmtProv);

        }

    }
}
