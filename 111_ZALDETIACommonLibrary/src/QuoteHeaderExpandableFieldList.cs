/*
 * Keeps QuoteHeaderExpandableField items in a list that the binary base class serializes, using
 * the version and child type given here. It also adds an XML form: GetSerialization wraps each
 * item's own XML under a QuoteHeaderExpandableFieldList root that is tagged with the current
 * culture name, and LoadSerialization rebuilds one item for each child of the root.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteHeaderExpandableFieldList : WELLERIABinarySerializationList<QuoteHeaderExpandableField>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override System.Type ChildObjectType
        {
            get { return typeof(QuoteHeaderExpandableField); }
        }
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("QuoteHeaderExpandableFieldList");
            // Any failure while adding the culture attribute is swallowed, so the list is still
            // written without it.
            try
            {
                writer.WriteAttributeString("CultureInfo", CultureInfo.CurrentCulture.Name);
            }
            catch (Exception ex)
            {
                //do nothing, ok to fail
            }
            foreach (QuoteHeaderExpandableField qhef in this)
            {
                string serializationOut = qhef.GetSerialization();
                // WriteRaw inserts the item's string with no escaping or checking, so each item
                // must produce a well-formed element.
                writer.WriteRaw(serializationOut);
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return builder.ToString();
        } 

        public void LoadSerialization(string sXML)
        {
            CultureInfo ci = CultureInfo.CurrentCulture;
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(sXML);
            // When the root has no children, FirstChild is null; the exception that follows is
            // caught below and loading goes on.
            XmlNode topNode = xdoc.DocumentElement.FirstChild;
            try
            {
                for (int i = 0; i < topNode.Attributes.Count; i++)
                {
                    if (topNode.Attributes[i].Name == "CultureInfo")
                    {
                        ci = new CultureInfo(topNode.Attributes[i].Value, true);
                    }
                }
            }
            catch(Exception ex)
            {
                //do nothing, ok to fail
            }
            xdoc.LoadXml(sXML);
            // Each child of the root becomes a new item that is appended, so loading into a
            // non-empty list keeps the items already there.
            foreach (XmlNode xnode in xdoc.DocumentElement.ChildNodes)
            {
                QuoteHeaderExpandableField newObject = new QuoteHeaderExpandableField();
                newObject.LoadSerialization(xnode);
                this.Add(newObject);
            }
        }
    }
}
