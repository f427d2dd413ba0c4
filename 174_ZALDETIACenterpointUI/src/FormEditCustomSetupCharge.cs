/*
 * Shows a CustomSetupCharge in a modal dialog, with text boxes, a charge-type list and check
 * boxes, and writes the edits back to that same object only when OK passes validation. The
 * constructor fills the charge-type list before LoadCustomSetupCharge selects the object's current
 * type. Prices are shown in currency format and parsed back after any "$" is removed. Cancel
 * closes without calling SaveCustomSetupCharge, so the object is left as it was. Callers read the
 * result through the CustomSetupCharge property, which returns the instance passed in.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// Dialog for adding or editing a custom setup charge.
	/// </summary>
	public class FormEditCustomSetupCharge : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		// The name of the CHM file that will display when the user presses F1.
		private const string HELP_FILE_NAME = "CenterPoint.chm";

		// The name of the topic as it appears in the table of contents.
		// First in the path is the book, followed by the sub-folder,
		// and then the HTML page. Each item is separated by a "/" character.
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Edit_Custom_Setup_Charge_Form.htm";

		/// <summary>
		/// The object being edited. Loading and saving both use it and it is never replaced, so
		/// saved edits land on the caller's own instance.
		/// </summary>
		private ZALDETIA.CommonLibrary.CustomSetupCharge m_oCustomSetupCharge;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel pnlData;
		private System.Windows.Forms.TextBox txtDealerPrice;
		private System.Windows.Forms.TextBox txtListPrice;
		private System.Windows.Forms.Label lblListPrice;
		private System.Windows.Forms.Label lblDealerPrice;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.Label lblName;
		private System.Windows.Forms.TextBox txtDescription;
		private System.Windows.Forms.TextBox txtName;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.CheckBox chkActive;
		private System.Windows.Forms.Label lblChargeType;
		private System.Windows.Forms.ComboBox cboChargeType;
		private System.Windows.Forms.CheckBox chkDealerTaxable;

		public FormEditCustomSetupCharge(System.Drawing.Icon icon, ZALDETIA.CommonLibrary.CustomSetupCharge customSetupCharge)
		{
			Icon = icon;
			m_oCustomSetupCharge = customSetupCharge;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// F1 or the title-bar help button opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
			hpHelpProvider = new System.Windows.Forms.HelpProvider();

			//
			// Help Provider Initialize
			//
			this.HelpButton = true;

			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			// An empty name is taken to mean a new charge. The title changes only if the resource
			// text contains "Edit ".
			if (m_oCustomSetupCharge.Name.Length == 0)
			{
				this.Text = this.Text.Replace("Edit ", "Add ");
			}

			// The list must be filled first, because LoadCustomSetupCharge sets SelectedItem and
			// that can only select an item already in the list.
			LoadChargeTypes();
			LoadCustomSetupCharge();
		}

		private void LoadChargeTypes()
		{
			cboChargeType.BeginUpdate();
			cboChargeType.Items.Clear();
			// The items are the enum values themselves, not strings, so SaveCustomSetupCharge can
			// cast SelectedItem straight back to the enum.
			foreach (CustomSetupChargeType chargeType in Enum.GetValues(typeof(CustomSetupChargeType)))
			{
				cboChargeType.Items.Add(chargeType);
			}
			cboChargeType.EndUpdate();
		}

		private void btnOk_Click(object sender, System.EventArgs e)
		{
			// On failure DialogResult stays unset and the dialog remains open. ValidateData has
			// already shown a message and focused the bad field.
			if (ValidateData() == true)
			{
				SaveCustomSetupCharge();
				DialogResult = DialogResult.OK;
			}
		}

		public ZALDETIA.CommonLibrary.CustomSetupCharge CustomSetupCharge
		{
			get { return m_oCustomSetupCharge; }
		}

		private bool ValidateData()
		{
			// A name made only of spaces counts as empty.
			if (txtName.Text.Trim().Length == 0)
			{
				ZALDETIABox.Show(CenterpointUIResources.Strings.NameIsRequired, this.Text);
				txtName.Focus();
				return false;
			}

			try
			{
				// Parsed only as a check; the value is thrown away. NumberStyles.Any reads the
				// currency text that LoadCustomSetupCharge writes, so "$1,234.50" gives 1234.5 and
				// "($12.00)" gives -12.
				double dblValue = double.Parse(txtListPrice.Text.Trim().Replace("$", string.Empty), NumberStyles.Any);
			}
			catch
			{
				ZALDETIABox.Show(CenterpointUIResources.Strings.ListPriceIsNotAValidAmount, this.Text);
				txtListPrice.Focus();
				txtListPrice.SelectAll();
				return false;
			}
			try
			{
				double dblValue = double.Parse(txtDealerPrice.Text.Trim().Replace("$", string.Empty), NumberStyles.Any);
			}
			catch
			{
				ZALDETIABox.Show(CenterpointUIResources.Strings.DealerPriceIsNotAValidAmount, this.Text);
				txtDealerPrice.Focus();
				txtDealerPrice.SelectAll();
				return false;
			}
			return true;
		}

		private void SaveCustomSetupCharge()
		{
				m_oCustomSetupCharge.Name = txtName.Text.Trim();
				m_oCustomSetupCharge.Description = txtDescription.Text.Trim();
				// Uses the same parse as ValidateData. The two must stay identical, or this line
				// could throw after validation has passed.
				m_oCustomSetupCharge.ListPrice = double.Parse(txtListPrice.Text.Trim().Replace("$", string.Empty), NumberStyles.Any);
				m_oCustomSetupCharge.DealerPrice = double.Parse(txtDealerPrice.Text.Trim().Replace("$", string.Empty), NumberStyles.Any);
				// Unboxing needs an item to be selected. LoadCustomSetupCharge selects the
				// object's own type when the dialog opens.
				m_oCustomSetupCharge.CustomSetupChargeType = (CustomSetupChargeType)cboChargeType.SelectedItem;
				m_oCustomSetupCharge.Active = chkActive.Checked;
				// A checked box converts to 1 and an unchecked box to 0, and that number is cast
				// to TaxCalculationTypes. On load, only the value Yes ticks the box.
				m_oCustomSetupCharge.DealerTaxable = (ZALDETIA.CommonLibrary.TaxCalculationTypes)Convert.ToInt32(chkDealerTaxable.Checked);
		}

		private void LoadCustomSetupCharge()
		{
			txtName.Text = m_oCustomSetupCharge.Name;
			txtDescription.Text = m_oCustomSetupCharge.Description;
			// The "c" format uses the current culture, so 12.5 shows as "$12.50" under en-US.
			txtListPrice.Text = m_oCustomSetupCharge.ListPrice.ToString("c");
			txtDealerPrice.Text = m_oCustomSetupCharge.DealerPrice.ToString("c");
			cboChargeType.SelectedItem = m_oCustomSetupCharge.CustomSetupChargeType;
			chkActive.Checked = m_oCustomSetupCharge.Active;
			chkDealerTaxable.Checked = (m_oCustomSetupCharge.DealerTaxable == ZALDETIA.CommonLibrary.TaxCalculationTypes.Yes ? true : false);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on an explicit Dispose, not when run from a
			// finalizer.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditCustomSetupCharge));
			this.pnlData = new System.Windows.Forms.Panel();
			this.chkDealerTaxable = new System.Windows.Forms.CheckBox();
			this.chkActive = new System.Windows.Forms.CheckBox();
			this.lblChargeType = new System.Windows.Forms.Label();
			this.cboChargeType = new System.Windows.Forms.ComboBox();
			this.txtDealerPrice = new System.Windows.Forms.TextBox();
			this.txtListPrice = new System.Windows.Forms.TextBox();
			this.lblListPrice = new System.Windows.Forms.Label();
			this.lblDealerPrice = new System.Windows.Forms.Label();
			this.lblDescription = new System.Windows.Forms.Label();
			this.lblName = new System.Windows.Forms.Label();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.txtName = new System.Windows.Forms.TextBox();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnOk = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.pnlData.SuspendLayout();
			this.pnlButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlData
			// 
			this.pnlData.Controls.Add(this.chkDealerTaxable);
			this.pnlData.Controls.Add(this.chkActive);
			this.pnlData.Controls.Add(this.lblChargeType);
			this.pnlData.Controls.Add(this.cboChargeType);
			this.pnlData.Controls.Add(this.txtDealerPrice);
			this.pnlData.Controls.Add(this.txtListPrice);
			this.pnlData.Controls.Add(this.lblListPrice);
			this.pnlData.Controls.Add(this.lblDealerPrice);
			this.pnlData.Controls.Add(this.lblDescription);
			this.pnlData.Controls.Add(this.lblName);
			this.pnlData.Controls.Add(this.txtDescription);
			this.pnlData.Controls.Add(this.txtName);
			resources.ApplyResources(this.pnlData, "pnlData");
			this.pnlData.Name = "pnlData";
			// 
			// chkDealerTaxable
			// 
			resources.ApplyResources(this.chkDealerTaxable, "chkDealerTaxable");
			this.chkDealerTaxable.Checked = true;
			this.chkDealerTaxable.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkDealerTaxable.Name = "chkDealerTaxable";
			this.chkDealerTaxable.UseVisualStyleBackColor = true;
			// 
			// chkActive
			// 
			resources.ApplyResources(this.chkActive, "chkActive");
			this.chkActive.Name = "chkActive";
			this.chkActive.UseVisualStyleBackColor = true;
			// 
			// lblChargeType
			// 
			resources.ApplyResources(this.lblChargeType, "lblChargeType");
			this.lblChargeType.Name = "lblChargeType";
			// 
			// cboChargeType
			// 
			this.cboChargeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboChargeType.FormattingEnabled = true;
			resources.ApplyResources(this.cboChargeType, "cboChargeType");
			this.cboChargeType.Name = "cboChargeType";
			// 
			// txtDealerPrice
			// 
			resources.ApplyResources(this.txtDealerPrice, "txtDealerPrice");
			this.txtDealerPrice.Name = "txtDealerPrice";
			// 
			// txtListPrice
			// 
			resources.ApplyResources(this.txtListPrice, "txtListPrice");
			this.txtListPrice.Name = "txtListPrice";
			// 
			// lblListPrice
			// 
			resources.ApplyResources(this.lblListPrice, "lblListPrice");
			this.lblListPrice.Name = "lblListPrice";
			// 
			// lblDealerPrice
			// 
			resources.ApplyResources(this.lblDealerPrice, "lblDealerPrice");
			this.lblDealerPrice.Name = "lblDealerPrice";
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, "lblDescription");
			this.lblDescription.Name = "lblDescription";
			// 
			// lblName
			// 
			resources.ApplyResources(this.lblName, "lblName");
			this.lblName.Name = "lblName";
			// 
			// txtDescription
			// 
			resources.ApplyResources(this.txtDescription, "txtDescription");
			this.txtDescription.Name = "txtDescription";
			// 
			// txtName
			// 
			resources.ApplyResources(this.txtName, "txtName");
			this.txtName.Name = "txtName";
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnOk);
			this.pnlButtons.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnOk
			// 
			resources.ApplyResources(this.btnOk, "btnOk");
			this.btnOk.Name = "btnOk";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// FormEditCustomSetupCharge
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.pnlButtons);
			this.Controls.Add(this.pnlData);
			this.Name = "FormEditCustomSetupCharge";
			this.pnlData.ResumeLayout(false);
			this.pnlData.PerformLayout();
			this.pnlButtons.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
