/*
 * Records one dependency between two brands, each given by an integer ID, and converts it to and
 * from a small XML element. GetSerialization writes both IDs as text children of a
 * BrandLevelDependency element. The string overload of LoadSerialization parses a document and
 * hands its root to the node overload. The list class also calls the node overload directly for
 * each child.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class BrandLevelDependency
    {
        #region Const

        const int SerializationVersion = 1;

        #endregion Const

        #region Constructor

        /// <summary>
        /// Both IDs start at zero, the same value a failed parse leaves on load.
        /// </summary>
        public BrandLevelDependency()
        {
            this.ReferencingBrandID = 0;
            this.ReferencedBrandID = 0;
        }

        #endregion Constructor

        #region Public Properties

        public int ReferencingBrandID { get; set; }
        public int ReferencedBrandID { get; set; }

        #endregion Public Properties

        #region Public Methods

        public String GetSerialization()
        {
            // Create a String Builder to store Serialized string
            StringBuilder sb = new StringBuilder();

            // Create settings Object
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            // Create an XmlTextWriter Object to Write Serialize string
            XmlWriter xWriter = XmlWriter.Create(sb, settings);

            // Start Root Element
            xWriter.WriteStartElement("BrandLevelDependency");
            // Referencing Brand ID
            xWriter.WriteStartElement("ReferencingBrandID");
            xWriter.WriteString(this.ReferencingBrandID.ToString());
            xWriter.WriteEndElement();
            // Referenced Brand ID
            xWriter.WriteStartElement("ReferencedBrandID");
            xWriter.WriteString(this.ReferencedBrandID.ToString());
            xWriter.WriteEndElement();
            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sSerialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sSerialization);

            LoadSerialization(oDoc.DocumentElement);
        }

        /// <summary>
        /// Both child elements must exist, because a missing one makes SelectSingleNode return null
        /// and the InnerText read throws. Text that is not an integer does not throw: TryParse sets
        /// iVal to 0, so "abc" loads as brand 0.
        /// </summary>
        public void LoadSerialization(XmlNode oNode)
        {
            XmlNode xmlNode = oNode.SelectSingleNode("ReferencingBrandID");
            int iVal;
            Int32.TryParse(xmlNode.InnerText, out iVal);
            this.ReferencingBrandID = iVal;

            xmlNode = oNode.SelectSingleNode("ReferencedBrandID");
            Int32.TryParse(xmlNode.InnerText, out iVal);
            this.ReferencedBrandID = iVal;
        }

        #endregion Public Methods
    }
}
