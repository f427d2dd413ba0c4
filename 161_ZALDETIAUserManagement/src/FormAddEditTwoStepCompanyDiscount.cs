/*
 * A modal dialog that picks one client discount and a percentage for a two-step company, then
 * returns the result as a new TwoStepCompanyDiscount. In add mode the combo lists every client
 * discount not already in use. In edit mode it lists only the current discount and is disabled.
 * Accept validates the input, builds the object read through Discount, and closes with OK. Cancel
 * closes with Cancel and leaves Discount null.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

#endregion

namespace ZALDETIA.UserManagement
{
    public class FormAddEditTwoStepCompanyDiscount : Form
    {
        /// <summary>
        /// Null until Accept passes validation. The caller should read Discount only after an OK
        /// result.
        /// </summary>
        private TwoStepCompanyDiscount m_oDiscount;

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Give_Discounts_to_Two-step_Dealers.htm";

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label lblDiscountName;
        private System.Windows.Forms.ComboBox cboDiscountName;
        private System.Windows.Forms.Label lblDiscountPercentage;
        private System.Windows.Forms.TextBox txtDiscountPercentage;

        public FormAddEditTwoStepCompanyDiscount(bool addingDiscount, TwoStepCompanyDiscount twoStepCompanyDiscount, DiscountInfoList allClientDiscounts, DiscountInfoList usedClientDiscounts, Icon icon)
        {
            this.InitializeComponent();
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormAddEditTwoStepCompanyDiscount.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            this.cboDiscountName.DisplayMember = "Name";
            HashSet<DiscountInfo> availableClientDiscounts = new HashSet<DiscountInfo>();
            // ExceptWith drops used entries by DiscountInfo's Equals and GetHashCode, so used
            // discounts must compare equal to the entries in the full list to be removed.
            if (addingDiscount)
            {
                this.Text = UserManagementResources.Strings.AddDiscount;
                availableClientDiscounts = new HashSet<DiscountInfo>((DiscountInfo[]) allClientDiscounts.ToArray(typeof(DiscountInfo)));
                availableClientDiscounts.ExceptWith((DiscountInfo[]) usedClientDiscounts.ToArray(typeof(DiscountInfo)));
            }
            else
            {
                this.Text = UserManagementResources.Strings.EditDiscount;
                // Keeps only the first discount whose ID matches. If none matches, the combo stays
                // empty and Accept reports that a discount must be selected.
                foreach (DiscountInfo discount in allClientDiscounts)
                {
                    if (discount.ID == twoStepCompanyDiscount.DiscountID)
                    {
                        availableClientDiscounts.Add(discount);
                        break;
                    }
                }
                this.cboDiscountName.Enabled = false;
            }
            this.PopulateForm(twoStepCompanyDiscount, availableClientDiscounts);
        }

        private void PopulateForm(TwoStepCompanyDiscount twoStepCompanyDiscount, HashSet<DiscountInfo> availableClientDiscounts)
        {
            // HashSet order is not defined, so the combo order can differ from the source list.
            // Nothing is selected unless an item's ID equals the current DiscountID.
            foreach (DiscountInfo discount in availableClientDiscounts)
            {
                this.cboDiscountName.Items.Add(discount);
                if (discount.ID == twoStepCompanyDiscount.DiscountID)
                    this.cboDiscountName.SelectedItem = discount;
            }
            // The format drops trailing zeros and rounds to two places. For example, 10 shows "10"
            // and 7.126 shows "7.13".
            this.txtDiscountPercentage.Text = string.Format("{0:0.##}", twoStepCompanyDiscount.DiscountPercentage);
        }

        /// <summary>
        /// Reports only the first problem. Any percentage of zero or more is accepted, with no
        /// upper limit, so 150 passes.
        /// </summary>
        private bool DataIsValid()
        {
            bool isValid = true;
            decimal discountPercentage = new decimal();
            if (this.cboDiscountName.SelectedItem == null)
            {
                MessageBox.Show(UserManagementResources.Strings.ADiscountMustBeSelected, this.Text, MessageBoxButtons.OK);
                isValid = false;
            }
            else if (!decimal.TryParse(this.txtDiscountPercentage.Text.Trim(), out discountPercentage) || discountPercentage < 0M)
            {
                MessageBox.Show(UserManagementResources.Strings.TheDiscountPercentageMustBeGreaterThanOrEqualToZero, this.Text, MessageBoxButtons.OK);
                isValid = false;
            }

            return isValid;
        }

        public TwoStepCompanyDiscount Discount
        {
            get { return this.m_oDiscount; }
        }

        /// <summary>
        /// btnAccept has no DialogResult of its own, so invalid input leaves the form open.
        /// Convert.ToDecimal reads the same trimmed text that DataIsValid already parsed, and
        /// WasAltered marks the result as changed.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (this.DataIsValid())
            {
                DiscountInfo discount = (DiscountInfo) this.cboDiscountName.SelectedItem;
                this.m_oDiscount = new TwoStepCompanyDiscount();
                this.m_oDiscount.DiscountID = discount.ID;
                this.m_oDiscount.DiscountName = discount.Name;
                this.m_oDiscount.DiscountPercentage = Convert.ToDecimal(this.txtDiscountPercentage.Text.Trim());
                this.m_oDiscount.WasAltered = true;
                this.DialogResult = DialogResult.OK;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditTwoStepCompanyDiscount));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblDiscountName = new System.Windows.Forms.Label();
            this.cboDiscountName = new System.Windows.Forms.ComboBox();
            this.lblDiscountPercentage = new System.Windows.Forms.Label();
            this.txtDiscountPercentage = new System.Windows.Forms.TextBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            //
            // panel1
            //
            this.panel1.Controls.Add(this.btnAccept);
            this.panel1.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            //
            // btnAccept
            //
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            //
            // btnCancel
            //
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            // lblDiscountName
            //
            resources.ApplyResources(this.lblDiscountName, "lblDiscountName");
            this.lblDiscountName.Name = "lblDiscountName";
            //
            // cboDiscountName
            //
            this.cboDiscountName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDiscountName.FormattingEnabled = true;
            resources.ApplyResources(this.cboDiscountName, "cboDiscountName");
            this.cboDiscountName.Name = "cboDiscountName";
            //
            // lblDiscountPercentage
            //
            resources.ApplyResources(this.lblDiscountPercentage, "lblDiscountPercentage");
            this.lblDiscountPercentage.Name = "lblDiscountPercentage";
            //
            // txtDiscountPercentage
            //
            resources.ApplyResources(this.txtDiscountPercentage, "txtDiscountPercentage");
            this.txtDiscountPercentage.Name = "txtDiscountPercentage";
            //
            // FormAddEditTwoStepCompanyDiscount
            //
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.txtDiscountPercentage);
            this.Controls.Add(this.lblDiscountPercentage);
            this.Controls.Add(this.cboDiscountName);
            this.Controls.Add(this.lblDiscountName);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditTwoStepCompanyDiscount";
            this.ShowInTaskbar = false;
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
