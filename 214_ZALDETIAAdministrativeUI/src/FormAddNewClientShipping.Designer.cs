using System;
using System.Windows.Forms;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormAddNewClientShipping
    {
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddNewClientShipping));
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.btn_Submit = new System.Windows.Forms.Button();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.btnShipMethods = new System.Windows.Forms.Button();
            this.btnShipCalendar = new System.Windows.Forms.Button();
            this.btnCopyFromBilling = new System.Windows.Forms.Button();
            this.txtMobile = new System.Windows.Forms.TextBox();
            this.lblMobile = new System.Windows.Forms.Label();
            this.chkTwoStep = new System.Windows.Forms.CheckBox();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.lblEmail = new System.Windows.Forms.Label();
            this.btnCopyAddress = new System.Windows.Forms.Button();
            this.gbxContacts = new System.Windows.Forms.GroupBox();
            this.lvContacts = new System.Windows.Forms.ListView();
            this.colContactName = new System.Windows.Forms.ColumnHeader();
            this.colContactRole = new System.Windows.Forms.ColumnHeader();
            this.btnDeleteContact = new System.Windows.Forms.Button();
            this.btnEditContact = new System.Windows.Forms.Button();
            this.btnAddContact = new System.Windows.Forms.Button();
            this.txtCountry = new System.Windows.Forms.TextBox();
            this.lblCountry = new System.Windows.Forms.Label();
            this.txtCounty = new System.Windows.Forms.TextBox();
            this.lblCounty = new System.Windows.Forms.Label();
            this.cboShippingMethod = new System.Windows.Forms.ComboBox();
            this.lblShipMethod = new System.Windows.Forms.Label();
            this.cboShipZone = new System.Windows.Forms.ComboBox();
            this.cboShipBranch = new System.Windows.Forms.ComboBox();
            this.txtDropNumber = new System.Windows.Forms.TextBox();
            this.txtRouteCode = new System.Windows.Forms.TextBox();
            this.lblShipBranch = new System.Windows.Forms.Label();
            this.lblDropNumber = new System.Windows.Forms.Label();
            this.lblRouteCode = new System.Windows.Forms.Label();
            this.txtShipLeadTime = new System.Windows.Forms.TextBox();
            this.lblLeadTime = new System.Windows.Forms.Label();
            this.lblShipZone = new System.Windows.Forms.Label();
            this.txtIntegrationID = new System.Windows.Forms.TextBox();
            this.txtFax = new System.Windows.Forms.TextBox();
            this.txtPhone = new System.Windows.Forms.TextBox();
            this.txtZip = new System.Windows.Forms.TextBox();
            this.txtState = new System.Windows.Forms.TextBox();
            this.txtCity = new System.Windows.Forms.TextBox();
            this.txtAddress3 = new System.Windows.Forms.TextBox();
            this.txtAddress2 = new System.Windows.Forms.TextBox();
            this.txtAddress1 = new System.Windows.Forms.TextBox();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblIntegrationID = new System.Windows.Forms.Label();
            this.lblFax = new System.Windows.Forms.Label();
            this.lblPhone = new System.Windows.Forms.Label();
            this.lblZip = new System.Windows.Forms.Label();
            this.lblState = new System.Windows.Forms.Label();
            this.lblCity = new System.Windows.Forms.Label();
            this.lblAddress3 = new System.Windows.Forms.Label();
            this.lblAddress2 = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.lblAddress1 = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.lblAdjustmentFactor = new System.Windows.Forms.Label();
            this.txtAdjustmentFactor = new System.Windows.Forms.TextBox();
            this.gbxDiscounts = new System.Windows.Forms.GroupBox();
            this.lvDiscounts = new System.Windows.Forms.ListView();
            this.colDiscountName = new System.Windows.Forms.ColumnHeader();
            this.colDiscountPreset = new System.Windows.Forms.ColumnHeader();
            this.colDiscountPct = new System.Windows.Forms.ColumnHeader();
            this.btnDeleteDiscount = new System.Windows.Forms.Button();
            this.btnEditDiscount = new System.Windows.Forms.Button();
            this.btnAddDiscount = new System.Windows.Forms.Button();
            this.cboTaxCode = new System.Windows.Forms.ComboBox();
            this.lblTaxCode = new System.Windows.Forms.Label();
            this.txtTax1 = new System.Windows.Forms.TextBox();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.txtTax2 = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.txtComment = new System.Windows.Forms.TextBox();
            this.tabControl.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.gbxContacts.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.gbxDiscounts.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.SuspendLayout();
            // 
            // btn_Cancel
            // 
            resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
            this.btn_Cancel.CausesValidation = false;
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // btn_Submit
            // 
            resources.ApplyResources(this.btn_Submit, "btn_Submit");
            this.btn_Submit.Name = "btn_Submit";
            this.btn_Submit.Click += new System.EventHandler(this.btn_Submit_Click);
            // 
            // tabControl
            // 
            resources.ApplyResources(this.tabControl, "tabControl");
            this.tabControl.Controls.Add(this.tabPage1);
            this.tabControl.Controls.Add(this.tabPage2);
            this.tabControl.Controls.Add(this.tabPage3);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.btnShipMethods);
            this.tabPage1.Controls.Add(this.btnShipCalendar);
            this.tabPage1.Controls.Add(this.btnCopyFromBilling);
            this.tabPage1.Controls.Add(this.txtMobile);
            this.tabPage1.Controls.Add(this.lblMobile);
            this.tabPage1.Controls.Add(this.chkTwoStep);
            this.tabPage1.Controls.Add(this.txtEmail);
            this.tabPage1.Controls.Add(this.lblEmail);
            this.tabPage1.Controls.Add(this.btnCopyAddress);
            this.tabPage1.Controls.Add(this.gbxContacts);
            this.tabPage1.Controls.Add(this.txtCountry);
            this.tabPage1.Controls.Add(this.lblCountry);
            this.tabPage1.Controls.Add(this.txtCounty);
            this.tabPage1.Controls.Add(this.lblCounty);
            this.tabPage1.Controls.Add(this.cboShippingMethod);
            this.tabPage1.Controls.Add(this.lblShipMethod);
            this.tabPage1.Controls.Add(this.cboShipZone);
            this.tabPage1.Controls.Add(this.cboShipBranch);
            this.tabPage1.Controls.Add(this.txtDropNumber);
            this.tabPage1.Controls.Add(this.txtRouteCode);
            this.tabPage1.Controls.Add(this.lblShipBranch);
            this.tabPage1.Controls.Add(this.lblDropNumber);
            this.tabPage1.Controls.Add(this.lblRouteCode);
            this.tabPage1.Controls.Add(this.txtShipLeadTime);
            this.tabPage1.Controls.Add(this.lblLeadTime);
            this.tabPage1.Controls.Add(this.lblShipZone);
            this.tabPage1.Controls.Add(this.txtIntegrationID);
            this.tabPage1.Controls.Add(this.txtFax);
            this.tabPage1.Controls.Add(this.txtPhone);
            this.tabPage1.Controls.Add(this.txtZip);
            this.tabPage1.Controls.Add(this.txtState);
            this.tabPage1.Controls.Add(this.txtCity);
            this.tabPage1.Controls.Add(this.txtAddress3);
            this.tabPage1.Controls.Add(this.txtAddress2);
            this.tabPage1.Controls.Add(this.txtAddress1);
            this.tabPage1.Controls.Add(this.txtName);
            this.tabPage1.Controls.Add(this.lblIntegrationID);
            this.tabPage1.Controls.Add(this.lblFax);
            this.tabPage1.Controls.Add(this.lblPhone);
            this.tabPage1.Controls.Add(this.lblZip);
            this.tabPage1.Controls.Add(this.lblState);
            this.tabPage1.Controls.Add(this.lblCity);
            this.tabPage1.Controls.Add(this.lblAddress3);
            this.tabPage1.Controls.Add(this.lblAddress2);
            this.tabPage1.Controls.Add(this.lblName);
            this.tabPage1.Controls.Add(this.lblAddress1);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // btnShipMethods
            // 
            resources.ApplyResources(this.btnShipMethods, "btnShipMethods");
            this.btnShipMethods.Name = "btnShipMethods";
            this.btnShipMethods.Click += new System.EventHandler(this.btnShipMethods_Click);
            // 
            // btnShipCalendar
            // 
            resources.ApplyResources(this.btnShipCalendar, "btnShipCalendar");
            this.btnShipCalendar.Name = "btnShipCalendar";
            this.btnShipCalendar.Click += new System.EventHandler(this.btnShipCalendar_Click);
            // 
            // btnCopyFromBilling
            // 
            resources.ApplyResources(this.btnCopyFromBilling, "btnCopyFromBilling");
            this.btnCopyFromBilling.Name = "btnCopyFromBilling";
            this.btnCopyFromBilling.UseVisualStyleBackColor = true;
            this.btnCopyFromBilling.Click += new System.EventHandler(this.btnCopyFromBilling_Click);
            // 
            // txtMobile
            // 
            resources.ApplyResources(this.txtMobile, "txtMobile");
            this.txtMobile.Name = "txtMobile";
            // 
            // lblMobile
            // 
            resources.ApplyResources(this.lblMobile, "lblMobile");
            this.lblMobile.Name = "lblMobile";
            // 
            // chkTwoStep
            // 
            resources.ApplyResources(this.chkTwoStep, "chkTwoStep");
            this.chkTwoStep.Name = "chkTwoStep";
            this.chkTwoStep.UseVisualStyleBackColor = true;
            // 
            // txtEmail
            // 
            resources.ApplyResources(this.txtEmail, "txtEmail");
            this.txtEmail.Name = "txtEmail";
            // 
            // lblEmail
            // 
            resources.ApplyResources(this.lblEmail, "lblEmail");
            this.lblEmail.Name = "lblEmail";
            // 
            // btnCopyAddress
            // 
            resources.ApplyResources(this.btnCopyAddress, "btnCopyAddress");
            this.btnCopyAddress.Name = "btnCopyAddress";
            this.btnCopyAddress.UseVisualStyleBackColor = true;
            this.btnCopyAddress.Click += new System.EventHandler(this.btnCopyAddress_Click);
            // 
            // gbxContacts
            // 
            this.gbxContacts.Controls.Add(this.lvContacts);
            this.gbxContacts.Controls.Add(this.btnDeleteContact);
            this.gbxContacts.Controls.Add(this.btnEditContact);
            this.gbxContacts.Controls.Add(this.btnAddContact);
            resources.ApplyResources(this.gbxContacts, "gbxContacts");
            this.gbxContacts.Name = "gbxContacts";
            this.gbxContacts.TabStop = false;
            // 
            // lvContacts
            // 
            resources.ApplyResources(this.lvContacts, "lvContacts");
            this.lvContacts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colContactName,
            this.colContactRole});
            this.lvContacts.FullRowSelect = true;
            this.lvContacts.Name = "lvContacts";
            this.lvContacts.UseCompatibleStateImageBehavior = false;
            this.lvContacts.View = System.Windows.Forms.View.Details;
            this.lvContacts.DoubleClick += new System.EventHandler(this.btnEditContact_Click);
            // 
            // colContactName
            // 
            resources.ApplyResources(this.colContactName, "colContactName");
            // 
            // colContactRole
            // 
            resources.ApplyResources(this.colContactRole, "colContactRole");
            // 
            // btnDeleteContact
            // 
            resources.ApplyResources(this.btnDeleteContact, "btnDeleteContact");
            this.btnDeleteContact.Name = "btnDeleteContact";
            this.btnDeleteContact.Click += new System.EventHandler(this.btnDeleteContact_Click);
            // 
            // btnEditContact
            // 
            resources.ApplyResources(this.btnEditContact, "btnEditContact");
            this.btnEditContact.Name = "btnEditContact";
            this.btnEditContact.Click += new System.EventHandler(this.btnEditContact_Click);
            // 
            // btnAddContact
            // 
            resources.ApplyResources(this.btnAddContact, "btnAddContact");
            this.btnAddContact.Name = "btnAddContact";
            this.btnAddContact.Click += new System.EventHandler(this.btnAddContact_Click);
            // 
            // txtCountry
            // 
            resources.ApplyResources(this.txtCountry, "txtCountry");
            this.txtCountry.Name = "txtCountry";
            // 
            // lblCountry
            // 
            resources.ApplyResources(this.lblCountry, "lblCountry");
            this.lblCountry.Name = "lblCountry";
            // 
            // txtCounty
            // 
            resources.ApplyResources(this.txtCounty, "txtCounty");
            this.txtCounty.Name = "txtCounty";
            // 
            // lblCounty
            // 
            resources.ApplyResources(this.lblCounty, "lblCounty");
            this.lblCounty.Name = "lblCounty";
            // 
            // cboShippingMethod
            // 
            this.cboShippingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboShippingMethod, "cboShippingMethod");
            this.cboShippingMethod.Name = "cboShippingMethod";
            // 
            // lblShipMethod
            // 
            resources.ApplyResources(this.lblShipMethod, "lblShipMethod");
            this.lblShipMethod.Name = "lblShipMethod";
            // 
            // cboShipZone
            // 
            this.cboShipZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboShipZone, "cboShipZone");
            this.cboShipZone.Name = "cboShipZone";
            // 
            // cboShipBranch
            // 
            this.cboShipBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboShipBranch, "cboShipBranch");
            this.cboShipBranch.Name = "cboShipBranch";
            this.cboShipBranch.SelectedIndexChanged += new System.EventHandler(this.cboShipBranch_SelectedIndexChanged);
            // 
            // txtDropNumber
            // 
            resources.ApplyResources(this.txtDropNumber, "txtDropNumber");
            this.txtDropNumber.Name = "txtDropNumber";
            // 
            // txtRouteCode
            // 
            resources.ApplyResources(this.txtRouteCode, "txtRouteCode");
            this.txtRouteCode.Name = "txtRouteCode";
            // 
            // lblShipBranch
            // 
            resources.ApplyResources(this.lblShipBranch, "lblShipBranch");
            this.lblShipBranch.Name = "lblShipBranch";
            // 
            // lblDropNumber
            // 
            resources.ApplyResources(this.lblDropNumber, "lblDropNumber");
            this.lblDropNumber.Name = "lblDropNumber";
            // 
            // lblRouteCode
            // 
            resources.ApplyResources(this.lblRouteCode, "lblRouteCode");
            this.lblRouteCode.Name = "lblRouteCode";
            // 
            // txtShipLeadTime
            // 
            resources.ApplyResources(this.txtShipLeadTime, "txtShipLeadTime");
            this.txtShipLeadTime.Name = "txtShipLeadTime";
            // 
            // lblLeadTime
            // 
            resources.ApplyResources(this.lblLeadTime, "lblLeadTime");
            this.lblLeadTime.Name = "lblLeadTime";
            // 
            // lblShipZone
            // 
            resources.ApplyResources(this.lblShipZone, "lblShipZone");
            this.lblShipZone.Name = "lblShipZone";
            // 
            // txtIntegrationID
            // 
            resources.ApplyResources(this.txtIntegrationID, "txtIntegrationID");
            this.txtIntegrationID.Name = "txtIntegrationID";
            // 
            // txtFax
            // 
            resources.ApplyResources(this.txtFax, "txtFax");
            this.txtFax.Name = "txtFax";
            // 
            // txtPhone
            // 
            resources.ApplyResources(this.txtPhone, "txtPhone");
            this.txtPhone.Name = "txtPhone";
            // 
            // txtZip
            // 
            resources.ApplyResources(this.txtZip, "txtZip");
            this.txtZip.Name = "txtZip";
            // 
            // txtState
            // 
            resources.ApplyResources(this.txtState, "txtState");
            this.txtState.Name = "txtState";
            // 
            // txtCity
            // 
            resources.ApplyResources(this.txtCity, "txtCity");
            this.txtCity.Name = "txtCity";
            // 
            // txtAddress3
            // 
            resources.ApplyResources(this.txtAddress3, "txtAddress3");
            this.txtAddress3.Name = "txtAddress3";
            // 
            // txtAddress2
            // 
            resources.ApplyResources(this.txtAddress2, "txtAddress2");
            this.txtAddress2.Name = "txtAddress2";
            // 
            // txtAddress1
            // 
            resources.ApplyResources(this.txtAddress1, "txtAddress1");
            this.txtAddress1.Name = "txtAddress1";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // lblIntegrationID
            // 
            resources.ApplyResources(this.lblIntegrationID, "lblIntegrationID");
            this.lblIntegrationID.Name = "lblIntegrationID";
            // 
            // lblFax
            // 
            resources.ApplyResources(this.lblFax, "lblFax");
            this.lblFax.Name = "lblFax";
            // 
            // lblPhone
            // 
            resources.ApplyResources(this.lblPhone, "lblPhone");
            this.lblPhone.Name = "lblPhone";
            // 
            // lblZip
            // 
            resources.ApplyResources(this.lblZip, "lblZip");
            this.lblZip.Name = "lblZip";
            // 
            // lblState
            // 
            resources.ApplyResources(this.lblState, "lblState");
            this.lblState.Name = "lblState";
            // 
            // lblCity
            // 
            resources.ApplyResources(this.lblCity, "lblCity");
            this.lblCity.Name = "lblCity";
            // 
            // lblAddress3
            // 
            resources.ApplyResources(this.lblAddress3, "lblAddress3");
            this.lblAddress3.Name = "lblAddress3";
            // 
            // lblAddress2
            // 
            resources.ApplyResources(this.lblAddress2, "lblAddress2");
            this.lblAddress2.Name = "lblAddress2";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblAddress1
            // 
            resources.ApplyResources(this.lblAddress1, "lblAddress1");
            this.lblAddress1.Name = "lblAddress1";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.lblAdjustmentFactor);
            this.tabPage2.Controls.Add(this.txtAdjustmentFactor);
            this.tabPage2.Controls.Add(this.gbxDiscounts);
            this.tabPage2.Controls.Add(this.cboTaxCode);
            this.tabPage2.Controls.Add(this.lblTaxCode);
            this.tabPage2.Controls.Add(this.txtTax1);
            this.tabPage2.Controls.Add(this.lblTax1);
            this.tabPage2.Controls.Add(this.txtTax2);
            this.tabPage2.Controls.Add(this.lblTax2);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // lblAdjustmentFactor
            // 
            resources.ApplyResources(this.lblAdjustmentFactor, "lblAdjustmentFactor");
            this.lblAdjustmentFactor.Name = "lblAdjustmentFactor";
            // 
            // txtAdjustmentFactor
            // 
            resources.ApplyResources(this.txtAdjustmentFactor, "txtAdjustmentFactor");
            this.txtAdjustmentFactor.Name = "txtAdjustmentFactor";
            this.txtAdjustmentFactor.TextChanged += new System.EventHandler(this.txtAdjFactor_TextChanged);
            this.txtAdjustmentFactor.Validating += new System.ComponentModel.CancelEventHandler(this.txtAdjFactor_Validating);
            this.txtAdjustmentFactor.Validated += new System.EventHandler(this.txtAdjFactor_Validated);
            // 
            // gbxDiscounts
            // 
            resources.ApplyResources(this.gbxDiscounts, "gbxDiscounts");
            this.gbxDiscounts.Controls.Add(this.lvDiscounts);
            this.gbxDiscounts.Controls.Add(this.btnDeleteDiscount);
            this.gbxDiscounts.Controls.Add(this.btnEditDiscount);
            this.gbxDiscounts.Controls.Add(this.btnAddDiscount);
            this.gbxDiscounts.Name = "gbxDiscounts";
            this.gbxDiscounts.TabStop = false;
            // 
            // lvDiscounts
            // 
            resources.ApplyResources(this.lvDiscounts, "lvDiscounts");
            this.lvDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colDiscountName,
            this.colDiscountPreset,
            this.colDiscountPct});
            this.lvDiscounts.FullRowSelect = true;
            this.lvDiscounts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvDiscounts.MultiSelect = false;
            this.lvDiscounts.Name = "lvDiscounts";
            this.lvDiscounts.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.lvDiscounts.UseCompatibleStateImageBehavior = false;
            this.lvDiscounts.View = System.Windows.Forms.View.Details;
            this.lvDiscounts.DoubleClick += new System.EventHandler(this.btnEditDiscount_Click);
            // 
            // colDiscountName
            // 
            resources.ApplyResources(this.colDiscountName, "colDiscountName");
            // 
            // colDiscountPreset
            // 
            resources.ApplyResources(this.colDiscountPreset, "colDiscountPreset");
            // 
            // colDiscountPct
            // 
            resources.ApplyResources(this.colDiscountPct, "colDiscountPct");
            // 
            // btnDeleteDiscount
            // 
            resources.ApplyResources(this.btnDeleteDiscount, "btnDeleteDiscount");
            this.btnDeleteDiscount.Name = "btnDeleteDiscount";
            this.btnDeleteDiscount.Click += new System.EventHandler(this.btnDeleteDiscount_Click);
            // 
            // btnEditDiscount
            // 
            resources.ApplyResources(this.btnEditDiscount, "btnEditDiscount");
            this.btnEditDiscount.Name = "btnEditDiscount";
            this.btnEditDiscount.Click += new System.EventHandler(this.btnEditDiscount_Click);
            // 
            // btnAddDiscount
            // 
            resources.ApplyResources(this.btnAddDiscount, "btnAddDiscount");
            this.btnAddDiscount.Name = "btnAddDiscount";
            this.btnAddDiscount.Click += new System.EventHandler(this.btnAddDiscount_Click);
            // 
            // cboTaxCode
            // 
            this.cboTaxCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboTaxCode, "cboTaxCode");
            this.cboTaxCode.Name = "cboTaxCode";
            this.cboTaxCode.SelectedIndexChanged += new System.EventHandler(this.cboTaxCode_SelectedIndexChanged);
            // 
            // lblTaxCode
            // 
            resources.ApplyResources(this.lblTaxCode, "lblTaxCode");
            this.lblTaxCode.Name = "lblTaxCode";
            // 
            // txtTax1
            // 
            resources.ApplyResources(this.txtTax1, "txtTax1");
            this.txtTax1.Name = "txtTax1";
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // txtTax2
            // 
            resources.ApplyResources(this.txtTax2, "txtTax2");
            this.txtTax2.Name = "txtTax2";
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.txtComment);
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // txtComment
            // 
            resources.ApplyResources(this.txtComment, "txtComment");
            this.txtComment.Name = "txtComment";
            // 
            // FormAddNewClientShipping
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.btn_Submit);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddNewClientShipping";
            this.tabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.gbxContacts.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.gbxDiscounts.ResumeLayout(false);
            this.tabPage3.ResumeLayout(false);
            this.tabPage3.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
