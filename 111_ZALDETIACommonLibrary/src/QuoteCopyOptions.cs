/*
 * Carries two optional selections: a list of LIM GUIDs, and a map from LIM GUID to a new float
 * quantity. It converts both to and from XML. A null collection means no selection was made, so
 * serialization omits its element. Loading leaves a property untouched when its element is absent
 * and replaces it with a fresh collection when the element is present.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteCopyOptions
    {
        #region Properties

        public List<Guid> LIMsToCopy
        {
            get; set;
        }

        public Dictionary<Guid, float> NewLIMQuantities
        {
            get; set;
        }

        #endregion


        /// <summary>
        /// Returns true as soon as either collection is set, even if that collection is empty; only
        /// both being null gives false.
        /// </summary>
        public bool HasData()
        {
            if (this.LIMsToCopy != null || NewLIMQuantities != null)
                return true;
            else
                return false;
        }

        #region Serialization

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xml.WriteStartElement("Options");

            // ===========================================
            // LIMS TO COPY
            // ===========================================
            if (LIMsToCopy != null)
            {
                xml.WriteStartElement("LIMsToCopy");

                // Each GUID becomes its own ID element, written in list order.
                foreach (Guid gLIM in LIMsToCopy)
                {
                    xml.WriteStartElement("ID");
                    xml.WriteString(gLIM.ToString());
                    xml.WriteEndElement();
                }

                xml.WriteEndElement();
            }

            // ===========================================
            // NEW LIM QUANTITIES
            // ===========================================
            if (NewLIMQuantities != null)
            {
                xml.WriteStartElement("NewLIMQuantities");

                // Each pair is written as a LIMQty element holding Key and Value. The float uses
                // invariant culture, so 2.5 is always written as "2.5", never "2,5".
                foreach (Guid gLIM in NewLIMQuantities.Keys)
                {
                    xml.WriteStartElement("LIMQty");

                    xml.WriteStartElement("Key");
                    xml.WriteString(gLIM.ToString());
                    xml.WriteEndElement();

                    xml.WriteStartElement("Value");
                    xml.WriteString(this.NewLIMQuantities[gLIM].ToString(CultureInfo.InvariantCulture));
                    xml.WriteEndElement();

                    xml.WriteEndElement();
                }

                xml.WriteEndElement();
            }

            xml.WriteEndElement();

            xml.Flush();
            xml.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlSerialization = new XmlDocument();
            xmlSerialization.LoadXml(serialization);

            this.LoadSerialization(xmlSerialization.DocumentElement);
        }

        public void LoadSerialization(XmlNode Root)
        {
            XmlNode subNodes;

            IFormatProvider cultureInfo = CultureInfo.InvariantCulture;

            // ===========================================
            // LIMS TO COPY
            // ===========================================
            subNodes = Root.SelectSingleNode("LIMsToCopy");
            if (subNodes != null)
            {
                // Every child element is read as a GUID whatever its name, and text that is not a
                // valid GUID throws.
                this.LIMsToCopy = new List<Guid>();

                foreach (XmlNode LIM in subNodes)
                {
                    this.LIMsToCopy.Add(new Guid(LIM.InnerText));
                }
            }

            // ===========================================
            // NEW LIM QUANTITIES
            // ===========================================
            subNodes = Root.SelectSingleNode("NewLIMQuantities");
            if (subNodes != null)
            {
                this.NewLIMQuantities = new Dictionary<Guid, float>();

                foreach (XmlNode lineitemNote in subNodes)
                {
                    XmlNode node;

                    // A LIMQty without a Key element gets Guid.Empty, and one without a Value
                    // element gets 0.
                    Guid lineItemID = Guid.Empty;
                    float qtyUpdate = 0F;

                    // Grab the key.
                    node = lineitemNote.SelectSingleNode("Key");
                    if (node != null)
                        lineItemID = new Guid(node.InnerText);

                    // Grab the value.
                    node = lineitemNote.SelectSingleNode("Value");
                    // Convert.ToSingle with invariant culture matches the writer's format;
                    // non-numeric text throws FormatException.
                    if (node != null)
                        qtyUpdate = Convert.ToSingle(node.InnerText, cultureInfo);

                    // Dictionary.Add throws on a repeated key. For example, two LIMQty entries
                    // that both lack Key both map to Guid.Empty, so the second one throws.
                    this.NewLIMQuantities.Add(lineItemID, qtyUpdate);
                }
            }
        }
        #endregion
    }
    
}
