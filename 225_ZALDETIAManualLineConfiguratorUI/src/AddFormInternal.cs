/*
 * Presents a fixed dialog for entering or editing one manual line on a quotation line item master:
 * description, quantity, prices, part number and special-order details. The constructor stores the
 * caller's settings and chooses which panels are visible. On Load the form fills its controls from
 * the master's first line, fills the part-number list, then passes every named control to the
 * programming-points hook. Price boxes are parsed into double fields when each box is validated,
 * and SaveData reads those fields rather than the text. OK runs ValidData then SaveData, which
 * writes into the caller's master object in place; both buttons only hide the form and set
 * DialogResult.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using ZALDETIA.CommonLibrary;
using Quotation = ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;


namespace ZALDETIA.ManualLineConfigurator.UI
{
    public class AddFormInternal : Form
    {
        /// <summary>
        /// Created in the constructor rather than in InitializeComponent, and bound to the form so
        /// the title-bar help button opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        private HelpProvider hpHelpProvider;
        
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Manual_Line_Item_Configurator/Manual_Line_Item_Configurator.htm";

        /// <summary>
        /// The caller's master object; SaveData changes it in place and always works on
        /// LineItems[0].
        /// </summary>
        private Quotation.clsLineItemMaster m_oLineItemMaster;
        /// <summary>
        /// Set by LoadData only when the master already holds a line, so it stays null for a new
        /// entry; KeyPressedFloat and LoadProductCodes both check for that.
        /// </summary>
        private Quotation.clsLineItem m_oLineItem;
        private ApplicationConfiguration.clsApplicationConfiguration m_oAppConfigCP;
        private Guid gConfiguratorID;
        private Guid gConfiguratorVersion;
        /// <summary>
        /// Stored as an int and compared against ConfiguratorTypes.SimpleAddOn to switch the
        /// layout, the validation and the saved flags.
        /// </summary>
        private int m_iConfiguratorType;
        private string sAppPath;
        private bool m_ReadOnly;
        private Quotation.clsQuotation m_oQuote;
        /// <summary>
        /// Becomes the Number of the saved line, or of its child line when the extra parent layer
        /// is used.
        /// </summary>
        private int m_iNextMinorLineNumber;
        private bool m_AllowSpecialOrder;
        private bool m_AlwaysSpecialOrder;
        private bool m_UsePurchaseQtyForInternalForm;
        private bool m_bPrefixManualLineItems;
        private bool m_bUseManualPartNbrAsProductCode;
        private bool m_bIsDealerQuoteLine;
        /// <summary>
        /// The parsed prices. They are filled by LoadData and by the Validated handlers, stay 0 for
        /// a new line until a box is validated, and are what SaveData writes.
        /// </summary>
        private double m_dDealerPrice;
        private double m_dListPrice;
        private bool m_bListPriceOnInternalForm;
        private double m_dCustomerPrice;
        /// <summary>
        /// Iterated by LoadProductCodes, so it must be non-null by the time the form loads.
        /// </summary>
        private List<ManualLineProductCode> m_oMLProductCodes;
        private ZALDETIA.CommonLibrary.ClientInfo m_oClientInfo;
        private AProgrammingPoints m_oProgrammingPoints;
        private ZALDETIA.User.clsUser m_oUser;

        private System.Windows.Forms.Panel pnlPartNum;
        private System.Windows.Forms.ComboBox cboPartNumber;
        private System.Windows.Forms.Label lblPartNumber;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblQuantity;
        private System.Windows.Forms.Label lblPrice;
        private System.Windows.Forms.TextBox txtListPrice;
        private System.Windows.Forms.TextBox txtDealerPrice;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.TextBox txtQuantity;
        private System.Windows.Forms.Panel pnlSpecialOrder;
        private System.Windows.Forms.TextBox txtSpecialOrderDesc;
        private System.Windows.Forms.CheckBox chkSpecialOrderUnit;
        private System.Windows.Forms.Panel pnlOKCancel;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Label lblSpecialOrderComments;
        private System.Windows.Forms.Label lblListPrice;
        private System.Windows.Forms.Panel pnlDealerPrice;
        private System.Windows.Forms.Panel pnlQuantity;
        private System.Windows.Forms.Panel pnlListPrice;
        private System.Windows.Forms.Panel pnlCustomerPrice;
        private System.Windows.Forms.TextBox txtCustomerPrice;
        private System.Windows.Forms.Label lblCustomerPrice;
        private System.Windows.Forms.Panel pnlDescription;
        private System.ComponentModel.Container components;

        private string m_sDealerPriceName = "";
        /// <summary>
        /// Defaults that the full constructor overwrites; m_dMaximumQuantity is the upper bound
        /// used by ValidData and txtQuantity_Validated.
        /// </summary>
        private double m_dMaximumQuantity = 99999d;
        /// <summary>
        /// When this is true, txtPrice_KeyPress does no checking at all.
        /// </summary>
        private bool m_AllowNegativeAmounts = true;
        private int m_iInternalLineTypeID = -1;
        private bool m_UseExtraParentLayer = true;
        private bool m_DisplayPartNumber = true;
        private string m_sManualLineUnitType = "";
        private string MSGBOX_CAPTION = ManualLineUI.resources.Strings.MsgBox_CaptionText;

        #region Constructors

        /// <summary>
        /// Does not call InitializeComponent, so none of the controls exist on a form built this
        /// way.
        /// </summary>
        public AddFormInternal()
        {

        }

        /// <summary>
        /// The order of steps matters. InitializeComponent must run first because the lines after
        /// it set properties on controls. The SimpleAddOn block must come after the general
        /// visibility settings because it overrides them.
        /// </summary>
        public AddFormInternal(ref Quotation.clsLineItemMaster LineItemMaster, Guid ConfiguratorID, Guid ConfiguratorVersion, int configuratorType, bool ReadOnly, bool isEdit, Icon icon, Quotation.clsQuotation Quote, int InternalLineTypeID, double MaximumQuantity, string DealerPriceName, int nextMinorLineNumber, bool AllowSpecialOrder, bool UseExtraParentLayer, bool DisplayPartNumber, bool AlwaysSpecialOrder, bool PrefixManualLines, string ManualLineUnitType, bool UseManualPartNbrAsProductCode, bool UsePurchaseQtyForInternalForm,
                                bool IsDealerQuoteLine, bool ListPriceOnInternalForm, List<ManualLineProductCode> MLProductCodes, ApplicationConfiguration.clsApplicationConfiguration appConfigCP, ZALDETIA.CommonLibrary.ClientInfo clientInfo, AProgrammingPoints programingPoint, ZALDETIA.User.clsUser user)
        {
            InitializeComponent();

            // HelpButton only appears because MaximizeBox and MinimizeBox are turned off in
            // InitializeComponent.
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            //get the path of the application
            sAppPath = typeof(AddForm).Assembly.Location;
            // Holds the directory of the assembly that defines AddForm, not the full file path.
            sAppPath = System.IO.Path.GetDirectoryName(sAppPath);
            m_oQuote = Quote;
            m_oLineItemMaster = LineItemMaster;
            gConfiguratorID = ConfiguratorID;
            gConfiguratorVersion = ConfiguratorVersion;
            this.Icon = icon;
            m_ReadOnly = ReadOnly;
            m_iInternalLineTypeID = InternalLineTypeID;
            m_sDealerPriceName = DealerPriceName;
            m_dMaximumQuantity = MaximumQuantity;
            m_iNextMinorLineNumber = nextMinorLineNumber;
            m_bIsDealerQuoteLine = IsDealerQuoteLine;

            //Special Order per Unit
            m_AllowSpecialOrder = AllowSpecialOrder;

            //Always set line to Special Order
            m_AlwaysSpecialOrder = AlwaysSpecialOrder && AllowSpecialOrder;
            // The line is forced to special order only when special orders are also allowed. For
            // example, AlwaysSpecialOrder true with AllowSpecialOrder false gives false here. When
            // it is forced, the box is checked and then locked so the user cannot clear it.
            if (this.m_AlwaysSpecialOrder)
            {
                this.chkSpecialOrderUnit.Checked = true;
                this.chkSpecialOrderUnit.Enabled = false;
            }

            this.pnlSpecialOrder.Visible = this.m_AllowSpecialOrder;
            m_UseExtraParentLayer = UseExtraParentLayer;
            m_DisplayPartNumber = DisplayPartNumber;
            this.pnlPartNum.Visible = DisplayPartNumber;
            // While a part number is shown, the description comes from the selected code in
            // cboPartNumber_SelectedIndexChanged, so free typing is disabled.
            this.txtDescription.Enabled = !DisplayPartNumber;
            this.m_UsePurchaseQtyForInternalForm = UsePurchaseQtyForInternalForm;

            m_bPrefixManualLineItems = PrefixManualLines;
            this.m_sManualLineUnitType = ManualLineUnitType;

            m_bUseManualPartNbrAsProductCode = UseManualPartNbrAsProductCode;

            this.m_UsePurchaseQtyForInternalForm = UsePurchaseQtyForInternalForm;

            //List Price
            this.lblListPrice.Visible = this.txtListPrice.Visible = this.m_bListPriceOnInternalForm = ListPriceOnInternalForm;

            this.m_iConfiguratorType = configuratorType;
            //If this is a simple add-on, show only the customer price
            if (this.m_iConfiguratorType == ((int)ZALDETIA.CommonLibrary.ConfiguratorTypes.SimpleAddOn))
            {
                // A simple add-on shows only the customer price. Clearing m_DisplayPartNumber and
                // m_AllowSpecialOrder here also makes ValidData skip the part-number check and
                // SaveData skip the special-order fields.
                this.pnlCustomerPrice.Visible = true;
                this.pnlDealerPrice.Visible = false;
                this.pnlListPrice.Visible = false;
                this.pnlSpecialOrder.Visible = false;
                this.pnlPartNum.Visible = false;
                this.txtDescription.Enabled = true;
                this.m_DisplayPartNumber = false;
                this.m_AllowSpecialOrder = false;
            }
            this.m_oMLProductCodes = MLProductCodes;
            this.m_oAppConfigCP = appConfigCP;
            this.m_oClientInfo = clientInfo;
            this.m_oProgrammingPoints = programingPoint;
            this.m_oUser = user;

        }
        #endregion Constructors

        #region Dispose
        /// <summary>
        /// Disposes the designer container when called explicitly; base.Dispose runs in every case.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion Dispose

        #region Windows Form Designer generated code
        /// <summary>
        /// Sizes, positions and texts come from the form's resource file through ApplyResources.
        /// Only the list price and dealer price boxes get the KeyPressedFloat filter; the quantity
        /// and customer price boxes are checked only in their Validated handlers. butOK has no
        /// DialogResult here, so butOK_Click sets it itself.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddFormInternal));
            this.pnlPartNum = new System.Windows.Forms.Panel();
            this.cboPartNumber = new System.Windows.Forms.ComboBox();
            this.lblPartNumber = new System.Windows.Forms.Label();
            this.lblListPrice = new System.Windows.Forms.Label();
            this.txtListPrice = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblQuantity = new System.Windows.Forms.Label();
            this.lblPrice = new System.Windows.Forms.Label();
            this.txtDealerPrice = new System.Windows.Forms.TextBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.txtQuantity = new System.Windows.Forms.TextBox();
            this.pnlSpecialOrder = new System.Windows.Forms.Panel();
            this.lblSpecialOrderComments = new System.Windows.Forms.Label();
            this.txtSpecialOrderDesc = new System.Windows.Forms.TextBox();
            this.chkSpecialOrderUnit = new System.Windows.Forms.CheckBox();
            this.pnlOKCancel = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.pnlQuantity = new System.Windows.Forms.Panel();
            this.pnlDealerPrice = new System.Windows.Forms.Panel();
            this.pnlListPrice = new System.Windows.Forms.Panel();
            this.pnlCustomerPrice = new System.Windows.Forms.Panel();
            this.txtCustomerPrice = new System.Windows.Forms.TextBox();
            this.lblCustomerPrice = new System.Windows.Forms.Label();
            this.pnlDescription = new System.Windows.Forms.Panel();
            this.pnlPartNum.SuspendLayout();
            this.pnlSpecialOrder.SuspendLayout();
            this.pnlOKCancel.SuspendLayout();
            this.pnlQuantity.SuspendLayout();
            this.pnlDealerPrice.SuspendLayout();
            this.pnlListPrice.SuspendLayout();
            this.pnlCustomerPrice.SuspendLayout();
            this.pnlDescription.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPartNum
            // 
            this.pnlPartNum.Controls.Add(this.cboPartNumber);
            this.pnlPartNum.Controls.Add(this.lblPartNumber);
            resources.ApplyResources(this.pnlPartNum, "pnlPartNum");
            this.pnlPartNum.Name = "pnlPartNum";
            // 
            // cboPartNumber
            // 
            this.cboPartNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPartNumber.FormattingEnabled = true;
            resources.ApplyResources(this.cboPartNumber, "cboPartNumber");
            this.cboPartNumber.Name = "cboPartNumber";
            this.cboPartNumber.SelectedIndexChanged += new System.EventHandler(this.cboPartNumber_SelectedIndexChanged);
            // 
            // lblPartNumber
            // 
            resources.ApplyResources(this.lblPartNumber, "lblPartNumber");
            this.lblPartNumber.Name = "lblPartNumber";
            // 
            // lblListPrice
            // 
            resources.ApplyResources(this.lblListPrice, "lblListPrice");
            this.lblListPrice.Name = "lblListPrice";
            // 
            // txtListPrice
            // 
            resources.ApplyResources(this.txtListPrice, "txtListPrice");
            this.txtListPrice.Name = "txtListPrice";
            this.txtListPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
            this.txtListPrice.Validated += new System.EventHandler(this.txtListPrice_Validated);
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // lblQuantity
            // 
            resources.ApplyResources(this.lblQuantity, "lblQuantity");
            this.lblQuantity.Name = "lblQuantity";
            // 
            // lblPrice
            // 
            resources.ApplyResources(this.lblPrice, "lblPrice");
            this.lblPrice.Name = "lblPrice";
            // 
            // txtDealerPrice
            // 
            resources.ApplyResources(this.txtDealerPrice, "txtDealerPrice");
            this.txtDealerPrice.Name = "txtDealerPrice";
            this.txtDealerPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
            this.txtDealerPrice.Validated += new System.EventHandler(this.txtDealerPrice_Validated);
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            // 
            // txtQuantity
            // 
            resources.ApplyResources(this.txtQuantity, "txtQuantity");
            this.txtQuantity.Name = "txtQuantity";
            this.txtQuantity.Validated += new System.EventHandler(this.txtQuantity_Validated);
            // 
            // pnlSpecialOrder
            // 
            this.pnlSpecialOrder.Controls.Add(this.lblSpecialOrderComments);
            this.pnlSpecialOrder.Controls.Add(this.txtSpecialOrderDesc);
            this.pnlSpecialOrder.Controls.Add(this.chkSpecialOrderUnit);
            resources.ApplyResources(this.pnlSpecialOrder, "pnlSpecialOrder");
            this.pnlSpecialOrder.Name = "pnlSpecialOrder";
            // 
            // lblSpecialOrderComments
            // 
            resources.ApplyResources(this.lblSpecialOrderComments, "lblSpecialOrderComments");
            this.lblSpecialOrderComments.Name = "lblSpecialOrderComments";
            // 
            // txtSpecialOrderDesc
            // 
            resources.ApplyResources(this.txtSpecialOrderDesc, "txtSpecialOrderDesc");
            this.txtSpecialOrderDesc.Name = "txtSpecialOrderDesc";
            // 
            // chkSpecialOrderUnit
            // 
            resources.ApplyResources(this.chkSpecialOrderUnit, "chkSpecialOrderUnit");
            this.chkSpecialOrderUnit.Name = "chkSpecialOrderUnit";
            this.chkSpecialOrderUnit.UseVisualStyleBackColor = true;
            this.chkSpecialOrderUnit.CheckedChanged += new System.EventHandler(this.chkSpecialOrderUnit_CheckedChanged);
            // 
            // pnlOKCancel
            // 
            this.pnlOKCancel.Controls.Add(this.butCancel);
            this.pnlOKCancel.Controls.Add(this.butOK);
            resources.ApplyResources(this.pnlOKCancel, "pnlOKCancel");
            this.pnlOKCancel.Name = "pnlOKCancel";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // pnlQuantity
            // 
            this.pnlQuantity.Controls.Add(this.txtQuantity);
            this.pnlQuantity.Controls.Add(this.lblQuantity);
            resources.ApplyResources(this.pnlQuantity, "pnlQuantity");
            this.pnlQuantity.Name = "pnlQuantity";
            // 
            // pnlDealerPrice
            // 
            this.pnlDealerPrice.Controls.Add(this.txtDealerPrice);
            this.pnlDealerPrice.Controls.Add(this.lblPrice);
            resources.ApplyResources(this.pnlDealerPrice, "pnlDealerPrice");
            this.pnlDealerPrice.Name = "pnlDealerPrice";
            // 
            // pnlListPrice
            // 
            this.pnlListPrice.Controls.Add(this.lblListPrice);
            this.pnlListPrice.Controls.Add(this.txtListPrice);
            resources.ApplyResources(this.pnlListPrice, "pnlListPrice");
            this.pnlListPrice.Name = "pnlListPrice";
            // 
            // pnlCustomerPrice
            // 
            this.pnlCustomerPrice.Controls.Add(this.txtCustomerPrice);
            this.pnlCustomerPrice.Controls.Add(this.lblCustomerPrice);
            resources.ApplyResources(this.pnlCustomerPrice, "pnlCustomerPrice");
            this.pnlCustomerPrice.Name = "pnlCustomerPrice";
            // 
            // txtCustomerPrice
            // 
            resources.ApplyResources(this.txtCustomerPrice, "txtCustomerPrice");
            this.txtCustomerPrice.Name = "txtCustomerPrice";
            this.txtCustomerPrice.Validated += new System.EventHandler(this.txtCustomerPrice_Validated);
            // 
            // lblCustomerPrice
            // 
            resources.ApplyResources(this.lblCustomerPrice, "lblCustomerPrice");
            this.lblCustomerPrice.Name = "lblCustomerPrice";
            // 
            // pnlDescription
            // 
            this.pnlDescription.Controls.Add(this.txtDescription);
            this.pnlDescription.Controls.Add(this.lblDescription);
            resources.ApplyResources(this.pnlDescription, "pnlDescription");
            this.pnlDescription.Name = "pnlDescription";
            // 
            // AddFormInternal
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlOKCancel);
            this.Controls.Add(this.pnlSpecialOrder);
            this.Controls.Add(this.pnlQuantity);
            this.Controls.Add(this.pnlCustomerPrice);
            this.Controls.Add(this.pnlDealerPrice);
            this.Controls.Add(this.pnlListPrice);
            this.Controls.Add(this.pnlDescription);
            this.Controls.Add(this.pnlPartNum);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AddFormInternal";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.AddForm_Load);
            this.pnlPartNum.ResumeLayout(false);
            this.pnlPartNum.PerformLayout();
            this.pnlSpecialOrder.ResumeLayout(false);
            this.pnlSpecialOrder.PerformLayout();
            this.pnlOKCancel.ResumeLayout(false);
            this.pnlQuantity.ResumeLayout(false);
            this.pnlQuantity.PerformLayout();
            this.pnlDealerPrice.ResumeLayout(false);
            this.pnlDealerPrice.PerformLayout();
            this.pnlListPrice.ResumeLayout(false);
            this.pnlListPrice.PerformLayout();
            this.pnlCustomerPrice.ResumeLayout(false);
            this.pnlCustomerPrice.PerformLayout();
            this.pnlDescription.ResumeLayout(false);
            this.pnlDescription.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion Windows Form Designer generated code

        /// <summary>
        /// Called first from AddForm_Load. In read-only mode only OK is disabled, so Cancel still
        /// closes the dialog and nothing is saved.
        /// </summary>
        private void Initialize()
        {

            lblPrice.Text = m_sDealerPriceName + ":";

            if (m_ReadOnly == true)
            {
                butOK.Enabled = false;
            }
        }

        #region Event Handler s

        /// <summary>
        /// Works out what the text would be after this key and sets e.Handled to reject the key. A
        /// key is rejected when the result does not parse as a float, has more than two decimal
        /// places, or is negative. A line with locked manufacturer pricing skips every check.
        /// </summary>
        private void KeyPressedFloat(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (m_oLineItem != null)
            {
                if (m_oLineItem.ManufacturerPricingLocked == true)
                {
                    return;
                }
            }

            TextBox txtBox = (TextBox)sender;

            // Selected text is removed from the box right away, even if the key is later rejected.
            // Example: "12.50" with "2.5" selected gives orglen 5, orgselstart 1, orgsellen 3 and
            // remaining 4. The text becomes "10", and newselstart = (2 - 4) + 3 = 1, which puts
            // the caret between "1" and "0".
            if ((txtBox.SelectedText != null) && (txtBox.SelectedText.Length > 0))
            {
                int orglen = txtBox.Text.Length;
                int orgsellen = txtBox.SelectionLength;
                int orgselstart = txtBox.SelectionStart;
                int remaining = orglen - orgselstart;

                txtBox.Text = txtBox.Text.Remove(txtBox.SelectionStart, txtBox.SelectionLength);

                int newselstart = (txtBox.Text.Length - remaining) + orgsellen;
                if (newselstart > 0)
                { txtBox.SelectionStart =  newselstart; }
            }

            // Backspace always passes through unchecked.
            if (e.KeyChar != (char)(Keys.Back))
            {
                string newval = "";

                // The key is appended when the caret is at the end of the text; otherwise it is
                // inserted at the caret.
                if (txtBox.SelectionStart >= txtBox.Text.Length)
                {
                    newval = (txtBox.Text + e.KeyChar.ToString());
                }
                else
                {
                    newval = txtBox.Text;
                    newval = newval.Insert(txtBox.SelectionStart, e.KeyChar.ToString());
                }

                // A lone "$" is allowed so the user can start with the symbol. In every other case
                // the "$" signs are stripped before float.Parse, which uses the current culture.
                if (newval != "$")
                {
                    try
                    {
                        newval = newval.Replace("$", "");
                        float fltVal = float.Parse(newval);

                        // Rejects a third decimal digit. For "12.34" the length 5 minus 3 is 2,
                        // which is not greater than the dot index 2, so it is allowed. For
                        // "12.345" the result is 3, which is greater than 2, so it is rejected.
                        if ((newval.IndexOf('.') > -1) && (newval.Length - 3 > newval.IndexOf('.')))
                        {
                            e.Handled = true;
                        }

                        // A bare "-" fails to parse and lands in the catch, so every negative
                        // entry is refused.
                        if (fltVal < 0)
                        { e.Handled = true; }
                    }
                    catch
                    { e.Handled = true; }
                }
            }
        }

        /// <summary>
        /// The form is hidden, not closed, so the caller can still read DialogResult after
        /// ShowDialog returns.
        /// </summary>
        private void butOK_Click(object sender, System.EventArgs e)
        {
            if (ValidData())
            {
                SaveData();
                DialogResult = DialogResult.OK;
                this.Hide();
            }
        }

        /// <summary>
        /// Each failing check overwrites sMessage, so only the last failure is reported. The order
        /// is price, description, quantity, part number. Example: an empty description with
        /// quantity "0" shows only the invalid-quantity message.
        /// </summary>
        private bool ValidData()
        {
            bool bValid = true;
            string sMessage = "";

            //Check price
            if (this.m_iConfiguratorType == ((int)ZALDETIA.CommonLibrary.ConfiguratorTypes.SimpleAddOn))
            {
                if (txtCustomerPrice.Text.Length == 0)
                {
                    sMessage = ManualLineUI.resources.Strings.InvalidCustomerPrice;
                }
            }
            else
            {
                if (m_bListPriceOnInternalForm)
                {
                    if (txtListPrice.Text.Length == 0)
                    {
                        sMessage = ManualLineUI.resources.Strings.InvalidListPrice;
                    }
                }
                else
                {
                    // The dealer price is required only while its box is visible.
                    if (txtDealerPrice.Text.Length == 0 && txtDealerPrice.Visible)
                    {
                        sMessage = ManualLineUI.resources.Strings.Invalid + m_sDealerPriceName + ".";
                    }
                }
            }

            //Check Description
            if (txtDescription.Text == null || txtDescription.Text.Trim().Length == 0)
            {
                sMessage = ManualLineUI.resources.Strings.ADescriptionIsRequired;
            }

            //Check Quantity
            try
            {
                // The quantity must be a whole number. Empty text, "2.5" or a value beyond the int
                // range all throw and are reported as invalid. Example: "100000" against the
                // default maximum of 99999 gives MaxQuantityExceeded.
                int iQuantity = int.Parse(txtQuantity.Text);
                if (iQuantity > m_dMaximumQuantity)
                {
                    sMessage = ManualLineUI.resources.Strings.MaxQuantityExceeded;
                }
                else if (iQuantity < 1)
                {
                    sMessage = ManualLineUI.resources.Strings.InvalidQuantity;
                }
            }
            catch
            {
                sMessage = ManualLineUI.resources.Strings.InvalidQuantity;
            }


            if (this.m_DisplayPartNumber)
            {
                if (cboPartNumber.SelectedItem == null)
                {
                    sMessage = ManualLineUI.resources.Strings.APartNumberIsRequired;
                }

            }

            if (sMessage.Length > 0)
            {
                bValid = false;
                // This box uses the form's title as its caption, not MSGBOX_CAPTION.
                MessageBox.Show(this, sMessage, this.Text);
            }
            return bValid;
        }

        /// <summary>
        /// Relies on ValidData having passed, because txtQuantity.Text is parsed again with
        /// int.Parse several times. An existing first line is overwritten field by field, so
        /// properties not set here keep their old values.
        /// </summary>
        private void SaveData()
        {
            Quotation.clsLineItem oLineItem;
            ManualLineProductCode oProdCode = cboPartNumber.SelectedItem as ManualLineProductCode;
            //If the Line Item Master already has a line, use it, otherwise add a new one
            if (m_oLineItemMaster.LineItemCount() > 0)
            {
                oLineItem = (Quotation.clsLineItem)m_oLineItemMaster.LineItems[0];

            }
            else
            {
                oLineItem = new Quotation.clsLineItem();
                m_oLineItemMaster.AddLineItem(oLineItem);
            }

            m_oLineItemMaster.Description = txtDescription.Text;

            m_oLineItemMaster.Quantity = int.Parse(txtQuantity.Text);
            m_oLineItemMaster.ConfiguratorID = gConfiguratorID;
            m_oLineItemMaster.ProductKnowledgeVer = 1;
            m_oLineItemMaster.ConfiguratorVersion = gConfiguratorVersion;
            m_oLineItemMaster.StopType = 0;

            // Manufacturer and list prices are kept only when the list price is shown on this
            // form; otherwise they are zeroed. Extended prices are the unit price times the
            // quantity, so a dealer price of 12.50 with quantity 4 gives 50.
            if (m_bListPriceOnInternalForm)
            {
                oLineItem.ManufacturerPrice = m_dListPrice;
                oLineItem.ManufacturerExtendedPrice = m_dListPrice * int.Parse(txtQuantity.Text);
                oLineItem.ListPrice = m_dListPrice;
            }
            else
            {
                oLineItem.ManufacturerPrice = 0;
                oLineItem.ManufacturerExtendedPrice = 0;
                oLineItem.ListPrice = 0;
            }
            oLineItem.DealerPrice = m_dDealerPrice;
            oLineItem.DealerExtendedPrice = m_dDealerPrice * int.Parse(txtQuantity.Text);
            //Custom Pricing
            oLineItem.CustomerListPrice = m_dCustomerPrice;
            oLineItem.CustomerPrice = m_dCustomerPrice;
            oLineItem.CustomerExtendedPrice = m_dCustomerPrice * int.Parse(txtQuantity.Text);

            // When the part number is hidden, no code is selected and
            // m_bUseManualPartNbrAsProductCode is on, oProdCode is null. The exception is caught
            // here and PartNumber becomes -1.
            try
            {
                if (this.m_DisplayPartNumber)
                { oLineItem.PartNumber = oProdCode.ID; }

                if (m_bUseManualPartNbrAsProductCode)
                { oLineItem.ProductCode = oProdCode.Code; }


            }
            catch
            {
                oLineItem.PartNumber = -1;
            }

            // When special orders are allowed the status is always set to Requesting; the checkbox
            // only decides SpecialOrderUnit.
            if (this.m_AllowSpecialOrder)
            {
                oLineItem.specialOrderStatus = Quotation.SpecialOrderStatus.Requesting;
                oLineItem.SpecialOrderUnit = this.chkSpecialOrderUnit.Checked;
                oLineItem.SpecialOrderChangesDocument = txtSpecialOrderDesc.Text;
                oLineItem.SpecialUnitPricingSet = true;
            }

            // Example: code "X10" with description "Bracket" is saved as "X10 Bracket". The
            // master's Description keeps the text without the prefix.
            if (m_bPrefixManualLineItems && oProdCode != null)
            {
                oLineItem.Description = oProdCode.Code + " " + txtDescription.Text;
            }
            else
            {
                oLineItem.Description = txtDescription.Text;
            }


            if (this.m_sManualLineUnitType.Length > 0)
            { oLineItem.UnitType = m_sManualLineUnitType; }

            // A product code that does not affect the customer gets quantity 0 and cannot be
            // discounted. The purchase order quantity is still the entered amount, which LoadData
            // reads back in this mode.
            if (this.m_UsePurchaseQtyForInternalForm && oProdCode != null)
            {
                if (oProdCode.CustomerImpacted)
                {
                    oLineItem.Quantity = int.Parse(txtQuantity.Text);
                }
                else
                {
                    oLineItem.Discountable = false;
                    oLineItem.Quantity = 0;
                }

                oLineItem.POLineItem.OrderQty = int.Parse(txtQuantity.Text);
            }
            else
            {
                oLineItem.Quantity = int.Parse(txtQuantity.Text);
            }

            // Simple add-ons are marked not shippable; every other type is shippable.
            oLineItem.POLineItem.Shippable = (m_iConfiguratorType == ((int)ZALDETIA.CommonLibrary.ConfiguratorTypes.SimpleAddOn)) ? false : true;
            oLineItem.ShipDate = m_oQuote.ShipDate;
            oLineItem.ConfiguratorType = (ZALDETIA.CommonLibrary.ConfiguratorTypes)m_iConfiguratorType;
            oLineItem.ConfiguratorID = gConfiguratorID;
            oLineItem.LineItemOrder = 1;
            oLineItem.CustomLineType = m_iInternalLineTypeID;
            oLineItem.Number = m_iNextMinorLineNumber;
            oLineItem.LineLevel = 0;

            //if this is a simple add-on, set these property
            if (this.m_iConfiguratorType == ((int)ZALDETIA.CommonLibrary.ConfiguratorTypes.SimpleAddOn))
            {
                oLineItem.Discountable = false;
                oLineItem.IndependentCustomerPrice = true;
            }

            //Add an extra layer
            if (m_UseExtraParentLayer == true)
            {
                // The parent becomes a zero-numbered header. It is cloned after every field above
                // is set, so the child starts with the same prices, description and quantities.
                // The child then gets the real line number, or -1 for a simple add-on, and sits at
                // level 1.
                oLineItem.Number = 0;
                oLineItem.LineItemOrder = 0;

                ZALDETIA.CommonLibrary.Quotation.clsLineItem oChildLineItem =
                    (ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLineItem.SmartClone();

                if (this.m_iConfiguratorType != ((int)ZALDETIA.CommonLibrary.ConfiguratorTypes.SimpleAddOn))
                {

                    //The child's PO line item needs its own unique ID.
                    if (this.m_UsePurchaseQtyForInternalForm)
                    {
                        oChildLineItem.POLineItem.POLineItemID = System.Guid.NewGuid();
                    }

                    oChildLineItem.Number = m_iNextMinorLineNumber;
                }
                else
                {
                    //this is not a real part, so set the number to -1
                    oChildLineItem.Number = -1;
                }

                oChildLineItem.LineItemOrder = 1;
                oChildLineItem.LineLevel = 1;


                // When editing, the parent already has a child. It is replaced rather than added
                // to, and the clone's own LineItems are cleared so the new child has no nested
                // lines.
                if (oLineItem.LineItems.Count == 0)
                {
                    oLineItem.LineItems.Add(oChildLineItem);
                }
                else
                {
                    //We are replacing the empty added line item with our configured one.
                    oLineItem.LineItems.RemoveAt(0);
                    oChildLineItem.LineItems.Clear();
                    oLineItem.LineItems.Add(oChildLineItem);
                }

            }

                // The Original prices are copied from the values just saved, so every save resets
                // them.
                oLineItem.OriginalDealerPrice = oLineItem.DealerPrice;
                oLineItem.OriginalListPrice = oLineItem.ListPrice;
                oLineItem.OriginalManufacturerPrice = oLineItem.ManufacturerPrice;

        }

        /// <summary>
        /// Any exception is swallowed, which can leave the controls partly filled. A master with no
        /// lines returns early, leaving the defaults and m_oLineItem null. Prices are shown with
        /// the "C" currency format of the current culture, so 12.5 shows as "$12.50" under en-US.
        /// </summary>
        private void LoadData()
        {
            try
            {
                Quotation.clsLineItem oFirstLI;
                //If the Line Item Master already has a line, use it, otherwise there is nothing to load
                if (m_oLineItemMaster.LineItemCount() > 0)
                {
                    oFirstLI = (Quotation.clsLineItem)m_oLineItemMaster.LineItems[0];
                    m_oLineItem = oFirstLI;
                }
                else
                {
                    return;
                }

                gConfiguratorID = m_oLineItemMaster.ConfiguratorID;
                gConfiguratorVersion = m_oLineItemMaster.ConfiguratorVersion;
                txtDealerPrice.Text = oFirstLI.DealerPrice.ToString("C");
                txtListPrice.Text = oFirstLI.ListPrice.ToString("C");
                txtCustomerPrice.Text = oFirstLI.CustomerPrice.ToString("C");

                m_dDealerPrice = oFirstLI.DealerPrice;
                m_dListPrice = oFirstLI.ListPrice;
                m_dCustomerPrice = oFirstLI.CustomerPrice;

                // The dealer box is locked here for locked pricing, and KeyPressedFloat also stops
                // filtering keys for such a line.
                if (oFirstLI.ManufacturerPricingLocked == true)
                {
                    txtDealerPrice.ReadOnly = true;
                }

                txtDescription.Text = oFirstLI.Description;

                // The quantity is read back from the same place SaveData wrote it in this mode.
                if (this.m_UsePurchaseQtyForInternalForm)
                {
                    txtQuantity.Text = oFirstLI.POLineItem.OrderQty.ToString();
                }
                else
                {
                    txtQuantity.Text = oFirstLI.Quantity.ToString();
                }

                //Special Order per Unit
                this.chkSpecialOrderUnit.Checked = oFirstLI.SpecialOrderUnit;
                txtSpecialOrderDesc.Text = oFirstLI.SpecialOrderChangesDocument;
            }
            catch
            {
            }

        }

        /// <summary>
        /// Must run after LoadData, which sets m_oLineItem. Selecting the matching code fires
        /// cboPartNumber_SelectedIndexChanged, which replaces the description loaded by LoadData
        /// with the code's own description. If several codes share an ID, the last one stays
        /// selected.
        /// </summary>
        private void LoadProductCodes()
        {
            foreach (ManualLineProductCode oMLE in m_oMLProductCodes)
            {
                cboPartNumber.Items.Add(oMLE);
            }


            if (m_oLineItem != null)
            {
                foreach (ManualLineProductCode oMLE in cboPartNumber.Items)
                {
                    if (oMLE.ID == m_oLineItem.PartNumber)
                    {
                        cboPartNumber.SelectedItem = oMLE;
                    }
                }
            }

        }

        /// <summary>
        /// Rejects minus signs and parentheses outright. Otherwise it builds the text as it would
        /// look with the selection replaced by the key, and rejects the key with a message if that
        /// text does not parse as an int. For example, "12" followed by "a" is rejected.
        /// </summary>
        private void KeyPressedIntNoNegative(object sender, System.Windows.Forms.KeyPressEventArgs e, string WhereFrom)
        {
            //If it's a Backspace move on
            if (e.KeyChar != (char)(Keys.Back))
            {

                //No minus allowed
                if (e.KeyChar == '-' || e.KeyChar == '(' || e.KeyChar == ')')
                {
                    MessageBox.Show(this, ManualLineUI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, MSGBOX_CAPTION, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    e.Handled = true;
                    return;
                }

                System.Windows.Forms.TextBox txtBox = (System.Windows.Forms.TextBox)sender;
                string newval = txtBox.Text.Remove(txtBox.SelectionStart, txtBox.SelectionLength).Insert(txtBox.SelectionStart, e.KeyChar.ToString());

                try
                {
                    int num = int.Parse(newval);
                }
                catch
                {
                    MessageBox.Show(this, ManualLineUI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, MSGBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    e.Handled = true;
                }
            }
        }

        private void txtQuantity_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            KeyPressedIntNoNegative(sender, e, "txtQuantity");
        }

        /// <summary>
        /// The integer-only check applies only when negative amounts are not allowed.
        /// </summary>
        private void txtPrice_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (m_AllowNegativeAmounts == false)
            {
                KeyPressedIntNoNegative(sender, e, "txtPrice");
            }
        }

        /// <summary>
        /// Only warns; the text is left as it is and focus is not blocked, so ValidData still
        /// rejects bad input on OK. Empty text is skipped here but fails on OK.
        /// </summary>
        private void txtQuantity_Validated(object sender, System.EventArgs e)
        {
            int iQty = 0;
            bool bValid = false;

            //Empty fields are not checked here
            if (string.IsNullOrEmpty(txtQuantity.Text))
            {
                return;
            }

            try
            {
                iQty = int.Parse(txtQuantity.Text);
                bValid = true;
            }
            catch
            {
                bValid = false;
            }

            if (bValid)
            {
                bValid = (iQty > 0 && iQty <= m_dMaximumQuantity);
            }

            if (!bValid)
            {
                MessageBox.Show(ManualLineUI.resources.Strings.QuantityMustBeBetween1And + m_dMaximumQuantity.ToString(), MSGBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
        #endregion Event Handlers

        /// <summary>
        /// The customization hook runs last, so it sees the loaded values and can override
        /// visibility, text or state set by the earlier steps. m_oProgrammingPoints must be
        /// non-null.
        /// </summary>
        private void AddForm_Load(object sender, System.EventArgs e)
        {
            Initialize();
            LoadData();
            LoadProductCodes();

            //customize form
            CustomizeManualLineFormParameters oCustomizeParameters = new CustomizeManualLineFormParameters();
            oCustomizeParameters.User = m_oUser;

            Dictionary<string, Control> AllControl = new Dictionary<string, Control>();
            BuildControls(AllControl, this);
            oCustomizeParameters.Fields = AllControl;
            m_oProgrammingPoints.CustomizeManualLineForm(oCustomizeParameters);

        }
        /// <summary>
        /// Walks the control tree depth-first, starting with the form itself, and keys each control
        /// by its Name. When two controls share a name, the first one reached is kept.
        /// </summary>
        private void BuildControls(Dictionary<string, Control> AllControl, Control control)
        {
            //Parent control
            if (!AllControl.ContainsKey(control.Name))
                AllControl.Add(control.Name, control);


            if (control.HasChildren)
            {
                //Child control
                foreach (Control childControl in control.Controls)
                {
                    BuildControls(AllControl, childControl);
                }
            }
        }

        /// <summary>
        /// Parses with the Currency style in the current culture, so "$1,234.5" becomes 1234.5 and
        /// is shown again as "$1,234.50". On failure the field keeps its previous value and the box
        /// is reset to it, because TryParse writes only to the local variable.
        /// </summary>
        private void txtDealerPrice_Validated(object sender, System.EventArgs e)
        {
            double oCurrentVal = m_dDealerPrice;
            if (double.TryParse(txtDealerPrice.Text, System.Globalization.NumberStyles.Currency, null, out oCurrentVal))
            {
                m_dDealerPrice = oCurrentVal;
            }

            txtDealerPrice.Text = m_dDealerPrice.ToString("C");
        }

        /// <summary>
        /// Follows the same parse-or-restore pattern as the dealer price, for the list price that
        /// SaveData uses only when the list price is shown.
        /// </summary>
        private void txtListPrice_Validated(object sender, System.EventArgs e)
        {
            //Get the Line item list price
            double oCurrentVal = m_dListPrice;
            if (double.TryParse(txtListPrice.Text, System.Globalization.NumberStyles.Currency, null, out oCurrentVal))
            {
                m_dListPrice = oCurrentVal;
            }
            txtListPrice.Text = m_dListPrice.ToString("C");
        }

        /// <summary>
        /// Follows the same pattern for the customer price, which SaveData writes as both customer
        /// list price and customer price.
        /// </summary>
        private void txtCustomerPrice_Validated(object sender, System.EventArgs e)
        {
            //Get the Line item custom price
            double oCurrentVal = m_dCustomerPrice;
            if (double.TryParse(txtCustomerPrice.Text, System.Globalization.NumberStyles.Currency, null, out oCurrentVal))
            {
                m_dCustomerPrice = oCurrentVal;
            }
            txtCustomerPrice.Text = m_dCustomerPrice.ToString("C");
        }

        /// <summary>
        /// Fills the description from the chosen code and clears it when nothing is selected or the
        /// item cannot be cast.
        /// </summary>
        private void cboPartNumber_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (cboPartNumber.SelectedItem != null)
                {
                    ManualLineProductCode oProdCode = (ManualLineProductCode)cboPartNumber.SelectedItem;

                    if (oProdCode != null)
                    {
                        txtDescription.Text = oProdCode.Description;
                    }
                }
                else
                {
                    txtDescription.Text = "";
                }
            }
            catch
            {
                txtDescription.Text = "";
            }

        }

        /// <summary>
        /// Mirrors butOK_Click: it hides the form without saving, so the master stays as it was.
        /// </summary>
        private void butCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            this.Hide();
        }

        /// <summary>
        /// The comments box is editable only for a special-order unit. Setting Checked in the
        /// constructor or in LoadData also triggers this handler.
        /// </summary>
        private void chkSpecialOrderUnit_CheckedChanged(object sender, EventArgs e)
        {
            this.txtSpecialOrderDesc.Enabled = this.chkSpecialOrderUnit.Checked;
        }
    }
}
