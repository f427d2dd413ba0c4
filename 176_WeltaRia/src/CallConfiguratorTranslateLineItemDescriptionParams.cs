using System;
using System.IO;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Text;

namespace WeltaRia
{
    /// <summary>
    /// This class contains the parameters used during a call configurator for translate line item description request
    /// </summary>
    public class CallConfiguratorTranslateLineItemDescriptionParams
    {
        /// <summary>
        /// clsLineItemMaster instance containing the windowset to use
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; set; }

        /// <summary>
        /// Indicates if there is an error from the Configurator
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Unique identifier per client useful for service MRU storage and tracking translations.
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Culture to use for translation
        /// </summary>
        public CultureInfo TranslationCulture { get; set; }

        /// <summary>
        /// The configurator type that is being requested. Used to determine more specific product lists.
        /// Only displays specific product lists if product lists are opened from a configurator type that
        /// supports it.
        /// </summary>
        public Nullable<ConfiguratorTypes> ParentConfiguratorType { get; set; }

        /// <summary>
        /// Basic constructor.
        /// </summary>
        public CallConfiguratorTranslateLineItemDescriptionParams()
        {
            // Construction and Reset share one set of defaults, so an object that is reused starts
            // the same as a new one.
            Reset();
        }

        /// <summary>
        /// Resets all properties to thier default values
        /// </summary>
        public void Reset()
        {
            LineItemMaster = null;
            ClientID = Guid.Empty;
            ErrorMessage = string.Empty;
            TranslationCulture = CultureInfo.InvariantCulture;
            ParentConfiguratorType = null;
        }

        /// <summary>
        /// Returns a clone of this
        /// </summary>
        /// <param name="cloneLineItemMaster">indicates if we want a clone or the ref</param>
        /// <returns>A clone of the instance invoked.</returns>
        public CallConfiguratorTranslateLineItemDescriptionParams Clone(bool cloneLineItemMaster)
        {
            CallConfiguratorTranslateLineItemDescriptionParams ret = new CallConfiguratorTranslateLineItemDescriptionParams();

            ret.ClientID = this.ClientID;
            ret.ErrorMessage = this.ErrorMessage;
            ret.TranslationCulture = this.TranslationCulture;
            ret.ParentConfiguratorType = this.ParentConfiguratorType;

            // Passing false gives the clone this same LineItemMaster reference. Passing true needs a
            // non-null LineItemMaster.
            if (cloneLineItemMaster)
                ret.LineItemMaster = this.LineItemMaster.SmartClone(this.LineItemMaster.Number);
            else
                ret.LineItemMaster = this.LineItemMaster;

            return ret;
        }

        /// <summary>
        /// Returns a serialization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            IFormatProvider culture = CultureInfo.InvariantCulture;

            writer.WriteStartElement("CallConfiguratorTranslateLineItemDescriptionParams");
            if (LineItemMaster != null)
            {
                writer.WriteStartElement("LineItemMaster", null);
                writer.WriteRaw(LineItemMaster.GetSerialization());
                writer.WriteEndElement();
            }
            // An empty ClientID is left out, and it is then not assigned on load.
            if (ClientID != Guid.Empty)
            {
                writer.WriteElementString("ClientID", ClientID.ToString());
            }

            if (ErrorMessage != null)
                writer.WriteElementString("ErrorMessage", ErrorMessage.ToString(culture));
            // The culture travels as its LCID. Invariant is the default, so it is left out and
            // restored on load when the element is missing.
            if (TranslationCulture != CultureInfo.InvariantCulture)
                writer.WriteElementString("TranslationCulture", TranslationCulture.LCID.ToString());
            if (ParentConfiguratorType != null)
                writer.WriteElementString("ParentConfiguratorType", ParentConfiguratorType.Value.ToString());

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return builder.ToString();
        }

        /// <summary>
        /// Populates this from a serialization
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
            if (string.IsNullOrEmpty(serialization))
                return;
            IFormatProvider culture = CultureInfo.InvariantCulture;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);

            XmlElement root = xmlDoc.DocumentElement;
            XmlNode node = null;

            node = root.SelectSingleNode("LineItemMaster");
            if (node != null)
            {
                LineItemMaster = new clsLineItemMaster();
                LineItemMaster.LoadSerialization(node.InnerXml);
            }
            node = root.SelectSingleNode("ClientID");
            if (node != null)
            {
                // A ClientID that is not a valid GUID throws FormatException.
                ClientID = new Guid(node.InnerText);
            }
            node = root.SelectSingleNode("ErrorMessage");
            if (node != null)
            {
                ErrorMessage = Convert.ToString(node.InnerText, culture);
            }
            node = root.SelectSingleNode("TranslationCulture");
            int lcid;
            // A missing or non-numeric LCID falls back to the invariant culture. Unlike the other
            // fields, this one is always reassigned.
            if (node != null && Int32.TryParse(node.InnerText, out lcid))
            {
                // An LCID the runtime does not know throws from the CultureInfo constructor.
                TranslationCulture = new CultureInfo(lcid);
            }
            else
            {
                TranslationCulture = CultureInfo.InvariantCulture;
            }

            node = root.SelectSingleNode("ParentConfiguratorType");
            if (node != null)
            {
                ParentConfiguratorType = (Nullable<ConfiguratorTypes>)
                                         Enum.Parse(typeof(ConfiguratorTypes), node.InnerText);
            }
        
        }

    }
}
