/*
 * A modal dialog that sets a cancel fee for a line item, either as a dollar amount or as a
 * percentage of the item's net price. Editing either text box parses it and checks it against the
 * net price. It then stores both values and rewrites the other box. A guard flag is set during
 * that rewrite so the other box's TextChanged handler does not parse the formatted text back. The
 * radio buttons choose which box can be edited, and ShowCancelFee wraps the dialog and returns the
 * chosen amount.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.QuoteManagement
{
	public class CancelFee : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Panel pnlRadioSelect;
		private System.Windows.Forms.RadioButton rbPercentage;
		private System.Windows.Forms.RadioButton rbDollor;
		private System.Windows.Forms.TextBox txtLineItemPrice;
		private System.Windows.Forms.Label lblAmount;
		private System.Windows.Forms.Label lblPercentage;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox txtAmount;
		private System.Windows.Forms.TextBox txtPercentage;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		/// <summary>
		/// Net price set once by the constructor. It is the upper bound for the amount and the base
		/// for converting between amount and percentage.
		/// </summary>
		private double m_dNetPrice = 0;
		/// <summary>
		/// Stored as a fraction from 0 to 1, so 0.25 means 25 percent. It is not stored as a value
		/// from 0 to 100.
		/// </summary>
		private double m_dPercentage = 0;
        private double m_dAmount = 0;
        /// <summary>
        /// Re-entrancy guards: each is true only while code writes formatted text into txtAmount or
        /// txtPercentage, so that box's TextChanged handler returns at once.
        /// </summary>
        private bool m_bDollarChange = false;
        private bool m_bPercentChange = false;

		public CancelFee(System.Drawing.Icon appIcon, double netPrice)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            // The help provider is set up after InitializeComponent, so the form's help button
            // opens the configured topic.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton  = true;
			this.hpHelpProvider.HelpNamespace = CancelFee.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, CancelFee.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = appIcon;
            m_dNetPrice = netPrice;
            this.txtLineItemPrice.Text = m_dNetPrice.ToString("C");
		}

		public double Percentage
		{
			get
			{
				return this.m_dPercentage;
			}
		} 

		public double Amount
		{
			get
			{
				return this.m_dAmount;
			}
		}

        /// <summary>
        /// Empty or unparsable text makes double.Parse throw. The catch block then zeroes both
        /// values, marks both boxes red and disables OK.
        /// </summary>
        private void txtAmount_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (m_bDollarChange)
                {
                    return;
                }

                string sAmount = this.txtAmount.Text;
                // Only a leading "$" is removed; any other symbol in the text goes to double.Parse
                // as typed.
                if (sAmount.StartsWith("$"))
                {
                    sAmount = sAmount.Substring(1,sAmount.Length - 1);
                }
                this.m_dAmount = double.Parse(sAmount);

                // With a net price of 200, an amount of 50 gives a percentage of 0.25. An amount
                // of 250 or -5 resets both values to 0 and disables OK.
                if ((this.m_dAmount > m_dNetPrice) || (this.m_dAmount < 0))                        
                {
                    this.m_dAmount = 0;
                    this.m_dPercentage = 0;

                    this.txtPercentage.BackColor = Color.Red;
                    this.txtAmount.BackColor = Color.Red;

                    this.btnOK.Enabled = false;
                }
                else
                {
                    this.m_dPercentage = this.m_dAmount / m_dNetPrice;

                    this.txtAmount.BackColor = SystemColors.Window;
                    this.txtPercentage.BackColor = SystemColors.Control;

                    this.btnOK.Enabled = true;
                }

                // The guard keeps txtPercentage_TextChanged from parsing this formatted text and
                // writing back into the amount.
                this.m_bPercentChange = true;
                this.txtPercentage.Text = this.m_dPercentage.ToString("P");
                this.m_bPercentChange = false;
            }
            catch
            {
                this.m_dAmount = 0;
                this.m_dPercentage = 0;

                this.txtPercentage.BackColor = Color.Red;
                this.txtAmount.BackColor = Color.Red;

                this.btnOK.Enabled = false;
            }
        }

        /// <summary>
        /// After the user leaves the box, the text is reformatted as currency. Invalid input
        /// therefore shows the reset amount of 0.
        /// </summary>
        private void txtAmount_Validated(object sender, EventArgs e)
        {
            if (!this.m_bDollarChange)
            {
                this.m_bDollarChange = true;
                this.txtAmount.Text = this.m_dAmount.ToString("C");
                this.m_bDollarChange = false;
            }
        }

        /// <summary>
        /// Both radio buttons use this handler, so one switch runs it twice: once for the button
        /// that clears and once for the one that checks. The result depends only on
        /// rbPercentage.Checked. It refreshes the box that becomes read-only from the stored
        /// values.
        /// </summary>
        private void rbDollor_CheckedChanged(object sender, EventArgs e)
        {
            if (rbPercentage.Checked)
            {
                this.txtAmount.BackColor = SystemColors.Control;
                this.txtPercentage.BackColor = SystemColors.Window;

                this.m_bPercentChange = true;
                this.txtPercentage.Text = this.m_dPercentage.ToString("P");
                this.m_bPercentChange = false;
            }
            else
            {
                this.txtAmount.BackColor = SystemColors.Window;
                this.txtPercentage.BackColor = SystemColors.Control;

                this.m_bDollarChange = true;
                this.txtAmount.Text = this.m_dAmount.ToString("C");
                this.m_bDollarChange = false;
            }

            // Only the selected box can be edited and reached with Tab; the other is read-only.
            this.txtAmount.ReadOnly = this.rbPercentage.Checked;
            this.txtAmount.TabStop = !this.rbPercentage.Checked;

            this.txtPercentage.ReadOnly = this.rbDollor.Checked;
            this.txtPercentage.TabStop = !this.rbDollor.Checked;
        }

        /// <summary>
        /// A trailing " %" or "%" is removed and the number is divided by 100. For example, "25 %"
        /// gives 0.25, and with a net price of 200 the amount becomes 50. Values above 100 or below
        /// 0 reset both values and disable OK.
        /// </summary>
        private void txtPercentage_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (m_bPercentChange)
                {
                    return;
                }

                string sPercent = this.txtPercentage.Text;
                if (sPercent.EndsWith(" %"))
                {
                    sPercent = sPercent.Substring(0, sPercent.Length - 2);
                }
                else if (sPercent.EndsWith("%"))
                {
                    sPercent = sPercent.Substring(0, sPercent.Length - 1);
                }
                this.m_dPercentage = double.Parse(sPercent) / 100;

                if ((this.m_dPercentage > 1) || (this.m_dPercentage < 0))
                {
                    this.m_dAmount = 0;
                    this.m_dPercentage = 0;

                    this.txtPercentage.BackColor = Color.Red;
                    this.txtAmount.BackColor = Color.Red;

                    this.btnOK.Enabled = false;
                }
                else
                {
                    this.m_dAmount = this.m_dNetPrice * this.m_dPercentage;

                    this.txtAmount.BackColor = SystemColors.Control;
                    this.txtPercentage.BackColor = SystemColors.Window;

                    this.btnOK.Enabled = true;
                }

                // The guard keeps txtAmount_TextChanged from parsing the currency text and
                // recomputing the percentage.
                this.m_bDollarChange = true;
                this.txtAmount.Text = this.m_dAmount.ToString("C");
                this.m_bDollarChange = false;
            }
            catch
            {
                this.m_dAmount = 0;
                this.m_dPercentage = 0;

                this.txtPercentage.BackColor = Color.Red;
                this.txtAmount.BackColor = Color.Red;

                this.btnOK.Enabled = false;
            }
        }

        /// <summary>
        /// After the user leaves the box, the text is reformatted in percent format from the stored
        /// fraction.
        /// </summary>
        private void txtPercentage_Validated(object sender, EventArgs e)
        {
            if (!this.m_bPercentChange)
            {
                this.m_bPercentChange = true;
                this.txtPercentage.Text = this.m_dPercentage.ToString("P");
                this.m_bPercentChange = false;
            }
        }

		// static helper function to launch the form and determine the cancel fee
		public static double ShowCancelFee(System.Drawing.Icon appIcon, double netPrice)
		{
			// The dialog shows the net price as currency, and the dollar box starts as the
			// editable one.
			CancelFee dlgFee = new CancelFee(appIcon, netPrice);

            // Cancel, or OK with a fee of zero, both return 0. Callers cannot tell the two cases
            // apart.
            if ((dlgFee.ShowDialog() == DialogResult.OK) && (dlgFee.Amount > 0))
			{
				return dlgFee.Amount;
			}
			return 0;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The container is released only on an explicit dispose, not during finalization.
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CancelFee));
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.pnlRadioSelect = new System.Windows.Forms.Panel();
			this.rbPercentage = new System.Windows.Forms.RadioButton();
			this.rbDollor = new System.Windows.Forms.RadioButton();
			this.txtLineItemPrice = new System.Windows.Forms.TextBox();
			this.lblAmount = new System.Windows.Forms.Label();
			this.lblPercentage = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.txtAmount = new System.Windows.Forms.TextBox();
			this.txtPercentage = new System.Windows.Forms.TextBox();
			this.pnlRadioSelect.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// pnlRadioSelect
			// 
			this.pnlRadioSelect.Controls.Add(this.rbPercentage);
			this.pnlRadioSelect.Controls.Add(this.rbDollor);
			resources.ApplyResources(this.pnlRadioSelect, "pnlRadioSelect");
			this.pnlRadioSelect.Name = "pnlRadioSelect";
			// 
			// rbPercentage
			// 
			resources.ApplyResources(this.rbPercentage, "rbPercentage");
			this.rbPercentage.Name = "rbPercentage";
			this.rbPercentage.UseVisualStyleBackColor = true;
			this.rbPercentage.CheckedChanged += new System.EventHandler(this.rbDollor_CheckedChanged);
			// 
			// rbDollor
			// 
			resources.ApplyResources(this.rbDollor, "rbDollor");
			this.rbDollor.Checked = true;
			this.rbDollor.Name = "rbDollor";
			this.rbDollor.TabStop = true;
			this.rbDollor.UseVisualStyleBackColor = true;
			this.rbDollor.CheckedChanged += new System.EventHandler(this.rbDollor_CheckedChanged);
			// 
			// txtLineItemPrice
			// 
			resources.ApplyResources(this.txtLineItemPrice, "txtLineItemPrice");
			this.txtLineItemPrice.Name = "txtLineItemPrice";
			this.txtLineItemPrice.ReadOnly = true;
			this.txtLineItemPrice.TabStop = false;
			// 
			// lblAmount
			// 
			resources.ApplyResources(this.lblAmount, "lblAmount");
			this.lblAmount.Name = "lblAmount";
			// 
			// lblPercentage
			// 
			resources.ApplyResources(this.lblPercentage, "lblPercentage");
			this.lblPercentage.Name = "lblPercentage";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// txtAmount
			// 
			resources.ApplyResources(this.txtAmount, "txtAmount");
			this.txtAmount.Name = "txtAmount";
			this.txtAmount.TextChanged += new System.EventHandler(this.txtAmount_TextChanged);
			this.txtAmount.Validated += new System.EventHandler(this.txtAmount_Validated);
			// 
			// txtPercentage
			// 
			resources.ApplyResources(this.txtPercentage, "txtPercentage");
			this.txtPercentage.Name = "txtPercentage";
			this.txtPercentage.ReadOnly = true;
			this.txtPercentage.TabStop = false;
			this.txtPercentage.TextChanged += new System.EventHandler(this.txtPercentage_TextChanged);
			this.txtPercentage.Validated += new System.EventHandler(this.txtPercentage_Validated);
			// 
			// CancelFee
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.txtPercentage);
			this.Controls.Add(this.txtAmount);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.lblPercentage);
			this.Controls.Add(this.lblAmount);
			this.Controls.Add(this.txtLineItemPrice);
			this.Controls.Add(this.pnlRadioSelect);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CancelFee";
			this.ShowInTaskbar = false;
			this.pnlRadioSelect.ResumeLayout(false);
			this.pnlRadioSelect.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
