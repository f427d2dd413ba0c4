/*
 * Keeps a list of brand-to-brand dependencies, answers lookups over it, and converts the whole
 * list to and from XML. The three lookups scan the list in order on every call, so their cost
 * grows with its length. GetSerialization wraps each item's own XML in a BrandLevelDependencies
 * root. LoadSerialization reads each child back through the node overload of
 * BrandLevelDependency.LoadSerialization and appends it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class BrandLevelDependencyList : List<BrandLevelDependency>
    {
        #region Const

        const int SerializationVersion = 1;

        #endregion Const

        #region Constructors

        public BrandLevelDependencyList()
            : base()
        {
        }

        public BrandLevelDependencyList(int capacity)
            : base(capacity)
        {
        }

        public BrandLevelDependencyList(IEnumerable<BrandLevelDependency> collection)
            : base(collection)
        {
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// Stops at the first match; an empty list gives false.
        /// </summary>
        public bool ContainsReferencingBrand(int brandID)
        {
            foreach (var item in this)
            {
                if (item.ReferencingBrandID == brandID)
                    return true;
            }
            return false;
        }

        public bool ContainsReferencedBrand(int brandID)
        {
            foreach (var item in this)
            {
                if (item.ReferencedBrandID == brandID)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Collects the referencing side of every entry whose referenced side equals brandID, in
        /// list order and with repeats kept. With entries 3→7, 4→7 and 5→8, asking for 7 returns
        /// [3, 4]. When nothing matches it returns an empty list, never null.
        /// </summary>
        public List<int> GetReferencingBrandIDs(int brandID)
        {
            var _return = new List<int>();
            foreach (var item in this)
            {
                if (item.ReferencedBrandID == brandID)
                    _return.Add(item.ReferencingBrandID);
            }
            return _return;
        }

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
            xWriter.WriteStartElement("BrandLevelDependencies");
            foreach (var oVersion in this)
                xWriter.WriteRaw(oVersion.GetSerialization());
            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);

            XmlNode RootNode = oDoc.DocumentElement;

            XmlNodeList nodes = RootNode.ChildNodes;
            // Every child of the root becomes an entry. Entries are added after any already
            // present, so loading twice doubles the list.
            foreach (XmlNode node in nodes)
            {
                BrandLevelDependency version = new BrandLevelDependency();
                version.LoadSerialization(node);
                this.Add(version);
            }
        }

        #endregion Public Methods
    }
}
