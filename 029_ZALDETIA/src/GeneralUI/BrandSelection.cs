/*
 * Modal dialog that lists brands in a details view and lets the user pick one. On load, each row
 * shows a brand's ID, display name and description, and the first row is selected. The selection
 * handler keeps OK enabled only while a row is selected. OK or a double-click stores the selected
 * row's brand and closes the dialog with an OK result, after which the caller reads SelectedBrand.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.GeneralUI
{
    public class BrandSelection : System.Windows.Forms.Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/PK_Test_Beds/Edit_PK_Test_Form.htm";

        /// <summary>
        /// Never null after construction; a null argument becomes an empty list, which leaves OK
        /// disabled.
        /// </summary>
        private BrandList m_lBrands;
        /// <summary>
        /// Null until a row is accepted.
        /// </summary>
        private Brand m_oSelectedBrand;
        #endregion

        #region "Windows Form Designer generated code"
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListView lstBrands;
        private System.Windows.Forms.ColumnHeader colBrandID;
        private System.Windows.Forms.ColumnHeader colDisplayName;
        private System.Windows.Forms.Panel pnlBrands;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.ColumnHeader colDescription;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BrandSelection));
            this.lstBrands = new System.Windows.Forms.ListView();
            this.colBrandID = new System.Windows.Forms.ColumnHeader();
            this.colDisplayName = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.pnlBrands = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlBrands.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // lstBrands
            // 
            this.lstBrands.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
                this.colBrandID,
                this.colDisplayName,
                this.colDescription});
            resources.ApplyResources(this.lstBrands, "lstBrands");
            this.lstBrands.FullRowSelect = true;
            this.lstBrands.MultiSelect = false;
            this.lstBrands.Name = "lstBrands";
            this.lstBrands.UseCompatibleStateImageBehavior = false;
            this.lstBrands.View = System.Windows.Forms.View.Details;
            this.lstBrands.SelectedIndexChanged += new System.EventHandler(this.lstBrands_SelectedIndexChanged);
            // 
            // colBrandID
            // 
            resources.ApplyResources(this.colBrandID, "colBrandID");
            // 
            // colDisplayName
            // 
            resources.ApplyResources(this.colDisplayName, "colDisplayName");
            // 
            // colDescription
            // 
            resources.ApplyResources(this.colDescription, "colDescription");
            // 
            // pnlBrands
            // 
            this.pnlBrands.Controls.Add(this.lstBrands);
            resources.ApplyResources(this.pnlBrands, "pnlBrands");
            this.pnlBrands.Name = "pnlBrands";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnOK);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // BrandSelection
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlBrands);
            this.Controls.Add(this.pnlBottom);
            this.MinimizeBox = false;
            this.Name = "BrandSelection";
            this.Load += new System.EventHandler(this.BrandSelection_Load);
            this.pnlBrands.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        #region "Initialization"

        public BrandSelection(BrandList Brands) : base()
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            // Pressing help opens the configured topic from the help file.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            if (Brands != null)
            {
                m_lBrands = Brands;
            }
            else
            {
                m_lBrands = new BrandList();
            }

            // OK starts disabled and is enabled by the selection handler once LoadData selects a
            // row.
            this.btnOK.Enabled = false;
            lstBrands.MouseDoubleClick += new MouseEventHandler(this.lstBrands_MouseDoubleClick);
        }
        #endregion

        #region "Instance Properties"
        public Brand SelectedBrand
        {
            get { return m_oSelectedBrand; }
        }
        #endregion

        #region "Instance Methods"
        private void LoadData()
        {
            lstBrands.BeginUpdate();
            lstBrands.Items.Clear();
            foreach (Brand oBrand in m_lBrands)
            {
                ListViewItem oItem = new ListViewItem();

                oItem.Text = oBrand.BrandID.ToString();
                oItem.SubItems.Add(oBrand.DisplayName);
                oItem.SubItems.Add(oBrand.Description);

                // Keeping the brand in Tag lets AcceptSelectedItem read it back without looking it
                // up by ID.
                oItem.Tag = oBrand;
                lstBrands.Items.Add(oItem);
            }
            // Preselecting the first row raises SelectedIndexChanged, which enables OK; with no
            // brands nothing is selected and OK stays disabled.
            if (lstBrands.SelectedIndices.Count == 0 & lstBrands.Items.Count != 0)
            { 
                lstBrands.Items[0].Selected = true;
            }
            lstBrands.EndUpdate();
        }
        #endregion

        #region "Event Handlers"
        private void BrandSelection_Load(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            LoadData();

            this.Cursor = Cursors.Default;
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            this.AcceptSelectedItem();
        }
      
        private void lstBrands_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            this.btnOK.Enabled = (this.lstBrands.SelectedItems.Count > 0);
        }

        private void lstBrands_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            this.AcceptSelectedItem();
        }

        /// <summary>
        /// btnOK has no DialogResult of its own, so setting it here is what closes the modal
        /// dialog; a double-click with no selected row does nothing.
        /// </summary>
        private void AcceptSelectedItem()
        {
            if (this.lstBrands.SelectedItems.Count > 0)
            {
                this.m_oSelectedBrand = (Brand)this.lstBrands.SelectedItems[0].Tag;
                this.DialogResult = DialogResult.OK;
            }
        }
        #endregion    
    }
}
