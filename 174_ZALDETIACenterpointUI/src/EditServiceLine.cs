/*
 * A modal dialog that edits one service line item belonging to a line item master. It covers the
 * line's description, product code and quantity, and its touch-time pricing through an embedded
 * pricing control when configuration enables it and the user passes its security check. The
 * constructor stores the line, master, quote and pricing flags and decides whether the
 * manufacturer-service button appears; the Load handler then calls Initialize, which lays the form
 * out from configuration. OK and the manufacturer button both run ValidateData before SaveData, so
 * nothing is written back unless every check passes. The manufacturer path also appends a new line
 * to the master.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using CenterpointUIResources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;


namespace ZALDETIA.CenterpointUI
{
	public class EditServiceLine : System.Windows.Forms.Form
	{
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// The line being edited; SaveData writes the description, product code and quantity
        /// straight into this object.
        /// </summary>
        private clsLineItem m_oServiceLI;
        /// <summary>
        /// Its LineItems list decides whether the quantity is editable and whether the manufacturer
        /// button shows; SaveData also copies the quantity here.
        /// </summary>
        private clsLineItemMaster m_oLIM;
        private clsApplicationObject m_oAppObject;
        private TouchTimeConfiguration m_oTTConfig;
        /// <summary>
        /// Set in Initialize, not in the constructor, so ValidateData, SaveData and
        /// txtLineQty_TextChanged give correct results only after Initialize has run.
        /// </summary>
        private bool m_bTouchTimesEnabled;
        private bool m_bKeepDealerPricing;
        private bool m_bKeepCustomerPricing;
        /// <summary>
        /// When true, Initialize disables OK and the flag is passed on to the touch-time control.
        /// </summary>
        private bool m_bReadOnly;
        private bool m_bShowProductCode;
        private int m_iLicenseID;
        private clsQuotation m_oQuote;
        private bool m_bApplyTouchTimePrefs;

        public EditServiceLine(clsLineItem ServiceLI, clsLineItemMaster LIM, clsApplicationObject AppObject,
            bool KeepDealerPricing, bool KeepCustomerPricing, bool ReadOnly, int licenseID, clsQuotation quote, bool applyTouchTimePrefs)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // F1 and the title-bar help button open a fixed topic of the compiled help file.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            //Set members
            m_oServiceLI = ServiceLI;
            m_oLIM = LIM;
            m_oAppObject = AppObject;
            // Cached here because Initialize reads its Enabled and Security values.
            m_oTTConfig = AppObject.AppConfig.TouchTimeConfiguration;
            m_bKeepDealerPricing = KeepDealerPricing;
            m_bKeepCustomerPricing = KeepCustomerPricing;
            m_bReadOnly = ReadOnly;
            m_oQuote = quote;
            m_bApplyTouchTimePrefs = applyTouchTimePrefs;

            m_iLicenseID = licenseID;

            //Find out if it is ok to enable change manufacturer service button
            bool showButton = AppObject.AppConfig.ServiceOrderCanSwitchDealerServiceLineToManufacturerServiceLine &&
                ServiceLI.UserContext == UserContexts.SERVICE_DEALER && ServiceLI.Installable != Installable.SERVICE_ADDER;
            // The button starts visible only when configuration allows the switch, the line is in
            // the dealer context and it is not a service adder; the scan below can still hide it.
            if (showButton)
            {
                // Any existing line that is both service-config and MCP context hides the button,
                // so this dialog adds at most one such line per master.
                foreach (clsLineItem loopLI in LIM.LineItems)
                {
                    //See if there already are any manufacturer service line items as we do not want more than one
                    if (loopLI.ConfiguratorType == ConfiguratorTypes.SERVICE_CONFIG &&
                        loopLI.UserContext == UserContexts.MCP)
                    {
                        showButton = false;
                        break;
                    }
                }
            }
            butServicedByManufacturer.Visible = showButton;
        }

        public void Initialize()
		{
			//Enable/Disable button to be consistent with ReadOnly setting
			btnOK.Enabled = (m_bReadOnly == false);
			rtxtDescription.Text = m_oServiceLI.Description;

			//Check if touch times are enabled
			m_bTouchTimesEnabled = (m_oTTConfig.Enabled == true) && 
				( (m_oTTConfig.Security == null) || (m_oTTConfig.Security == "") ||
				(m_oAppObject.User.ValidateSecurity(m_oTTConfig.Security) == true) );

			// Touch times count as enabled when configuration turns them on and the security key
			// is null or empty, or the current user passes ValidateSecurity for it.
			if(m_bTouchTimesEnabled == false)
			{
				//Remove control so that the touch times control right window
				//does not strangle the description control
				pnlTouchTimes.Visible = false;
                // Hiding the panel shrinks the form by the panel's height and fixes the width at
                // 500 so the description area fills the rest.
                this.Height = this.Height - pnlTouchTimes.Height;
                this.Width = 500;
			}
			else
			{
                // The pricing control gets the same line, quote and flags; its own ValidateData
                // and SaveData are called later from this form's methods.
                this.touchTimePricingControl1.Initialize( m_oServiceLI, m_oQuote, m_oAppObject, m_bKeepDealerPricing, m_bKeepCustomerPricing, m_bReadOnly, m_iLicenseID, true, m_bApplyTouchTimePrefs );
            }
            m_bShowProductCode = m_oAppObject.AppConfig.ServiceShowProductCode;
            if (m_bShowProductCode == false)
            {
                // Collapsing Panel1 hides the product code box and label while the quantity box in
                // Panel2 stays visible.
                splitPanelBottom.Panel1Collapsed = true;
            }
            else
            {
                txtProductCode.Text = m_oServiceLI.ProductCode;
            }
            // Locking is applied even when the product code is hidden; ValidateData and SaveData
            // both skip a locked code.
            if (m_oServiceLI.ProductCodeLocked)
            {
                txtProductCode.ReadOnly = true;
            }

            // Setting Text fires txtLineQty_TextChanged, which also pushes the quantity into the
            // pricing control when touch times are enabled.
            txtLineQty.Text = m_oServiceLI.Quantity.ToString();
            //You should only be able to edit the Qty of service lines on the quote being edited if there 
            //are no other items that the service-quote could be linked to.
            if (m_oLIM.LineItems.Count == 0 || (m_oLIM.LineItems.Count == 1 && ((clsLineItem)m_oLIM.LineItems[0]).LineItemID == m_oServiceLI.LineItemID))
            {
                // Example: an empty master, or one whose single line has this line's ID, allows
                // editing; a master holding a door line plus this service line (count 2) disables
                // it.
                txtLineQty.Enabled = true;
            }
            else
            {
                //Technically all configured service line items' qty are always linked to the items they were associated at
                //configuration time.
                txtLineQty.Enabled = false;
            }
            // The size after any shrinking becomes the minimum, so the user cannot resize smaller
            // than the initial layout.
            this.MinimumSize = this.Size;
        }

        /// <summary>
        /// Clears old error icons, then runs every check without stopping so all problems are
        /// flagged at once. A failure from the pricing control is kept because later checks only
        /// ever set ok to false.
        /// </summary>
        public bool ValidateData()
        {
            bool ok = true;
            errorProvider.Clear();
            if (m_bTouchTimesEnabled)
            {
                ok = this.touchTimePricingControl1.ValidateData();
            }
            // A code is required only when shown and not locked; only the length is checked, so a
            // code of spaces passes.
            if (m_bShowProductCode && !m_oServiceLI.ProductCodeLocked && txtProductCode.Text.Length == 0)
            {
                errorProvider.SetError(txtProductCode, CenterpointUIResources.Strings.YouMustEnterAProductCode);
                ok = false;
            }
            if (txtLineQty.Enabled)
            {
                int qty;
                // Skipped when the box is disabled; "0", "-3", "abc" and values beyond the int
                // range all fail.
                if (!int.TryParse(txtLineQty.Text, out qty) || qty <= 0)
                {
                    errorProvider.SetError(txtLineQty, CenterpointUIResources.Strings.LineQuantityMustBeAPositiveInteger);
                    ok = false;
                }
            }
            return ok;
        }

        /// <summary>
        /// Expects ValidateData to have passed; the description is written back unconditionally.
        /// </summary>
        public void SaveData()
		{
			//Update the Service line item properly
			m_oServiceLI.Description = rtxtDescription.Text;
            if (m_bTouchTimesEnabled)
            {
                this.touchTimePricingControl1.SaveData();
            }
            if (m_bShowProductCode && !m_oServiceLI.ProductCodeLocked)
            {
                m_oServiceLI.ProductCode = txtProductCode.Text;
            }
            int qty;
            // The quantity goes to both the line and the master so they stay equal; a disabled box
            // leaves both untouched.
            if (txtLineQty.Enabled && int.TryParse(txtLineQty.Text, out qty))
            {
                m_oServiceLI.Quantity = qty;
                m_oLIM.Quantity = qty;
            }
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // On failure the dialog stays open with the error icons set.
            if (ValidateData())
            {
                SaveData();
                this.DialogResult = DialogResult.OK;
            }
        }

        private void butServicedByManufacturer_Click(object sender, EventArgs e)
        {
            // The helper dialog builds the manufacturer description from the current, unsaved
            // description text; cancelling it returns before anything is saved.
            if (ValidateData())
            {
                FormMakeServicedByManufacturer frm = new FormMakeServicedByManufacturer(this.Icon, this.rtxtDescription.Text, true);
                DialogResult answer = frm.ShowDialog(this);
                // The built description is read before the helper form is disposed.
                string builtSD = frm.ManufacturerServiceDescription;
                frm.Dispose();
                if (answer != DialogResult.OK)
                {
                    return;
                }
                //Save any changes to these edited lineitems
                SaveData();
                //change the stop type
                bool modifyStopType = false;
                // If the master holds any door, operator, accessory, option-template or FRIGHT
                // line, its stop type becomes HOLD_AND_SERVICE_ONLY; otherwise it is left
                // unchanged.
                foreach (clsLineItem loopLI in m_oLIM.LineItems)
                {
                    ConfiguratorTypes loopType = loopLI.ConfiguratorType;
                    if (loopType == ConfiguratorTypes.DOOR_CONFIG || loopType == ConfiguratorTypes.OPERATOR_CONFIG ||
                        loopType == ConfiguratorTypes.ACCESSORY ||
                        loopType == ConfiguratorTypes.OPTION_TEMPLATE_CONFIG || loopType == ConfiguratorTypes.FRIGHT)
                    {
                        modifyStopType = true;
                    }
                }
                if (modifyStopType)
                {
                    m_oLIM.StopType = StopTypeEnum.HOLD_AND_SERVICE_ONLY;
                }
                //add a new line item at the top for the service description
                clsLineItem newLI = new clsLineItem();
                // The MCP service-config line is also what makes the constructor's scan hide this
                // button the next time the dialog opens for this master.
                newLI.ConfiguratorType = ConfiguratorTypes.SERVICE_CONFIG;
                newLI.UserContext = UserContexts.MCP;
                newLI.Description = builtSD;
                // Numbered from the quote; the quantity comes from the master, which SaveData has
                // just updated if the quantity box was enabled.
                newLI.Number = m_oQuote.NextLineItemNumber;
                newLI.Quantity = m_oLIM.Quantity;
                newLI.PackingCharge = 0;
                newLI.ProductCode = m_oServiceLI.ProductCode;
                newLI.ProductCodeLocked = m_oServiceLI.ProductCodeLocked;

                m_oLIM.AddLineItem(newLI);
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        private void EditServiceLine_Load(object sender, EventArgs e)
        {
            try
            {
                // The finally block restores the normal cursor even if Initialize throws.
                this.Cursor = Cursors.WaitCursor;
                Initialize();
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs on every change, so clearing the box to retype shows the message and restores the
        /// line's stored quantity; the restore re-enters this handler with a valid value.
        /// </summary>
        private void txtLineQty_TextChanged(object sender, EventArgs e)
        {
            int qty;
            if (!int.TryParse(txtLineQty.Text, out qty) || qty <= 0)
            {
                ZALDETIABox.Show(CenterpointUIResources.Strings.LineQuantityMustBeAPositiveInteger, this.Text);
                txtLineQty.Text = m_oServiceLI.Quantity.ToString();
            }
            else if (m_bTouchTimesEnabled)
            {
                this.touchTimePricingControl1.LineQuantity = qty;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            // Disposes the designer container, which holds the error provider and tooltip.
            if( disposing && components != null ) {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Most sizes, positions and texts come from the form's resource file through
        /// ApplyResources.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditServiceLine));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.pnlGeneral = new System.Windows.Forms.Panel();
            this.gbxGeneral = new System.Windows.Forms.GroupBox();
            this.splitPnlGeneral = new System.Windows.Forms.SplitContainer();
            this.rtxtDescription = new System.Windows.Forms.RichTextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.splitPanelBottom = new System.Windows.Forms.SplitContainer();
            this.txtProductCode = new System.Windows.Forms.TextBox();
            this.lblProductCode = new System.Windows.Forms.Label();
            this.lblLineQty = new System.Windows.Forms.Label();
            this.txtLineQty = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.butServicedByManufacturer = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlTouchTimes = new System.Windows.Forms.Panel();
            this.touchTimePricingControl1 = new ZALDETIA.GeneralUI.TouchTimePricingControl();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.ttpServiceInfo = new System.Windows.Forms.ToolTip(this.components);
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlGeneral.SuspendLayout();
            this.gbxGeneral.SuspendLayout();
            this.splitPnlGeneral.Panel1.SuspendLayout();
            this.splitPnlGeneral.Panel2.SuspendLayout();
            this.splitPnlGeneral.SuspendLayout();
            this.splitPanelBottom.Panel1.SuspendLayout();
            this.splitPanelBottom.Panel2.SuspendLayout();
            this.splitPanelBottom.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlTouchTimes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlGeneral
            // 
            this.pnlGeneral.Controls.Add(this.gbxGeneral);
            resources.ApplyResources(this.pnlGeneral, "pnlGeneral");
            this.pnlGeneral.Name = "pnlGeneral";
            // 
            // gbxGeneral
            // 
            this.gbxGeneral.Controls.Add(this.splitPnlGeneral);
            resources.ApplyResources(this.gbxGeneral, "gbxGeneral");
            this.gbxGeneral.Name = "gbxGeneral";
            this.gbxGeneral.TabStop = false;
            // 
            // splitPnlGeneral
            // 
            resources.ApplyResources(this.splitPnlGeneral, "splitPnlGeneral");
            this.splitPnlGeneral.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlGeneral.Name = "splitPnlGeneral";
            // 
            // splitPnlGeneral.Panel1
            // 
            this.splitPnlGeneral.Panel1.Controls.Add(this.rtxtDescription);
            this.splitPnlGeneral.Panel1.Controls.Add(this.lblDescription);
            // 
            // splitPnlGeneral.Panel2
            // 
            this.splitPnlGeneral.Panel2.Controls.Add(this.splitPanelBottom);
            // 
            // rtxtDescription
            // 
            resources.ApplyResources(this.rtxtDescription, "rtxtDescription");
            this.rtxtDescription.Name = "rtxtDescription";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // splitPanelBottom
            // 
            resources.ApplyResources(this.splitPanelBottom, "splitPanelBottom");
            this.splitPanelBottom.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPanelBottom.Name = "splitPanelBottom";
            // 
            // splitPanelBottom.Panel1
            // 
            this.splitPanelBottom.Panel1.Controls.Add(this.txtProductCode);
            this.splitPanelBottom.Panel1.Controls.Add(this.lblProductCode);
            // 
            // splitPanelBottom.Panel2
            // 
            this.splitPanelBottom.Panel2.Controls.Add(this.lblLineQty);
            this.splitPanelBottom.Panel2.Controls.Add(this.txtLineQty);
            // 
            // txtProductCode
            // 
            resources.ApplyResources(this.txtProductCode, "txtProductCode");
            this.txtProductCode.Name = "txtProductCode";
            // 
            // lblProductCode
            // 
            resources.ApplyResources(this.lblProductCode, "lblProductCode");
            this.lblProductCode.Name = "lblProductCode";
            // 
            // lblLineQty
            // 
            resources.ApplyResources(this.lblLineQty, "lblLineQty");
            this.lblLineQty.Name = "lblLineQty";
            // 
            // txtLineQty
            // 
            resources.ApplyResources(this.txtLineQty, "txtLineQty");
            this.txtLineQty.Name = "txtLineQty";
            this.txtLineQty.TextChanged += new System.EventHandler(this.txtLineQty_TextChanged);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.butServicedByManufacturer);
            this.pnlButtons.Controls.Add(this.btnOK);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // butServicedByManufacturer
            // 
            resources.ApplyResources(this.butServicedByManufacturer, "butServicedByManufacturer");
            this.butServicedByManufacturer.Name = "butServicedByManufacturer";
            this.butServicedByManufacturer.UseVisualStyleBackColor = true;
            this.butServicedByManufacturer.Click += new System.EventHandler(this.butServicedByManufacturer_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // pnlTouchTimes
            // 
            this.pnlTouchTimes.Controls.Add(this.touchTimePricingControl1);
            resources.ApplyResources(this.pnlTouchTimes, "pnlTouchTimes");
            this.pnlTouchTimes.Name = "pnlTouchTimes";
            // 
            // touchTimePricingControl1
            // 
            resources.ApplyResources(this.touchTimePricingControl1, "touchTimePricingControl1");
            this.touchTimePricingControl1.Name = "touchTimePricingControl1";
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // dataGridViewTextBoxColumn1
            // 
            dataGridViewCellStyle1.Format = "N0";
            dataGridViewCellStyle1.NullValue = null;
            this.dataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn2
            // 
            dataGridViewCellStyle2.Format = "C2";
            dataGridViewCellStyle2.NullValue = "0";
            this.dataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // EditServiceLine
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlTouchTimes);
            this.Controls.Add(this.pnlGeneral);
            this.Controls.Add(this.pnlButtons);
            this.Name = "EditServiceLine";
            this.Load += new System.EventHandler(this.EditServiceLine_Load);
            this.pnlGeneral.ResumeLayout(false);
            this.gbxGeneral.ResumeLayout(false);
            this.splitPnlGeneral.Panel1.ResumeLayout(false);
            this.splitPnlGeneral.Panel2.ResumeLayout(false);
            this.splitPnlGeneral.ResumeLayout(false);
            this.splitPanelBottom.Panel1.ResumeLayout(false);
            this.splitPanelBottom.Panel1.PerformLayout();
            this.splitPanelBottom.Panel2.ResumeLayout(false);
            this.splitPanelBottom.Panel2.PerformLayout();
            this.splitPanelBottom.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlTouchTimes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Container that owns the error provider and tooltip; Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        
        private System.Windows.Forms.Panel pnlGeneral;
		private System.Windows.Forms.GroupBox gbxGeneral;
		private System.Windows.Forms.RichTextBox rtxtDescription;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlTouchTimes;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.ToolTip ttpServiceInfo;
        private System.Windows.Forms.SplitContainer splitPnlGeneral;
        private System.Windows.Forms.Label lblProductCode;
        private System.Windows.Forms.TextBox txtProductCode;
        private GeneralUI.TouchTimePricingControl touchTimePricingControl1;
        private Button butServicedByManufacturer;
        private SplitContainer splitPanelBottom;
        private Label lblLineQty;
        private TextBox txtLineQty;
	}
}
