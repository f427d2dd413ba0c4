/*
 * Fills the list from XML by passing each child node of the root, as outer XML, to a new entry and
 * appending the entries in document order.
 */
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class PKConversionErrorList : List<PKConversionErrors>
    {
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            // A null resolver keeps the parser from loading external DTDs or entities named in the
            // input.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(sXML);

            foreach (XmlNode oNode in xmlDoc.DocumentElement.ChildNodes)
            {
                PKConversionErrors oNew = new PKConversionErrors();
                oNew.LoadSerialization(oNode.OuterXml);
                this.Add(oNew);
            }
        }
    }
}
