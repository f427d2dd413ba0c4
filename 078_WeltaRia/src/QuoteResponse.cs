/*
 * Displays quote status XML, plus an optional calculated order acknowledgement date, in one of two
 * layouts. DisplayData clears the control and ProcessData picks the layout. A single
 * QuoteResponseOldData list fills the control whenever OldFormat reports true, which includes a
 * null, empty or "Empty" string, while XML whose root element is ItemStatusList gets a tab
 * control. In the tabbed path LoadData deserializes an ItemStatusList and appends an
 * acknowledgement entry when the date is set. It then puts each Base-type entry on the tab page
 * whose text equals its group name, creating a page holding a QuoteResponseBaseData list for each
 * new group.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for QuoteResponse.
    /// </summary>
    public class QuoteResponse : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Tab control built by ProcessData for the tabbed layout and reassigned on each tabbed
        /// display; LoadData searches and adds its pages, so it must be assigned before LoadData
        /// runs.
        /// </summary>
        private System.Windows.Forms.TabControl tcMain;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public QuoteResponse()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if( components != null )
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        public void DisplayData(string sXML, DateTime OrderAcknowledgementDate)
        {
            // Clearing first means each call replaces whatever the previous call added instead of
            // stacking a second display beside it.
            Controls.Clear();
            ProcessData(sXML, OrderAcknowledgementDate);
        }


        /// <summary>
        /// Worked cases: sXML null with date MinValue gives the legacy list because there is no
        /// data at all; sXML "Empty" with a real date also gives the legacy list, because OldFormat
        /// returns true for that string; sXML whose root is ItemStatusList takes the tabbed path
        /// whatever the date.
        /// </summary>
        private void ProcessData(string sXML, DateTime OrderAcknowledgementDate)
        {
            if (!((sXML != null && sXML.Length > 0 && !sXML.Equals("Empty")) || 
                  OrderAcknowledgementDate != DateTime.MinValue) || OldFormat(sXML))
            {
                QuoteResponseOldData oNewControl = new QuoteResponseOldData(sXML, OrderAcknowledgementDate);
                this.SuspendLayout();
                // Anchor, location and size are set, but Dock Fill makes the child take the whole
                // client area once it is added.
                oNewControl.Anchor = (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
                oNewControl.Location = this.Location;
                oNewControl.Name = "legacydata";
                oNewControl.Size = this.Size;
                oNewControl.TabIndex = 0;
                oNewControl.Dock = DockStyle.Fill;
                this.ResumeLayout(true);
                Controls.AddRange(new System.Windows.Forms.Control[] {oNewControl});
            }
            else
            {
                this.tcMain = new System.Windows.Forms.TabControl();
                this.SuspendLayout();
                tcMain.Anchor = (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
                tcMain.Location = this.Location;
                tcMain.Name = "quotestatustab";
                // The height of 5 has no lasting effect, since Dock Fill resizes the tab control
                // to the parent.
                tcMain.Size = new System.Drawing.Size(this.Size.Width, 5);
                tcMain.TabIndex = 0;
                tcMain.Dock = DockStyle.Fill;
                this.ResumeLayout(true);
                this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                              tcMain});

                // The tab control is already in tcMain and in Controls here, because LoadData adds
                // its pages to it.
                LoadData(sXML, OrderAcknowledgementDate);
                // Hides the empty tab strip when no entry was of the Base type.
                if (tcMain.TabPages.Count == 0)
                {
                    tcMain.Visible = false;
                }
            
            }
        }
        
        /// <summary>
        /// Builds the tab pages; the outer test skips all work only when there is neither usable
        /// XML nor a date.
        /// </summary>
        private void LoadData(string sXML, System.DateTime OrderAcknowledgementDate)
        {
            if ((sXML != null && sXML.Length > 0 && !sXML.Equals("Empty")) ||
                 OrderAcknowledgementDate != DateTime.MinValue)
            {
                ItemStatusList oMyList = new ItemStatusList();
                if (sXML != null && sXML.Length > 0 && !sXML.Equals("Empty"))
                {
                    // Only a non-empty string other than "Empty" is deserialized; otherwise the
                    // list starts empty and may hold just the date entry.
                    oMyList.LoadSerialization(sXML);
                }
                // Insert Order Acknowledgement Date, which is calculated
                if (OrderAcknowledgementDate != DateTime.MinValue)
                {
                    // The date entry is added last, so it follows any deserialized entries and
                    // lands on an "Order Status" tab, joining that tab if the XML already produced
                    // a group of that name.
                    BaseItemStatus oBIS = new BaseItemStatus();
                    oBIS.GroupName = "Order Status";
                    oBIS.Name = "Order Acknowledgement Date";
                    // "g" is the general short date and short time pattern of the current culture.
                    oBIS.Value = OrderAcknowledgementDate.ToString("g");
                    oMyList.Add(oBIS);
                }

                foreach (AItemStatus oAItemStatus in oMyList)
                {
                    // Entries of any other ItemStatusType are skipped and never shown.
                    if (oAItemStatus.ItemStatusType == ItemStatusTypes.Base)
                    {

                        // figure out where to put it
                        bool found = false;
                        // Groups match by exact, case-sensitive comparison of the tab text with
                        // the group name; each page's first control is taken to be the
                        // QuoteResponseBaseData created below.
                        foreach (TabPage oPage in tcMain.TabPages)
                        {
                            if (oPage.Text == oAItemStatus.GroupName)
                            {
                                ((QuoteResponseBaseData)oPage.Controls[0]).AddData((BaseItemStatus) oAItemStatus);
                                found = true;
                                break;
                            }
                        }

                        // First entry of a new group: create the page and its list, and seed the
                        // list with this entry.
                        if (!found)
                        {
                            TabPage oNewPage = new TabPage();
                            QuoteResponseBaseData oNewControl = new QuoteResponseBaseData();

                            // Layout of the tab control, the new page and this control is
                            // suspended so the additions cause one layout pass when resumed below.
                            this.tcMain.SuspendLayout();
                                oNewPage.SuspendLayout();
                            this.SuspendLayout();
                            oNewControl.Anchor = (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
                            oNewControl.Location = this.Location;
                            oNewControl.Name = oAItemStatus.GroupName;
                            oNewControl.Size = this.Size;
                            oNewControl.TabIndex = 0;
                            oNewControl.Dock = DockStyle.Fill;
                            oNewControl.Visible = true;
                            
                            oNewControl.AddData((BaseItemStatus) oAItemStatus);

                            oNewPage.Text = oAItemStatus.GroupName;
                            oNewPage.Controls.Add(oNewControl);

                            this.tcMain.TabPages.Add(oNewPage);

                            tcMain.ResumeLayout(true);
                            oNewPage.ResumeLayout(true);
                            this.ResumeLayout(true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true for null, empty or "Empty" input, for text that fails to parse as XML, and
        /// for any root element other than ItemStatusList.
        /// </summary>
        private bool OldFormat(string sXML)
        {
            bool bRetVal = true;
            if (sXML != null && sXML.Length > 0 && !sXML.Equals("Empty"))
            {
                try
                {
                    XmlDocument oXD = new XmlDocument();
                    oXD.LoadXml(sXML);

                    // The root element name is compared exactly; a parse failure, caught below,
                    // leaves the default of true.
                    if (oXD.DocumentElement.Name == "ItemStatusList")
                    {
                        bRetVal = false;
                    }
                }
                catch{}
            }
            return bRetVal;
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteResponse));
            this.SuspendLayout();
            // 
            // QuoteResponse
            // 
            this.Name = "QuoteResponse";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);

        }

		#endregion

	}
}
