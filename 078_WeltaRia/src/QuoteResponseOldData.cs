/*
 * Legacy text display of quote status: each Name/Value pair under a NameValues element of the XML
 * becomes a "name : value" line in a non-selectable list box, followed by the order
 * acknowledgement date when one is given. All loading happens once, in the constructor. Both the
 * constructor and LoadListBox swallow exceptions, so malformed XML leaves only the lines added
 * before the failure, plus the date line.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for QuoteResponseOldData.
    /// </summary>
    public class QuoteResponseOldData : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Read-only list of formatted lines; SelectionMode None prevents selection.
        /// </summary>
        private System.Windows.Forms.ListBox listData;
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Fills this control with a string[] version of the quote status xml
        /// </summary>
        public QuoteResponseOldData(string sXML, DateTime OrderAcknowledgementDate)
        {
            InitializeComponent();
            // Any exception from loading is ignored, so construction still succeeds with whatever
            // lines were added.
            try
            {
                LoadListBox(sXML, OrderAcknowledgementDate);
            }
            catch {}
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Clears and refills the list; parsing is skipped for null, empty or "Empty" input, but
        /// the date line is still added.
        /// </summary>
        private void LoadListBox(string sXML, DateTime OrderAcknowledgementDate)
        {
            listData.Items.Clear();
            if (sXML != null && sXML.Length > 0 && !sXML.Equals("Empty"))
            {
                try
                {
                    System.Xml.XmlDocument oXD = new System.Xml.XmlDocument();
                    oXD.LoadXml(sXML);

                    System.Xml.XmlNode oXN;

                    // Dates are parsed with the invariant culture unless the root element names
                    // another culture.
                    System.IFormatProvider iprovider = System.Globalization.CultureInfo.InvariantCulture;

                    if (oXD.DocumentElement.Attributes != null)
                    {  
                        // A CultureInfo attribute on the root selects the parse culture; the true
                        // argument lets user overrides of that culture apply.
                        oXN = oXD.DocumentElement.Attributes.GetNamedItem("CultureInfo");
                        if (oXN != null)
                            iprovider = new System.Globalization.CultureInfo(oXN.Value, true);                        
                    }
                    
                    // If NameValues is missing, or a pair lacks Name or Value, the null reference
                    // that results is caught below and the remaining pairs are not shown.
                    foreach (System.Xml.XmlNode oXNInner in oXD.DocumentElement.SelectSingleNode("NameValues"))
                    {
                        oXN = oXNInner.SelectSingleNode("Name");
                        string cDesc = oXN.InnerText;

                        oXN = oXNInner.SelectSingleNode("Value");
                        string cValue = oXN.InnerText;

                        DateTime expDate;
                        // Only the "Quote Expiration Date" value is reformatted, as a short date
                        // in the current culture; a value that fails to parse is shown as stored.
                        if (cDesc == "Quote Expiration Date" && System.DateTime.TryParse(cValue, iprovider, System.Globalization.DateTimeStyles.None, out expDate))
                        {
                            cValue = expDate.ToShortDateString();
                        }
                        listData.Items.Add(cDesc + " : " + cValue);
                    }
                }
                catch {}
            }
            // Insert Order Acknowledgement Date, which is calculated
            if (OrderAcknowledgementDate != DateTime.MinValue)
            {
                // Uses the same "g" format as the tabbed display, so both layouts show the date
                // alike.
                listData.Items.Add("Order Acknowledgement Date" + " : " + OrderAcknowledgementDate.ToString("g"));
            }
        }
		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteResponseOldData));
            this.listData = new System.Windows.Forms.ListBox();
            this.SuspendLayout();
            // 
            // listData
            // 
            resources.ApplyResources(this.listData, "listData");
            this.listData.Name = "listData";
            this.listData.SelectionMode = System.Windows.Forms.SelectionMode.None;
            // 
            // QuoteResponseOldData
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listData);
            this.Name = "QuoteResponseOldData";
            this.ResumeLayout(false);

        }
        #endregion
    }
}
