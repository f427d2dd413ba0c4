using System;
using System.Data.SqlClient;
using WeltaRia.WebCommon;
using CommonLibraryResources;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class represents a stored Centerpoint view.
    /// </summary>
    public class CenterpointViewDB : WELLERIABinarySerialization
    {
        #region Constant Declarations

       
        //This is the serialization version used for the custom binary serialization.  If any changes are ever made to 
        //the property collection, this version number needs to be increased (preferably incremented by one ).  This will
        //prevent a user from getting old binary data when they install a new version of the product
        private const short m_iBinarySerializeVersion = 1;
        #endregion


        #region Private Declarations

        
        public CenterpointViewDB()
        {
            
        }

        #endregion

        
        #region Public Attributes/Properties


        /// <summary>
        /// The primary key of a view
        /// </summary>
        public int ViewID { get; set; }
 


        /// <summary>
        /// The view name
        /// </summary>
        public string Name { get; set; }
 


        /// <summary>
        /// The view description
        /// </summary>
        public string Description { get; set; }


        /// <summary>
        /// An XML construct that represents the field definitions.
        /// </summary>
        public string DefinitionXML { get; set; }
 

        /// <summary>
        /// The type of the view.
        /// </summary>
        public CenterpointViewTypes CenterpointViewType { get; set; }
 

        /// <summary>
        /// True if this view is the default, False if not.
        /// </summary>
        public bool IsDefault { get; set; }
        /// <summary>
        /// True if we should group the children, False if we don't
        /// </summary>
        public bool GroupChildren { get; set; }
        #endregion


        /// <summary>
        /// Builds the view with its field list parsed from DefinitionXML, so the returned view
        /// carries both the raw XML and the loaded Fields. A null or empty DefinitionXML leaves
        /// Fields empty rather than failing.
        /// </summary>
        public CenterpointView ConvertToCenterpointView()
        {
            CenterpointView oView = new CenterpointView()
            {
                CenterpointViewType = this.CenterpointViewType,
                DefinitionXML = this.DefinitionXML,
                Description = this.Description,
            };
            // Fields is filled only here; assigning DefinitionXML in the initializer does not
            // parse it.
            oView.Fields.LoadSerialization(this.DefinitionXML);
            oView.IsDefault = this.IsDefault;
            oView.Name = this.Name;
            oView.ViewID = this.ViewID;
            oView.GroupChildren = this.GroupChildren;
            return oView;
        }
          



        #region Public Properties and Methods


        /// <summary>
        /// Serializes this object to XML.
        /// </summary>
        /// <param name="forPerferences">True to write only the data kept in the preferences.</param>
        /// <returns>The serialized XML data for this object.</returns>
        public virtual string GetSerialization(bool forPerferences)
        {
            string sXML = "";
            StringBuilder oStringBuilder = new StringBuilder();
            // The writer fragments built here are embedded with WriteRaw by the list serializers,
            // so this output must stay a single well-formed element.
            XmlWriter oXMLWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oXMLWriter.WriteStartElement("CenterpointViewDB");
            // Preference data leaves out type, description, default flag and name; ViewID,
            // DefinitionXML and GroupChildren are always written so a preference entry can still
            // be matched back to its view by ID.
            if (!forPerferences)
            {
                oXMLWriter.WriteStartElement("CenterpointViewType");
                // Enums and booleans are written as integers, for example IsDefault true becomes
                // "1", and LoadSerialization reads them back through Convert.ToInt32.
                oXMLWriter.WriteString(Convert.ToInt32(this.CenterpointViewType).ToString());
                oXMLWriter.WriteEndElement();
            }

            oXMLWriter.WriteStartElement("DefinitionXML");
            oXMLWriter.WriteString(this.DefinitionXML);
            oXMLWriter.WriteEndElement();


            if (!forPerferences)
            {
                oXMLWriter.WriteStartElement("Description");
                oXMLWriter.WriteString(this.Description);
                oXMLWriter.WriteEndElement();
            }


            if (!forPerferences)
            {
                oXMLWriter.WriteStartElement("IsDefault");
                oXMLWriter.WriteString(Convert.ToInt32(this.IsDefault).ToString());
                oXMLWriter.WriteEndElement();
            }

            if (!forPerferences)
            {
                oXMLWriter.WriteStartElement("Name");
                oXMLWriter.WriteString(this.Name);
                oXMLWriter.WriteEndElement();
            }


            oXMLWriter.WriteStartElement("ViewID");
            oXMLWriter.WriteString(this.ViewID.ToString());
            oXMLWriter.WriteEndElement();

            oXMLWriter.WriteStartElement("GroupChildren");
            oXMLWriter.WriteString(Convert.ToInt32(this.GroupChildren).ToString());
            oXMLWriter.WriteEndElement();
            
            oXMLWriter.WriteEndElement();
            oXMLWriter.Flush();

            // The text is read from the StringBuilder only after Close, so everything the writer
            // buffered is included.
            oXMLWriter.Close();
            sXML = oStringBuilder.ToString();
            oStringBuilder = null;
            oXMLWriter = null;
            return sXML;
        }

        /// <summary>
        /// Deserializes the XML data into this object.
        /// </summary>
        /// <param name="serializedData">The serialized XML data for this object.</param>
        public virtual void LoadSerialization(string serializedData)
        {
            XmlDocument oXMLDoc = new XmlDocument();
            oXMLDoc.LoadXml(serializedData);
            XmlNode oNode = oXMLDoc.DocumentElement;
            this.LoadSerialization(oNode);
        }

        /// <summary>
        /// Loads an object from an Serialization
        /// </summary>
        /// <param name="rootNode">The root Node</param>
        public virtual void LoadSerialization(XmlNode rootNode)
        {

            // ViewID and DefinitionXML are required; if either element is absent, SelectSingleNode
            // returns null and the InnerText access throws. The other elements are optional so
            // that preference-only XML can be loaded.
            this.ViewID = int.Parse(rootNode.SelectSingleNode("ViewID").InnerText);
            this.DefinitionXML = rootNode.SelectSingleNode("DefinitionXML").InnerText;

            // Optional elements that are absent leave the current property value unchanged rather
            // than resetting it.
            XmlNode valueNode = null;

            valueNode = rootNode.SelectSingleNode("CenterpointViewType");
            if (valueNode != null)
            {
                this.CenterpointViewType = (CenterpointViewTypes)int.Parse(valueNode.InnerText);
            }

            valueNode = rootNode.SelectSingleNode("Description");
            if (valueNode != null)
            {
                this.Description = valueNode.InnerText;
            }


            valueNode = rootNode.SelectSingleNode("IsDefault");
            if (valueNode != null)
            {
                this.IsDefault = Convert.ToBoolean(Convert.ToInt32(valueNode.InnerText));
            }

            valueNode = rootNode.SelectSingleNode("Name");
            if (valueNode != null)
            {
                this.Name = valueNode.InnerText;
            }


            valueNode = rootNode.SelectSingleNode("GroupChildren");
            if (valueNode != null)
            {
                this.GroupChildren = Convert.ToBoolean(Convert.ToInt32(valueNode.InnerText));
            }

        }
        #endregion

        #region Private Methods

        /// <summary>
        /// This is the custom binary serialization method.  The base class will check for Attributes first, and then look for
        /// overridden serialization methods. 
        /// </summary>
        /// <param name="writer">The stream the data will be written tp</param>
        /// <returns>A byte array representing the serialized object</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //First write the serialization version for this class
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //Write the Child object's data
            writer.WriteOptimized(Convert.ToInt32(this.CenterpointViewType));
            // The write order here must match the read order in LoadBinarySerialization exactly:
            // type, definition, description, group children, default, name, ID. Changing either
            // side requires raising m_iBinarySerializeVersion.
            writer.Write(this.DefinitionXML);

            writer.Write(this.Description);

            writer.Write(this.GroupChildren);

            writer.Write(this.IsDefault);

            writer.Write(this.Name);

            writer.Write(this.ViewID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// This is the custom binary deserialization method.  The base class will check for Attributes first, and then look for
        /// overridden deserialization methods. 
        /// </summary>
        /// <param name="reader">The stream the data will be read from</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            //First read the serialization data and make sure everything matches up.  If not, throw a descriptive exception.  This
            //should always be the first call in this serializaition process
            if(reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            


            //Read the Child object's data
            this.CenterpointViewType = (CenterpointViewTypes)reader.ReadOptimizedInt32();
            // The reads mirror GetBinarySerialization field for field. A different order would
            // silently assign values to the wrong properties.
            this.DefinitionXML = reader.ReadString();

            this.Description = reader.ReadString();

            this.GroupChildren = reader.ReadBoolean();

            this.IsDefault = reader.ReadBoolean();

            this.Name = reader.ReadString();

            this.ViewID = reader.ReadInt32();

            // When the call comes from a parent list, the parent owns the reader and closes it
            // after the remaining items are read.
            if (CalledFromParent == false)
                reader.Close();
        }


        #endregion
    }
}
