/*
 * Carries the inputs of an advanced quote search and turns them into an XML string and back.
 * GetSerialization writes a DoAdvancedSearchInput element with one child per property, and
 * LoadSerialization reads those children back; the one-string constructor calls it, while the
 * other constructor sets the four properties directly. The field collection is kept as XML that
 * has already been serialized and is embedded unescaped, so it round-trips as markup rather than
 * as text.
 */
using System;
using System.Xml;
using System.Text;




namespace WeltaRia.WebCommon
{
    public class DoAdvancedSearchInput
    {

        #region Constructor
        /// <summary>
        /// constructor required for unit testing
        /// </summary>
        /// <param name="serializedInput"></param>
        public DoAdvancedSearchInput(String serializedInput)
        {
            // A null, empty or whitespace-only string skips parsing and leaves every property at
            // its default, such as Guid.Empty for UserID and false for SearchArchive.
            if (!String.IsNullOrWhiteSpace(serializedInput))
            {
                this.LoadSerialization(serializedInput);
            }
        }


        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="serializedFieldCollection"></param>
        /// <param name="userID"></param>
        /// <param name="searchArchive"></param>
        /// <param name="searchContext"></param>
        public DoAdvancedSearchInput(String serializedFieldCollection, Guid userID, Boolean searchArchive, QuoteSearchContext searchContext)
        {
            this.SerializedFieldCollection = serializedFieldCollection;
            this.UserID = userID;
            this.SearchArchive = searchArchive;
            this.SearchContext = searchContext;
        }
        #endregion

        #region Members
        /// <summary>
        /// Holds XML markup, not plain text: GetSerialization writes it raw and LoadSerialization
        /// reads it back through InnerXml.
        /// </summary>
        public String SerializedFieldCollection { get; set; }
        public Guid UserID { get; set; }
        public Boolean SearchArchive { get; set; }
        public QuoteSearchContext SearchContext { get; set; }
        #endregion



        #region Serialization
        /// <summary>
        /// Serialize the class and its members
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;

            using (XmlWriter w = XmlWriter.Create(sb, xws))
            {
                w.WriteStartElement("DoAdvancedSearchInput");
                w.WriteStartElement("SerializedFieldCollection");
                // set the xml directly
                w.WriteRaw(this.SerializedFieldCollection);
                w.WriteEndElement(); // close SerializedFieldCollection element
                w.WriteElementString("UserID", this.UserID.ToString());
                // Boolean.ToString gives "True" or "False", and Convert.ToBoolean accepts both
                // when reading.
                w.WriteElementString("SearchArchive", this.SearchArchive.ToString());
                // The enum is written as its integer value, so a member with value 2 becomes "2",
                // which LoadSerialization casts back.
                w.WriteElementString("SearchContext", ((Int32)this.SearchContext).ToString());
                w.WriteEndElement(); // close DoAdvancedSearchInput element
                w.Flush();
                w.Close();
            }

            return sb.ToString();

        }
        /// <summary>
        /// deserialize the input xml
        /// </summary>
        public void LoadSerialization(String serializedInput)
        {
            XmlDocument sXML = new XmlDocument();
            sXML.LoadXml(serializedInput);

            // Enumerating the document element walks its child nodes. Non-element nodes are
            // skipped, and unknown element names fall through the switch, so a missing element
            // leaves that property unchanged.
            foreach (XmlNode root in sXML.DocumentElement)
            {
                if (root.NodeType == XmlNodeType.Element)
                {
                    switch (root.Name)
                    {

                        case "SerializedFieldCollection":
                            this.SerializedFieldCollection = root.InnerXml;
                            break;
                        case "UserID":
                            // A malformed value here or in the conversions below throws
                            // FormatException, and properties already read stay set.
                            this.UserID = new Guid(root.InnerText);
                            break;
                        case "SearchArchive":
                            this.SearchArchive = Convert.ToBoolean(root.InnerText);
                            break;
                        case "SearchContext":
                            this.SearchContext = ((QuoteSearchContext)Convert.ToInt32(root.InnerText));
                            break;
                    }

                }
            }
        }
        #endregion
    }

}
