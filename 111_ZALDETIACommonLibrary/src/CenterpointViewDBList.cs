using System;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.IO;
using System.Linq;
using System.Text;


namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class represents a list of CenterpointViewDB objects
    /// </summary>
    public class CenterpointViewDBList : WELLERIABinarySerializationList<CenterpointViewDB>
    {
        #region Constant Declarations


        #endregion



        #region Private Attributes

       
        /// <summary>
        /// This is the serialization version used for the custom binary serialization.  If any changes are ever made to 
        /// the Property collection, this version number needs to be increased (preferably incremented by one ).  This will
        /// prevent a user from getting old binary data when they install a new version of the product
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Public Methods / Properties

        public string GetSerialization()
        {
            return this.GetSerialization(false);
        }

        /// <summary>
        /// Wraps each view's XML in a CenterpointViewDBList root. With forPerferences true, each
        /// view writes only ID, definition and GroupChildren.
        /// </summary>
        public string GetSerialization(bool forPerferences)
        {
            string sXML = "";
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oXMLWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oXMLWriter.WriteStartElement("CenterpointViewDBList");
            foreach (CenterpointViewDB oView in this)
            {
                // WriteRaw inserts the child's XML without escaping, so each child must produce a
                // complete element. The child's own writer settings decide whether an XML
                // declaration is included.
                oXMLWriter.WriteRaw(oView.GetSerialization(forPerferences));
            }
            oXMLWriter.WriteEndElement();

            oXMLWriter.Flush();
            oXMLWriter.Close();
            sXML = oStringBuilder.ToString();
            oStringBuilder = null;
            oXMLWriter = null;
            return sXML;
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oXMLDoc = new XmlDocument();
            oXMLDoc.LoadXml(sXML);
            XmlElement XMLRoot = oXMLDoc.DocumentElement;
            // Loading replaces the current contents instead of appending to them.
            this.Clear();
            foreach (XmlNode oNode in XMLRoot.ChildNodes)
            {
                CenterpointViewDB oCenterPointViewDB = new CenterpointViewDB();
                oCenterPointViewDB.LoadSerialization(oNode);
                // When ViewIDs are duplicated, the first occurrence wins and later ones are
                // dropped. The check scans the list for every node, so the cost grows
                // quadratically with the number of views.
                if (!this.Any(  view=>  view.ViewID==oCenterPointViewDB.ViewID  ))
                {
                    this.Add(oCenterPointViewDB);
                }
            }

        }
        
        #endregion

        #region Private / Protected Methods

        /// <summary>
        /// The list has its own binary version, separate from the item version checked in
        /// CenterpointViewDB.
        /// </summary>
        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
 

        ///<summary>
        /// Returns the type of the objects in this list
        /// </summary>
        protected override System.Type ChildObjectType { get { return typeof(CenterpointViewDB); } }

        #endregion
    }
}
