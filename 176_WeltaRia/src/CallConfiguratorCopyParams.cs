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
    /// This class contains the parameters used during a call configurator for a copy request
    /// </summary>
    public class CallConfiguratorCopyParams
    {
        /// <summary>
        /// clsLineItemMaster instance containing the windowset to use
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; set; }

        /// <summary>
        /// indicates if we should keep prices for the unit copy
        /// </summary>
        public bool KeepPrices { get; set; }

        /// <summary>
        /// indicates if we should keep customer prices for the unit copy
        /// </summary>
        public bool KeepCustomerPrices { get; set; }

        /// <summary>
        /// indicates if the configurator should be run in a background thread to display a splash screen while its loading
        /// </summary>
        public bool UseThreadedDialog { get; set; }

        /// <summary>
        /// Indicates if there is an error from the Configurator
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// The configurator type that is being requested. Used to determine more specific product lists.
        /// Only displays specific product lists if product lists are opened from a configurator type that
        /// supports it.
        /// </summary>
        public Nullable<ConfiguratorTypes> ParentConfiguratorType { get; set; }

        /// <summary>
        /// TRUE means we're doing a copy -FALSE just a call.
        /// </summary>
        public bool ForCopy { get; set; }

        /// <summary>
        /// Basic constructor.
        /// </summary>
        public CallConfiguratorCopyParams()
        {
            LineItemMaster = null;
            KeepPrices = false;
            KeepCustomerPrices = false;
            // UseThreadedDialog defaults to true; every other flag defaults to false.
            UseThreadedDialog = true;
            ErrorMessage = string.Empty;
            ParentConfiguratorType = null;
            ForCopy = false;
        }

        /// <summary>
        /// Returns a serialization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            // Booleans are written with the invariant culture so the reader's Convert.ToBoolean
            // sees "True"/"False" on any machine.
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            IFormatProvider culture = CultureInfo.InvariantCulture;

            writer.WriteStartElement("CallConfiguratorCopyParams");
            if (LineItemMaster != null)
            {
                writer.WriteStartElement("LineItemMaster", null);
                // The line item master's XML is inserted raw, so it stays markup inside the
                // element, and the reader takes it back from InnerXml.
                writer.WriteRaw(LineItemMaster.GetSerialization());
                writer.WriteEndElement();
            }
            writer.WriteElementString("KeepPrices", KeepPrices.ToString(culture));
            writer.WriteElementString("KeepCustomerPrices", KeepCustomerPrices.ToString(culture));
            writer.WriteElementString("UseThreadedDialog", UseThreadedDialog.ToString(culture));
            
            if (ErrorMessage != null)
                writer.WriteElementString("ErrorMessage", ErrorMessage.ToString(culture));
            if (ParentConfiguratorType != null)
                writer.WriteElementString("ParentConfiguratorType", ParentConfiguratorType.Value.ToString());
            writer.WriteElementString("ForCopy", ForCopy.ToString(culture));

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
            // A null or empty string leaves every property unchanged.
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
                // The elements are found by name, not by position, so their order in the XML does
                // not matter. A missing element keeps the current value.
                LineItemMaster.LoadSerialization(node.InnerXml);
            }
            node = root.SelectSingleNode("KeepPrices");
            if (node != null)
            {
                KeepPrices = Convert.ToBoolean(node.InnerText, culture);
            }
            node = root.SelectSingleNode("KeepCustomerPrices");
            if (node != null)
            {
                KeepCustomerPrices = Convert.ToBoolean(node.InnerText, culture);
            }
            node = root.SelectSingleNode("UseThreadedDialog");
            if (node != null)
            {
                UseThreadedDialog = Convert.ToBoolean(node.InnerText, culture);
            }
            node = root.SelectSingleNode("ErrorMessage");
            if (node != null)
            {
                ErrorMessage = Convert.ToString(node.InnerText, culture);
            }
            node = root.SelectSingleNode("ParentConfiguratorType");
            if (node != null)
            {
                ParentConfiguratorType = (Nullable<ConfiguratorTypes>)
                                         Enum.Parse(typeof(ConfiguratorTypes), node.InnerText);
            }
            node = root.SelectSingleNode("ForCopy");
            if (node != null)
            {
                ForCopy = Convert.ToBoolean(node.InnerText, culture);
            }
        }

        /// <summary>
        /// Returns a clone of this
        /// </summary>
        /// <param name="cloneLineItemMaster">indicates if we want a clone or the ref</param>
        /// <returns>A clone of the instance invoked.</returns>
        public CallConfiguratorCopyParams Clone(bool cloneLineItemMaster)
        {
            CallConfiguratorCopyParams ret = new CallConfiguratorCopyParams();

            ret.KeepPrices = this.KeepPrices;
            ret.KeepCustomerPrices = this.KeepCustomerPrices;
            ret.UseThreadedDialog = this.UseThreadedDialog;
            ret.ErrorMessage = this.ErrorMessage;
            ret.ParentConfiguratorType = this.ParentConfiguratorType;
            ret.ForCopy = this.ForCopy;

            // When false, the copy shares the same LineItemMaster reference. When true,
            // this.LineItemMaster must not be null.
            if (cloneLineItemMaster)
                ret.LineItemMaster = this.LineItemMaster.SmartClone(this.LineItemMaster.Number);
            else
                ret.LineItemMaster = this.LineItemMaster;

            return ret;
        }

    }

}
