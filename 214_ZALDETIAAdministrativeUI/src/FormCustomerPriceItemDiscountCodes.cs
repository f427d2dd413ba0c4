/*
 * A modal dialog that lets the user pick discount or markup codes and give them all one shared
 * value. Callers call InitializeForAdd or InitializeForEdit before showing it. Both store the mode
 * flags, retitle the form through SetLabels and fill the list box. On accept, btnAccept_Click
 * parses and validates the value, writes it into the Percent of each chosen code and closes with
 * OK. ChosenCodes then returns that list, which stays null after an add that was not accepted.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;


namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Form that lists available discount codes so the user can pick which ones to use for
	///		a grouping.
	/// </summary>
	public class FormCustomerPriceItemDiscountCodes : Form
	{
		//--------------------------------------------------------------------------------
		#region Fields

		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		private bool m_bMarkup;
		private bool m_bPercentage;
		private bool m_bEdit;
		private CustomerPriceItem.Types m_eType;
		/// <summary>
		/// Public so a caller can change it before InitializeForAdd; left unset it is 0 and
		/// prefills the text box as "0".
		/// </summary>
		public double AMOUNT_DEFAULT;
		/// <summary>
		/// Formatted with "#.0" in InitializeForAdd, so the default 1.0 shows as "1.0".
		/// </summary>
		public double MULTIPLIER_DEFAULT = 1.0;
		/// <summary>
		/// In edit mode this is the caller's own list, so accepting changes the caller's
		/// DiscountCode objects directly.
		/// </summary>
		private DiscountCodeList m_oChosenCodes = new DiscountCodeList();

		#endregion

		//--------------------------------------------------------------------------------
		#region Methods (member)

		public FormCustomerPriceItemDiscountCodes()
		{
			InitializeComponent();

			// Wires F1 and the title-bar help button to the fixed topic in the help file.
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
		}

        /// <summary>
        /// Lists every code in allCodes whose ID matches no code in unavailableCodes, so the same
        /// code cannot be added twice to a grouping.
        /// </summary>
        public void InitializeForAdd(DiscountCodeList allCodes, DiscountCodeList unavailableCodes,
				CustomerPriceItem.Types type, bool markup,
				bool percentage)
		{
			m_bEdit = false;
			m_bMarkup = markup;
			m_bPercentage = percentage;
			m_eType = type;
			// Cleared so that ChosenCodes yields null unless btnAccept_Click builds a new list.
			m_oChosenCodes = null;

			SetLabels();

			lstCodes.BeginUpdate();
			lstCodes.Items.Clear();
			lstCodes.SelectionMode = SelectionMode.MultiExtended;
            foreach (DiscountCode code in allCodes)
			{
				// Check if this code has already been used
				bool bAvailable = true;
				foreach (DiscountCode unavailableCode in unavailableCodes)
				{
					if (code.ID == unavailableCode.ID)
					{
						bAvailable = false;
						break;
					}
				}

				if (bAvailable)
				{
					lstCodes.Items.Add(code);
				}
			}
			lstCodes.EndUpdate();

			// Markup-code types start from the multiplier default; every other type starts from
			// the amount default.
			if (type == CustomerPriceItem.Types.PRODUCT_TYPES_MARKUP_CODE)
			{
				txtPercent.Text = MULTIPLIER_DEFAULT.ToString("#.0", System.Globalization.CultureInfo.InvariantCulture);
			}
			else
			{
				txtPercent.Text = AMOUNT_DEFAULT.ToString(System.Globalization.CultureInfo.InvariantCulture);
			}
		}

		/// <summary>
		/// Shows exactly the given codes with selection disabled, so the user can change only the
		/// shared value, not the set of codes.
		/// </summary>
		public void InitializeForEdit(DiscountCodeList selectedCodes,
				CustomerPriceItem.Types type, bool markup,
				bool percentage)
		{
			m_bEdit = true;
			m_bMarkup = markup;
			m_bPercentage = percentage;
			m_eType = type;
			m_oChosenCodes = selectedCodes;

			SetLabels();

			lstCodes.BeginUpdate();
			lstCodes.Items.Clear();
			lstCodes.SelectionMode = SelectionMode.None;
            foreach (DiscountCode code in selectedCodes)
			{
				lstCodes.Items.Add(code);
			}
			lstCodes.EndUpdate();

			// Check the Percent for each code.  If they are all equal, display
			//	that percent.  Otherwise, blank.
			if (selectedCodes.Count != 0)
			{
				bool bAllSame = true;
				double dCompare = selectedCodes[0].Percent;
				// Codes within 0.0001 of the first count as equal: 1.5 and 1.50005 match, 1.5 and
				// 1.6 do not.
				for (int i = 1; i < selectedCodes.Count; i ++)
				{
					if (Math.Abs(dCompare - selectedCodes[i].Percent) > 0.0001)
					{
						bAllSame = false;
					}
				}

				if (bAllSame)
				{
					txtPercent.Text = dCompare.ToString(System.Globalization.CultureInfo.InvariantCulture);
				}
			}
		}

		public DiscountCodeList ChosenCodes
		{
			get { return m_oChosenCodes; }
		}

		private void btnAccept_Click(object sender, System.EventArgs e)
		{
			// Placeholder value; it is replaced on a successful parse, and every failed parse
			// returns before it is used.
			double dPercent = -1;
			try 
			{
				// Invariant culture keeps "." as the decimal point in every locale; an empty box
				// throws FormatException.
				dPercent = Convert.ToDouble(txtPercent.Text, System.Globalization.CultureInfo.InvariantCulture);
			}
			catch (FormatException)
			{
				// The field label, stripped of its colon, names the field in the error message.
				MessageBox.Show(string.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.PleaseEnterAValidNumberForField, lblPercent.Text.Replace(":","")), Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			catch (OverflowException)
			{
				MessageBox.Show(string.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.TheValueForTheFieldWasTooLarge, lblPercent.Text.Replace(":", "")), Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// Zero is accepted; only negative values are rejected.
			if (dPercent < 0)
			{
				MessageBox.Show(string.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.TheFieldCannotBeNegative, lblPercent.Text.Replace(":", "")), Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// If adding, build up the list to send back.
			// If editing, the total list was already sent in
			if (!m_bEdit)
			{
				// See that at least one code is selected
				if (lstCodes.SelectedIndices.Count == 0)
				{
                    MessageBox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.SelectOneOrMoreCodes, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
					return;
				}

				// Add all the codes to the list
				m_oChosenCodes = new DiscountCodeList();
				// SelectedItems follows list order, so codes are added in the order they are
				// shown.
				foreach (DiscountCode code in lstCodes.SelectedItems)
				{
					m_oChosenCodes.Add(code.Clone());
				}
			}

			// Update the percentage for each one and send them back.
			foreach (DiscountCode code in m_oChosenCodes)
			{
				code.Percent = dPercent;
			}

			// Setting DialogResult closes the modal form; each earlier return keeps it open so the
			// user can correct the input.
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Picks the form title from m_bMarkup and the field label from both flags, giving four
		/// label variants.
		/// </summary>
		private void SetLabels()
		{
			if (m_bMarkup)
			{
				this.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.AddEditMarkups;
				if (m_bPercentage)
				{
					lblPercent.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.MarkupMultiplierLabel;
				}
				else
				{
					lblPercent.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.MarkupAmountLabel;
				}
			}
			else
			{
				this.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.AddEditDiscounts;
				if (m_bPercentage)
				{
					lblPercent.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.DiscountMultiplierLabel;
				}
				else
				{
					lblPercent.Text = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.DiscountAmountLabel;
				}
			}
		}
		#endregion

		//--------------------------------------------------------------------------------
		#region Methods (all generated)

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCustomerPriceItemDiscountCodes));
            this.lblPercent = new System.Windows.Forms.Label();
            this.txtPercent = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lstCodes = new System.Windows.Forms.ListBox();
            this.SuspendLayout();
            // 
            // lblPercent
            // 
            resources.ApplyResources(this.lblPercent, "lblPercent");
            this.lblPercent.Name = "lblPercent";
            // 
            // txtPercent
            // 
            resources.ApplyResources(this.txtPercent, "txtPercent");
            this.txtPercent.Name = "txtPercent";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // lstCodes
            // 
            resources.ApplyResources(this.lstCodes, "lstCodes");
            this.lstCodes.FormattingEnabled = true;
            this.lstCodes.Name = "lstCodes";
            this.lstCodes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            // 
            // FormCustomerPriceItemDiscountCodes
            // 
            resources.ApplyResources(this, "$this");
            this.AcceptButton = this.btnAccept;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.lstCodes);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.txtPercent);
            this.Controls.Add(this.lblPercent);
            this.Name = "FormCustomerPriceItemDiscountCodes";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

        private System.ComponentModel.IContainer components;
        private Label lblPercent;
        private TextBox txtPercent;
        private Button btnCancel;
        private Button btnAccept;
        private ListBox lstCodes;
	}
}
