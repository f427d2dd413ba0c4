using System;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// An object customized specifically for the UnitType
    /// </summary>
    /// <remarks>This object will help bootstrap various segments of Paradigm by
    /// implementing prescripted object creation based on a Serialization SID string
    /// match.</remarks>
    public class SGUnitTypeOptionSerializationBootstrapper
    {

        #region Ctors

        /// <summary>
        /// Creates a new instance of SGUnitTypeOptionSerializationBootstrapper
        /// </summary>
        public SGUnitTypeOptionSerializationBootstrapper()
        {
        }// ctor

        #endregion

        #region Public Methods

        #region Xml Version

        /// <summary>
        /// Gets the Appropriate Object given the Raw Serialization
        /// </summary>
        /// <param name="RawSerialization"></param>
        /// <returns></returns>
        public SGUnitTypeOption GetFromSerialization(string RawSerialization)
        {
            // Malformed XML throws an XmlException here; it is not caught.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(RawSerialization);

            // The first child node is used, so the text must begin directly with the element. An
            // XML declaration or comment in front of it would be passed on instead.
            return (GetFromSerialization(doc.FirstChild));
        }// 


        /// <summary>
        /// Gets the Appropriate Object given the Xml Node
        /// </summary>
        /// <param name="RootNode"></param>
        /// <returns></returns>
        public SGUnitTypeOption GetFromSerialization(XmlNode RootNode)
        {
            // A node without a SID attribute yields null rather than an object.
            XmlAttribute SIDAttribute = RootNode.Attributes["SID"];
            if (SIDAttribute != null)
            {
                return (GetFromSerialization(RootNode, SIDAttribute.Value));
            }

            return null;
        }// 
        
        #endregion

        /// <summary>
        /// Gets the Appropriate Object given the Xml Node and SID (which may not match the node, in case of inherited properties).
        /// </summary>
        /// <param name="RootNode">The root node.</param>
        /// <param name="SID">The value for SID value. (null for no match)</param>
        /// <returns></returns>
        public virtual SGUnitTypeOption GetFromSerialization(XmlNode RootNode, string SID)
        {
            // The SID is not consulted here, so a base SGUnitTypeOption is always built. A derived
            // bootstrapper can override this to choose the type by SID.
            SGUnitTypeOption Object = new SGUnitTypeOption();

            // The error text from LoadSerialization is not checked, so a failed load still returns
            // an object holding whatever was read before the failure.
            Object.LoadSerialization(RootNode.OuterXml);

            return Object;
        }// 

        #endregion

    }
}
