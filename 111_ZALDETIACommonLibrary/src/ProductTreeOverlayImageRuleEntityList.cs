/*
 * Collects overlay image rules and converts the whole collection to and from XML under a
 * ProductTreeImageRuleList root, with one child element per rule. Binary handling is left to the
 * generic base, which receives the version number and the child type through the two overrides.
 */
using System;
using System.Linq;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTreeOverlayImageRuleEntityList : WELLERIABinarySerializationList<ProductTreeOverlayImageRuleEntity>
    {
        private const short m_iBinarySerializeVersion = 1;
        
        private const string PRODUCTTREEOVERLAYIMAGERULELIST = "ProductTreeImageRuleList";
        
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof (ProductTreeOverlayImageRuleEntity); }
        }

        public void LoadSerialization(string dataToDeserialize)
        {
            if (string.IsNullOrEmpty(dataToDeserialize))
            {
                throw new ArgumentNullException("dataToDeserialize");
            }

            LoadSerialization(XDocument.Parse(dataToDeserialize));
        }

        public void LoadSerialization(XDocument xmlToDeserialize)
        {
            if (xmlToDeserialize == null)
            {
                throw new ArgumentNullException("xmlToDeserialize");
            }

            // The document root must be ProductTreeImageRuleList, otherwise Element returns null
            // and this loop throws NullReferenceException. Children that fail to load are skipped
            // without notice, and parsed rules are appended to whatever the list already holds.
            foreach (XElement entityNode in xmlToDeserialize.Element(PRODUCTTREEOVERLAYIMAGERULELIST).Elements())
            {
                ProductTreeOverlayImageRuleEntity entity = new ProductTreeOverlayImageRuleEntity();
                if (entity.LoadSerialization(entityNode))
                {
                    this.Add(entity);
                }
            }
        }

        public string GetSerialization()
        {
            //GetSerialization as XML and return it.  Include all attributes of the product class.

            XDocument doc = new XDocument();

            // An empty list returns an empty string, not an empty root element. LoadSerialization
            // rejects that string with ArgumentNullException, so an empty list does not round trip
            // on its own.
            if (!this.Any())
            {
                return String.Empty;
            }

            doc.Add(new XElement(PRODUCTTREEOVERLAYIMAGERULELIST));
            foreach (var entity in this)
            {
                doc.Element(PRODUCTTREEOVERLAYIMAGERULELIST).Add(XElement.Parse(entity.GetSerialization()));
            }

            return doc.ToString();
        }
    }
}
