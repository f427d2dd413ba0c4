/*
 * Lets the user pick one service vendor to add to a quote. On load, LoadVendors fills the list
 * from the application object's vendor list. It skips vendors the quote already has and any vendor
 * whose type is not Service. Each row shows a status and keeps its vendor object in Tag. The
 * Select button and a double-click both go through ValidateSelection. Only a selected, valid
 * vendor with a login and path is stored and closes the dialog with OK. Callers then read
 * SelectedVendor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace ZALDETIA.CenterpointUI
{
   /// <summary>
    /// Summary description for AddVendorToQuote.
    /// </summary>
    public class AddVendorToQuote : System.Windows.Forms.Form
    {
        HelpProvider hpHelpProvider;		//help provider for displaying help
        private const string HELP_FILE_NAME = "CenterPoint.chm";		//help file name
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";		//help file topic
        private clsApplicationObject m_oAppObject;
        private clsQuotation m_oQuote;
        /// <summary>
        /// Stays null unless ValidateSelection accepts a row, so it is null after Cancel or after
        /// closing without a valid pick.
        /// </summary>
        private ParadigmPlus.DealerVendorProcess m_oSelectedVendor;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butView;
        private System.Windows.Forms.Button btnSelect;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listViewVendors;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;

        /// <summary>
        /// AppObject and Quote must not be null: LoadVendors dereferences both when the form loads.
        /// </summary>
        public AddVendorToQuote(System.Drawing.Icon icon, clsApplicationObject AppObject, clsQuotation Quote)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            // Create the help provider.
            hpHelpProvider = new HelpProvider();

            // Initialize the help so it can be used.
            HelpButton = true;

            // Set the information for the provider.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            // With the Topic navigator, F1 or the caption help button opens this page of the help
            // file named above.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            
            Icon = icon;
            m_oAppObject = AppObject;

            m_oQuote = Quote;
		}

        /// <summary>
        /// Meaningful only when ShowDialog returned OK; otherwise it is still null.
        /// </summary>
        public ParadigmPlus.DealerVendorProcess SelectedVendor
        {
            get { return m_oSelectedVendor; }
        }


        private void LoadVendors()
        {
            this.listViewVendors.BeginUpdate();
            this.listViewVendors.Items.Clear();

            ListViewItem lvItem;

            // Vendors already on the quote are checked by ID, so one vendor can't be added twice,
            // and only Service vendors are listed.
            foreach (ParadigmPlus.DealerVendorProcess oVendor in m_oAppObject.VendorProcessList)
            {
                if (!m_oQuote.DealerVendors.HasVendor(oVendor.ID))
                {                    
                    if (oVendor.Type == DealerVendorType.Service)
                    {
                        lvItem = new ListViewItem();
                        lvItem.Text = oVendor.Name;

                        // Updating comes first, so a vendor that is refreshing shows yellow even
                        // if it is also invalid. Otherwise it shows OK, or red Error when it is
                        // invalid or lacks a login or path.
                        if (oVendor.Updating)
                        {
                            lvItem.SubItems.Add("Retrieving Updates...");
                            lvItem.BackColor = System.Drawing.Color.Yellow;
                        }
                        else if (oVendor.IsValid && oVendor.HasLoginAndPath)
                            lvItem.SubItems.Add("OK");
                        else
                        {
                            string strError = "Error";

                            // The message is appended with a dash, so a message "Timeout" gives
                            // the text "Error-Timeout", and an empty message leaves just "Error".
                            if (!string.IsNullOrEmpty(oVendor.ErrorMessage))
                                strError += "-" + oVendor.ErrorMessage;
                            lvItem.SubItems.Add(strError);
                            lvItem.BackColor = System.Drawing.Color.Red;
                        }

                        // The vendor object rides in Tag; the selection checks and the View button
                        // read it back from here.
                        lvItem.Tag = oVendor;
                        this.listViewVendors.Items.Add(lvItem);
                    }                    
                }
            }

            this.listViewVendors.EndUpdate();
        }

        /// <summary>
        /// Returns true at the first selected row whose vendor is invalid or lacks a login or path,
        /// and false for an empty selection. The Updating flag is not checked, so a yellow row
        /// passes when its vendor is otherwise valid.
        /// </summary>
        private bool InvalidVendorSelected()
        {
            bool bInvalid = false;

            foreach (ListViewItem lvItem in this.listViewVendors.SelectedItems)
            {
                ParadigmPlus.DealerVendorProcess oVendor = (ParadigmPlus.DealerVendorProcess)lvItem.Tag;
                if (!oVendor.IsValid || !oVendor.HasLoginAndPath)
                {
                    bInvalid = true;
                    break;
                }
            }

            return bInvalid;
        }

        private void ValidateSelection()
        {
            // With no selection or an invalid one nothing happens and the dialog stays open
            // without any message.
            if (this.listViewVendors.SelectedItems.Count > 0 && !InvalidVendorSelected())
            {
                // MultiSelect is off in the designer, so item 0 is the only selected row.
                m_oSelectedVendor = (ParadigmPlus.DealerVendorProcess)this.listViewVendors.SelectedItems[0].Tag;
                this.DialogResult = DialogResult.OK;
            }
        }

		#region Control Event Methods

        private void AddVendorToQuote_Load(object sender, System.EventArgs e)
        {
            LoadVendors();            
        }

        private void butView_Click(object sender, System.EventArgs e)
        {
            // Shows the vendor's error message in a separate modal window; it does nothing unless
            // exactly one row is selected.
            if (this.listViewVendors.SelectedItems.Count == 1)
            {
                FormViewMessage frmMsg = new FormViewMessage(((ParadigmPlus.DealerVendorProcess)this.listViewVendors.SelectedItems[0].Tag).ErrorMessage);
                frmMsg.ShowDialog(this);
            }
        }

        private void btnSelect_Click(object sender, System.EventArgs e)
        {
            ValidateSelection();
        }

        private void listViewVendors_DoubleClick(object sender, System.EventArgs e)
        {
            ValidateSelection();
        }

		#endregion


        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddVendorToQuote));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butView = new System.Windows.Forms.Button();
            this.btnSelect = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listViewVendors = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butView);
            this.panel1.Controls.Add(this.btnSelect);
            this.panel1.Controls.Add(this.butCancel);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butView
            // 
            resources.ApplyResources(this.butView, "butView");
            this.butView.Name = "butView";
            this.butView.Click += new System.EventHandler(this.butView_Click);
            // 
            // btnSelect
            // 
            resources.ApplyResources(this.btnSelect, "btnSelect");
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listViewVendors);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listViewVendors
            // 
            this.listViewVendors.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.listViewVendors.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listViewVendors, "listViewVendors");
            this.listViewVendors.FullRowSelect = true;
            this.listViewVendors.MultiSelect = false;
            this.listViewVendors.Name = "listViewVendors";
            this.listViewVendors.UseCompatibleStateImageBehavior = false;
            this.listViewVendors.View = System.Windows.Forms.View.Details;
            this.listViewVendors.DoubleClick += new System.EventHandler(this.listViewVendors_DoubleClick);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // AddVendorToQuote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "AddVendorToQuote";
            this.Load += new System.EventHandler(this.AddVendorToQuote_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
