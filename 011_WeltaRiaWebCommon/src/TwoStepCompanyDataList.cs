/*
 * Holds a list of TwoStepCompanyData objects. Its XML form is a TwoStepCompanies root with a
 * Version attribute that wraps each company's own XML. For the binary form, it only tells its base
 * list class the element type and the version number.
 */
using System;
using System.Text;
using System.Xml;
using CultureInfo = System.Globalization.CultureInfo;

namespace WeltaRia.WebCommon
{
    public class TwoStepCompanyDataList : WELLERIAWebServicesCommonBinarySerializationList<TwoStepCompanyData>
    {
        #region Fields
        const int SerializationVersion = 1;
        #endregion

        #region Constructors

        #endregion

        #region Properties

        #endregion

        #region Methods
        public string GetSerialization()
        {
            StringBuilder SBXMLString = new StringBuilder();
            XmlWriterSettings Info = new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true };
            XmlWriter objWrite = XmlWriter.Create(SBXMLString, Info);

            objWrite.WriteStartElement("TwoStepCompanies");
            objWrite.WriteAttributeString("Version", SerializationVersion.ToString());

            // Each company's XML is inserted raw, in list order, inside the root element.
            foreach (TwoStepCompanyData objCompanyData in this)
            {
                objWrite.WriteRaw(objCompanyData.GetSerialization());
            }

            objWrite.WriteEndElement();
            objWrite.Flush();
            objWrite.Close();

            return SBXMLString.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument objLoadDoc = new XmlDocument();

            objLoadDoc.LoadXml(sXML);

            // Every child of the root is treated as a company and appended. The list is not
            // cleared first, so loading twice doubles the entries.
            foreach (XmlNode objCompanies in objLoadDoc.DocumentElement.ChildNodes)
            {
                TwoStepCompanyData CompanyData = new TwoStepCompanyData();

                CompanyData.LoadSerialization(objCompanies.OuterXml);
                this.Add(CompanyData);
            }
        }

        #endregion

        #region Binary Serialization Methods
        const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// This tells the base list class which element type to create.
        /// </summary>
        protected override System.Type ChildObjectType
        {
            get { return typeof(TwoStepCompanyData); }
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        #endregion
    }
}
