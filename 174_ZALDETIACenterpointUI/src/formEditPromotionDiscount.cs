/*
 * Modal dialog that lets the user pick one discount and enter its percentage. The constructor
 * fills the percentage box and calls LoadDiscounts. That method lists every discount except those
 * the supplied delegate reports as in use, keeps the one being edited when not adding, and
 * preselects it. OK closes with DialogResult.OK only after ValidData confirms a selection and a
 * parsable number; callers then read SelectedDiscount, SelectedDiscountName and
 * DiscountPercentage.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.CenterpointUI
{
    public class formEditPromotionDiscount : Form
    {
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Edit_Discounts.htm";

        /// <summary>
        /// True when adding; false when editing the discount m_gDiscountID.
        /// </summary>
        private bool m_AddNew;
        private Guid m_gDiscountID;
        private DiscountsList m_oAllDiscounts;
        private GetExistingDiscounts m_oDisallowedDiscounts;

        private System.ComponentModel.IContainer components = null;
        private Button butCancel;
        private Button butOK;
        private TextBox txtPctDiscount;
        private Label label2;
        private ErrorProvider errorProvider;
        private Label label3;
        private Label label1;
        private ComboBox drpDiscountName;

        /// <summary>
        /// Returns the IDs of discounts that must not be offered; LoadDiscounts invokes it once per
        /// discount in the full list.
        /// </summary>
        public delegate System.Collections.Generic.IEnumerable<Guid> GetExistingDiscounts();

        /// <summary>
        /// Throws when nothing is selected; read it only after the dialog returns OK, since
        /// ValidData then guarantees a selection.
        /// </summary>
        public Guid SelectedDiscount
        {
            get { return ((Discount)drpDiscountName.SelectedItem).ID; }
        }

        public string SelectedDiscountName
        {
            get { return ((Discount)drpDiscountName.SelectedItem).Name; }
        }

        /// <summary>
        /// Parses the text again in the current culture; this succeeds after OK because ValidData
        /// already parsed the same text.
        /// </summary>
        public float DiscountPercentage
        {
            get { return float.Parse(txtPctDiscount.Text); }
        }

        public formEditPromotionDiscount(System.Drawing.Icon icon, DiscountsList AllDiscounts, bool AddNew,
                                         Guid DiscountID, float Discount, GetExistingDiscounts DisallowedDiscounts)
        {
            InitializeComponent();
			
			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;
            m_AddNew = AddNew;
            m_gDiscountID = DiscountID;
            // Convert.ToString uses the current culture, the same culture float.Parse uses when
            // the value is read back.
            txtPctDiscount.Text = Convert.ToString(Discount);
            m_oAllDiscounts = AllDiscounts;
            m_oDisallowedDiscounts = DisallowedDiscounts;

            LoadDiscounts();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formEditPromotionDiscount));
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.txtPctDiscount = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.label3 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.drpDiscountName = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // txtPctDiscount
            // 
            resources.ApplyResources(this.txtPctDiscount, "txtPctDiscount");
            this.txtPctDiscount.Name = "txtPctDiscount";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // drpDiscountName
            // 
            this.drpDiscountName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.drpDiscountName, "drpDiscountName");
            this.drpDiscountName.Name = "drpDiscountName";
            // 
            // formEditPromotionDiscount
            // 
            this.AcceptButton = this.butOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.txtPctDiscount);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.drpDiscountName);
            this.Controls.Add(this.butCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formEditPromotionDiscount";
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void butOK_Click(object sender, EventArgs e)
        {
            if (ValidData())
                DialogResult = DialogResult.OK;
            else
                MessageBox.Show(CenterpointUIResources.Strings.YouMustSelectADiscountAndEnterANumberForThePercentDiscount);
        }

        private void LoadDiscounts()
        {
            foreach (Discounts disc in m_oAllDiscounts)
            {
              // If this record is disallowed, skip it 
              bool AllowDiscount = true;
              foreach (Guid gGuid in m_oDisallowedDiscounts())
              {
                  // When adding, any in-use ID removes the discount; when editing, the discount
                  // being edited stays listed so it can be reselected.
                  if (m_AddNew)
                  {
                      if (gGuid == disc.DiscountID)
                      {
                          AllowDiscount = false;
                          break;
                      }
                  }
                  else
                  {
                      if ((gGuid == disc.DiscountID) && (gGuid != m_gDiscountID))
                      {
                          AllowDiscount = false;
                          break;
                      }
                  }
              }
              if (AllowDiscount == true)
              {
                  Discount oDiscount = new Discount();
                  oDiscount.ID = disc.DiscountID;
                  oDiscount.Name = disc.DiscountName;
                  drpDiscountName.Items.Add(oDiscount);
              }
            }

            // Preselect the edited discount; if it was not listed, the combo stays unselected and
            // OK will fail validation.
            if (!m_AddNew)
            {
                foreach (Discount tmpDiscount in drpDiscountName.Items)
                {
                    if (tmpDiscount.ID == m_gDiscountID)
                    {
                        drpDiscountName.SelectedItem = tmpDiscount;
                    }
                }    
            }
        }

        /// <summary>
        /// No range check is made: any text float.Parse accepts, such as -5 or 250, passes.
        /// </summary>
        private bool ValidData()
        {
            bool success = true;

            try
            {
                float.Parse(txtPctDiscount.Text);
            }
            catch
            {
                success = false;
            }

            if (drpDiscountName.SelectedItem == null)
                success = false;

            return success;
        }

        /// <summary>
        /// Combo box item; ToString returns Name so the drop-down shows the name while the ID is
        /// kept alongside it.
        /// </summary>
        private class Discount
        {
            public Guid ID;
            public string Name;

            public override string ToString()
            {
                return Name;
            }
        }

    }
}
