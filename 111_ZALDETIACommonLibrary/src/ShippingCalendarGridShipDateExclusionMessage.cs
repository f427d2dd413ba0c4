/*
 * Exclusion message for a date ruled out by the shipping calendar grid; it carries only a text.
 * The constructor seeds the text from a resource string, and the XML and binary overrides store
 * and restore that same text. A loaded message therefore shows the text that was saved, not the
 * current resource.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ShippingCalendarGridShipDateExclusionMessage : AShipDateExclusionMessage
    {
        #region constructors
        public ShippingCalendarGridShipDateExclusionMessage()
        {
            this.Type = ShipDateExclusionTypes.ShippingCalendarGrid;
            this.Message = CommonLibraryResources.Strings.ShippingCalendarGridShipDateExclusionMessage;
            this.LineItemIDs = new System.Collections.Generic.List<Guid>();

            
        }
        #endregion

        #region private properties

        /// <summary>
        /// The property is private, so only the constructor and the Load methods set it.
        /// </summary>
        private string Message { get; set; }
        #endregion

        #region public methods

        public override string GetMessage()
        {
            return this.Message;
        }
        #endregion

        public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
        {
            writer.WriteStartElement("ShippingCalendarGridShipDateExclusionMessage");
            writer.WriteElementString("Message", this.Message);
            writer.WriteEndElement();
        }

        public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
        {
            XmlNode root = null;

            // Accepts either the element itself or its parent. If neither holds the element, or it
            // has no Message child, the constructor's resource text stays.
            if (rootNode.Name == "ShippingCalendarGridShipDateExclusionMessage")
            {
                root = rootNode;
            }
            else
            {
                root = rootNode.SelectSingleNode("ShippingCalendarGridShipDateExclusionMessage");
            }

            if (root != null)
            {
                XmlNode node = root.SelectSingleNode("Message");
                if (node != null)
                    this.Message = node.InnerText;
            }
        }

        // Binary

        public override void GetExtendedBinarySerialization(SerializationWriter writer)
        {
            // This single string is the only value LoadExtendedBinarySerialization reads back, so
            // the two methods must stay in step.
            writer.Write(this.Message);
        }

        public override void LoadExtendedBinarySerialization(SerializationReader reader)
        {
            this.Message = reader.ReadString();
        }
    }
}
