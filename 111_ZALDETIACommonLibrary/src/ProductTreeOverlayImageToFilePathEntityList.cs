/*
 * Collects image-to-location entries and converts the whole collection to and from XML under a
 * ProductTreeOverlayImageToFilePathList root, with one child element per entry. Binary handling is
 * left to the generic base, with the version and child type supplied by the overrides.
 */
using System;
using System.Linq;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTreeOverlayImageToFilePathEntityList : WELLERIABinarySerializationList<ProductTreeOverlayImageToFilePathEntity>
    {
        private const short m_iBinarySerializeVersion = 1;
		private const string PRODUCTTREEOVERLAYIMAGETOFILEPATHIST = "ProductTreeOverlayImageToFilePathList";
		
		protected override short BinarySerializeVersion
        {
			get { return m_iBinarySerializeVersion; }
		}

		protected override Type ChildObjectType
        {
			get { return typeof (ProductTreeOverlayImageToFilePathEntity); }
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

            // The root must be named ProductTreeOverlayImageToFilePathList, otherwise Element
            // returns null and this loop throws NullReferenceException. Entries that fail to load
            // are skipped, and the rest are appended to the existing contents.
            foreach (XElement entityNode in xmlToDeserialize.Element(PRODUCTTREEOVERLAYIMAGETOFILEPATHIST).Elements())
            {
                ProductTreeOverlayImageToFilePathEntity entity = new ProductTreeOverlayImageToFilePathEntity();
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

            // An empty list yields an empty string rather than an empty root, which
            // LoadSerialization then rejects with ArgumentNullException.
            if (!this.Any())
            {
                return String.Empty;
            }

            doc.Add(new XElement(PRODUCTTREEOVERLAYIMAGETOFILEPATHIST));
            foreach (var entity in this)
            {
                doc.Element(PRODUCTTREEOVERLAYIMAGETOFILEPATHIST).Add(XElement.Parse(entity.GetSerialization()));
            }

            return doc.ToString();
		} 	
    }
}
