/*
 * Shows a fixed dialog where the user picks one packaging type from the list the data-access
 * object returns, and sees that type's weight in a read-only box. The constructor sets up context
 * help and then loads the list. If the list is empty, it warns the user and sets the result to
 * Cancel. Choosing an entry copies its ID, name and weight into the form. OK checks that a choice
 * and a weight are present before setting the result to OK, after which callers read PackagingID,
 * PackagingName and Weight.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for PackagingType.
	/// </summary>
	public class PackagingType : System.Windows.Forms.Form
	{
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/Packaging_Type_Form.htm";
        private HelpProvider hpHelpProvider;

        private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject;
        private BaseDataAccess m_oDataAccess;

        /// <summary>
        /// Set as text from the selected Packaging by the selection handler, so ID 7 is stored as
        /// "7"; stays null only if nothing was ever selected.
        /// </summary>
        private string m_PackagingID;
        private string m_sPackagingName;

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtWeight;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox cbxPackagingType;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public PackagingType(ZALDETIA.ApplicationObject.clsApplicationObject ClsAppObject,BaseDataAccess dataAccess)
		{
			m_clsAppObject = ClsAppObject;
            m_oDataAccess = dataAccess;
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // F1 and the title-bar Help button open one topic of the compiled help file; the Help
            // button is only shown because the designer turns off both MaximizeBox and
            // MinimizeBox.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Runs after InitializeComponent because it fills cbxPackagingType; an empty list
            // leaves the dialog result at Cancel.
            if (!LoadPackagingType())
            {
                DialogResult = DialogResult.Cancel;
            }
        }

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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            this.cbxPackagingType = new System.Windows.Forms.ComboBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.txtWeight = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // cbxPackagingType
            // 
            this.cbxPackagingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxPackagingType.Location = new System.Drawing.Point(136, 16);
            this.cbxPackagingType.Name = "cbxPackagingType";
            this.cbxPackagingType.Size = new System.Drawing.Size(216, 21);
            this.cbxPackagingType.TabIndex = 13;
            this.cbxPackagingType.SelectedIndexChanged += new System.EventHandler(this.cbxPackagingType_SelectedIndexChanged);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(280, 72);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.TabIndex = 12;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnOK.Location = new System.Drawing.Point(192, 72);
            this.btnOK.Name = "btnOK";
            this.btnOK.TabIndex = 11;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(24, 16);
            this.label1.Name = "label1";
            this.label1.TabIndex = 10;
            this.label1.Text = "Packaging Type";
            // 
            // txtWeight
            // 
            this.txtWeight.Location = new System.Drawing.Point(136, 40);
            this.txtWeight.Name = "txtWeight";
            this.txtWeight.ReadOnly = true;
            this.txtWeight.Size = new System.Drawing.Size(216, 20);
            this.txtWeight.TabIndex = 39;
            this.txtWeight.Text = "";
            this.txtWeight.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtWeight_KeyPress);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(24, 40);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(72, 16);
            this.label4.TabIndex = 40;
            this.label4.Text = "Weight";
            // 
            // PackagingType
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(376, 118);
            this.Controls.Add(this.txtWeight);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cbxPackagingType);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PackagingType";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Packaging Type";
            this.Load += new System.EventHandler(this.PackagingType_Load);
            this.ResumeLayout(false);

        }
		#endregion

        private void PackagingType_Load(object sender, System.EventArgs e)
        {
            
        }

        #region "***** Private Methods *****"
        /// <summary>
        /// Adds the Packaging objects themselves, so the combo shows their ToString text and the
        /// selection handler can cast SelectedItem back to Packaging. Returns false, after a
        /// warning, when the data layer returns no types.
        /// </summary>
        private bool LoadPackagingType()
        {
            PackagingList packagingList = null;
            packagingList = m_oDataAccess.GetAllPackagingType();
            if (packagingList.Count == 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please set packaging type first!", "Warning");
                return false;
            }

            cbxPackagingType.BeginUpdate();
            cbxPackagingType.Items.Clear();
            foreach (Packaging packaging in packagingList)
            {                    
                cbxPackagingType.Items.Add(packaging);                    
            }
            cbxPackagingType.EndUpdate();
            if (cbxPackagingType.Items.Count > 0)
            {
                // Setting index 0 raises SelectedIndexChanged, which fills the ID, name and weight
                // at once, so OK passes validation without the user touching the combo.
                cbxPackagingType.SelectedIndex = 0;
            }
            else
            {
                cbxPackagingType.SelectedIndex = -1;
            }

            return true;
        }        

        private void cbxPackagingType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (cbxPackagingType.SelectedItem != null)
            {
                Packaging packaging = (Packaging)cbxPackagingType.SelectedItem;
                m_PackagingID = packaging.PackagingID.ToString();
                m_sPackagingName = packaging.Name;
                txtWeight.Text = packaging.Weight.ToString();
            }
        }
        #endregion

        #region "***** Form Event Handlers *****"
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (VerifyInput() == true)
            {
                DialogResult = DialogResult.OK;
            }
        }
        #endregion

        #region "***** Public Properties *****"
        public string PackagingID
        {
            get { return m_PackagingID; }
            set { m_PackagingID = value; }
        }

        public string PackagingName
        {
            get { return m_sPackagingName; }
            set { m_sPackagingName = value; }
        }

        public double Weight
        {
            get { return Convert.ToDouble(txtWeight.Text); }
        }
        #endregion

        #region "Private functions and event"
        /// <summary>
        /// Both checks always run, so the user may see two warnings one after another; any
        /// exception inside them shows the generic message and counts as invalid.
        /// </summary>
        private bool VerifyInput()
        {
            bool bValidData = true;
            try
            {     
                if (cbxPackagingType.SelectedIndex == -1)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please enter a valid value to continue!", "Warning");
                    bValidData = false;
                }
                if (txtWeight.Text.Length == 0)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show("Weight is required!", "Warning");
                    bValidData = false;
                }
            }
            catch
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please enter a valid value to continue!", "Warning");
                bValidData = false;
            }

            return bValidData;
        }

        /// <summary>
        /// Returns true for a key to reject, which the KeyPress handler turns into Handled.
        /// Backspace (8) and digits 0-9 (48-57) pass. A '.' (46) passes only when IgnoreFormat is
        /// false and the text has no dot yet. Every other key is rejected. For text "2.5", a typed
        /// '.' finds the existing dot and returns true, so it is dropped.
        /// </summary>
        private static bool IsNumber(char pChr, string pTxt, bool IgnoreFormat)
        {
            if (pChr == 8) // we will allow the back space
            {
                return false;
            }
            else if ((pChr < 48 || pChr > 57))
            {
                //only 0-9 (ascii: 48-57) and DecSep allowed
                if (IgnoreFormat == true && pChr == 46)
                {
                    return true;
                }
                else
                {
                    if (pChr == 46 && pTxt.IndexOf(".", 0) == -1)
                        return false;
                    else
                        return true;
                }
            }
            else
            { 
                return false;
            }
        }



        /// <summary>
        /// IgnoreFormat false lets the user type a single decimal point.
        /// </summary>
        private void txtWeight_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            e.Handled = IsNumber(e.KeyChar, txtWeight.Text, false);
        }
        #endregion
    }
}
