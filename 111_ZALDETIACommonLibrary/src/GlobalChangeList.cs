using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// List of global changes
    /// </summary>
    public class GlobalChangeList : WELLERIABinarySerializationList<GlobalChange>
    {
        #region Member Variables
        //should be incremented on each Serialization change.
        const short m_iBinarySerializeVersion = 1;
        #endregion
        #region Public Default Constructor
        //Empty new instance
        public GlobalChangeList()
        {
        }
        #endregion
        #region Public Copy Constructors
        /// <summary>
        /// Load global change list from given array
        /// </summary>
        /// <param name="items">global change array</param>
        public GlobalChangeList(params GlobalChange[] items)
        {
            // A null array gives an empty list instead of throwing.
            if (items != null)
                this.AddRange(items);
        }
        /// <summary>
        /// Create a copy of existing global change list
        /// </summary>
        /// <param name="items">global change list</param>
        public GlobalChangeList(GlobalChangeList items)
        {
            // The copy is shallow: both lists hold the same GlobalChange instances, so editing an
            // item in one is seen in the other.
            if (items != null)
                this.AddRange(items);
        }
        #endregion

        #region Public Serialization Methods

        /// <summary>
        /// Serialize member variables
        /// </summary>
        /// <param name="myXmlTextWriter"><see cref="XmlWriter"></see></param>
        /// <remarks>
        /// This Serialization shouldn't be aggregated since is not save as Attribute. XmlSerializer or SerializationWriter should be used instead
        /// </remarks>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            //write the root
            myXmlTextWriter.WriteStartElement("GlobalChangeList");

            //write each global change
            foreach (GlobalChange change in this)
                change.GetSerialization(myXmlTextWriter);

            //end the root
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Serialize the object and return its xml in a string
        /// </summary>
        /// <returns>string containing xml of serialization</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;

            XmlWriter oWriter = XmlWriter.Create(sb, xmlSettings);
            this.GetSerialization(oWriter);

            oWriter.Flush();
            oWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Load the list with all serialized data
        /// </summary>
        /// <param name="rootNode">XmlNode from XmlReader</param>
        /// <remarks>
        /// This Serialization shouldn't be aggregated since is not save as Attribute. XmlSerializer or SerializationReader should be used instead
        /// </remarks>
        public void LoadSerialization(XmlNode rootNode)
        {
            //load each node
            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                //make a new change
                GlobalChange oChange = new GlobalChange();

                //load it
                oChange.LoadSerialization(oXmlNode);

                //add it to the list
                this.Add(oChange);
            }
        }

        /// <summary>
        /// Load the list with all serialized data
        /// </summary>
        /// <param name="sXML">string containing xml representation of state</param>
        /// <remarks>
        /// This Serialization shouldn't be aggregated since is not save as Attribute. XmlSerializer or SerializationReader should be used instead
        /// </remarks>
        public void LoadSerialization(string sXML)
        {
            //create an xml doc
            XmlDocument oXmlDocument = new XmlDocument();

            //load the string
            oXmlDocument.LoadXml(sXML);

            //load
            LoadSerialization(oXmlDocument.DocumentElement);
        }
        #endregion

        #region Protected Implementation of Derived Classes

        protected override short BinarySerializeVersion
        {
            get
            {
                // The list's own version is separate from GlobalChange's version of 2, and each
                // must be raised when its own layout changes.
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                // The base list uses this type when it creates the child items during binary
                // loading.
                return typeof(GlobalChange);
            }
        }
        #endregion
    }
}
