/*
 * Collects a brand and an output CSV path for a coverage map and checks them. It then hides itself
 * while FormCoverageMapProcess runs modally with the test groups, the brand ID and the path.
 * Initialize pre-fills the path under the application folder and, when brand filtering is off, the
 * default brand's text. The brand button stores the chosen brand ID in txtBrand.Tag, which
 * btnOK_Click reads back. The Help button opens a fixed topic of the help file.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.IO;
using System.IO.Compression;

namespace ZALDETIA.PKTesting
{
    public class FormCoverageMap : Form
    {
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
        const string c_sCoverageMapFile = "CoverageMap.csv";
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private PKTestGroupList m_lPKTestGroups;
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// When false, Initialize fills in the default brand, and the flag is also passed to the
        /// brand picker.
        /// </summary>
        private bool m_bEnableBrandFiltering;
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lblBrand;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtFilePath;
        private System.Windows.Forms.SaveFileDialog sfdMap;
        private System.Windows.Forms.Button btnFileSelect;
        private System.Windows.Forms.TextBox txtBrand;
        private System.Windows.Forms.Button btnSelectBrand;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        public FormCoverageMap(ZALDETIA.ApplicationObject.clsApplicationObject appObject, PKTestGroupList pkTestGroups, bool EnableBrandFiltering)
        {
            // Fields are assigned before Initialize runs because it reads the application object
            // and the filtering flag.
            m_oAppObject = appObject;
            m_lPKTestGroups = pkTestGroups;
            m_bEnableBrandFiltering = EnableBrandFiltering;
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            this.Initialize();
        }

        private void Initialize()
        {
            // AppPath with a trailing backslash is combined with the file name, e.g. C:\App gives
            // C:\App\CoverageMap.csv.
            this.sfdMap.FileName = Path.Combine(m_oAppObject.AppPath + @"\", c_sCoverageMapFile);
            this.txtFilePath.Text = this.sfdMap.FileName;
            this.sfdMap.InitialDirectory = m_oAppObject.AppPath;
            if (!m_bEnableBrandFiltering)
            {
                // Only the text is set here and Tag stays null, so OK sends brand ID 0 unless a
                // brand is later picked with the button.
                var brand = BrandsHelper.GetDefaultBrand(null);
                this.txtBrand.Text = brand.ToString();
            }
        }
        private void btnFileSelect_Click(object sender, EventArgs e)
        {
            if (this.sfdMap.ShowDialog() == DialogResult.OK)
            {
                this.txtFilePath.Text = this.sfdMap.FileName;
            }
        }

        private void btnSelectBrand_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                // Inside the test harness the version lookup is skipped and -1 is passed;
                // otherwise the newest local PK version of the POWH configurator is used.
                int iPKCOXVersion = (!m_oAppObject.RunningFromTestHarness) ? m_oAppObject.LocalDataAccess.GetNewestVersion(
                    m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.POWH), true, false).PKVersion : -1;
                ConfiguratorStruct Version = CommonFunctions.GetVersionInfo(this, m_oAppObject, iPKCOXVersion, ConfiguratorTypes.POWH);
                // A null version or a null brand leaves the current selection unchanged.
                if (Version != null)
                {
                    var brand = CommonFunctions.SelectBrand(this, m_oAppObject, Guid.Empty, Version, m_bEnableBrandFiltering);
                    if (brand != null)
                    {
                        this.txtBrand.Text = brand.DisplayName;
                        this.txtBrand.Tag = brand.BrandID;
                    }
                }
            }
            finally
            {
                // Restored in finally so an exception from the lookups does not leave the wait
                // cursor showing.
                Cursor.Current = Cursors.Default;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!VerifyData())
                return;
            try
            {
                // Hidden rather than closed so it can still own the progress dialog shown below.
                this.Visible = false;
                using (ZALDETIA.PKTesting.FormCoverageMapProcess frmProcess = new FormCoverageMapProcess())
                {
                    // Tag holds a brand ID only after a pick; a default brand from Initialize
                    // yields 0.
                    int brand = this.txtBrand.Tag == null ? 0 : Convert.ToInt32(txtBrand.Tag);
                    frmProcess.Initialize(m_oAppObject, m_lPKTestGroups, brand, txtFilePath.Text);
                    frmProcess.Icon = this.Icon;
                    frmProcess.ShowDialog(this);
                    return;
                }
            }
            finally
            {
                // Set in finally, so the form reports OK even if the process dialog throws;
                // setting DialogResult closes a form shown with ShowDialog.
                this.DialogResult = DialogResult.OK;
            }
        }

        private bool VerifyData()
        {
            // Checks run in this order and stop at the first failure: brand, test harness, empty
            // path, path pattern, then the file system.
            if (string.IsNullOrEmpty(this.txtBrand.Text))
            {
                MessageBox.Show(this, ZALDETIA.PKTesting.PKTestingResources.Strings.BrandNotSelected,
                                ZALDETIA.PKTesting.PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            if (!CommonFunctions.TestHarnessExists())
            {
                MessageBox.Show(this, ZALDETIA.PKTesting.PKTestingResources.Strings.TestHarnessNotFound,
                                ZALDETIA.PKTesting.PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            if (string.IsNullOrEmpty(this.txtFilePath.Text))
            {
                MessageBox.Show(this, ZALDETIA.PKTesting.PKTestingResources.Strings.MappingFileMustBeSelected,
                                ZALDETIA.PKTesting.PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }

            // Validate that the selected file has a directory and name.
            var regex = System.Text.RegularExpressions.Regex.Match(txtFilePath.Text, @"^(([a-zA-Z]\:)|(\\))(\\{1}|((\\{1})[^\\]([^/:*?<>""|]*))+)$");
            // The pattern needs a drive such as C: or a leading backslash, followed by
            // backslash-led segments whose first character is not a backslash and whose remainder
            // has none of / : * ? < > | or a double quote. For example, C:\Maps\map.csv matches
            // but Maps\map.csv does not.
            if (!regex.Success)
            {
                MessageBox.Show(this, txtFilePath.Text + " " + ZALDETIA.PKTesting.PKTestingResources.Strings.IsNotValidDirectoryAndFile,
                                ZALDETIA.PKTesting.PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            var file = new FileInfo(txtFilePath.Text);
            // The pattern says nothing about existence, so this also requires the parent directory
            // to exist and the name to have an extension; C:\Maps\CoverageMap is rejected for
            // having no extension.
            if (file.Directory == null || !file.Directory.Exists || string.IsNullOrEmpty(file.Name) || string.IsNullOrEmpty(file.Extension))
            {
                MessageBox.Show(this, txtFilePath.Text + " " + ZALDETIA.PKTesting.PKTestingResources.Strings.IsNotValidDirectoryAndFile,
                                ZALDETIA.PKTesting.PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            return true;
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCoverageMap));
            this.lblBrand = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.txtFilePath = new System.Windows.Forms.TextBox();
            this.sfdMap = new System.Windows.Forms.SaveFileDialog();
            this.btnFileSelect = new System.Windows.Forms.Button();
            this.txtBrand = new System.Windows.Forms.TextBox();
            this.btnSelectBrand = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblBrand
            // 
            resources.ApplyResources(this.lblBrand, "lblBrand");
            this.lblBrand.Name = "lblBrand";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // txtFilePath
            // 
            resources.ApplyResources(this.txtFilePath, "txtFilePath");
            this.txtFilePath.Name = "txtFilePath";
            // 
            // sfdMap
            // 
            resources.ApplyResources(this.sfdMap, "sfdMap");
            // 
            // btnFileSelect
            // 
            resources.ApplyResources(this.btnFileSelect, "btnFileSelect");
            this.btnFileSelect.Name = "btnFileSelect";
            this.btnFileSelect.UseVisualStyleBackColor = true;
            this.btnFileSelect.Click += new System.EventHandler(this.btnFileSelect_Click);
            // 
            // txtBrand
            // 
            resources.ApplyResources(this.txtBrand, "txtBrand");
            this.txtBrand.Name = "txtBrand";
            this.txtBrand.ReadOnly = true;
            // 
            // btnSelectBrand
            // 
            resources.ApplyResources(this.btnSelectBrand, "btnSelectBrand");
            this.btnSelectBrand.Name = "btnSelectBrand";
            this.btnSelectBrand.UseVisualStyleBackColor = true;
            this.btnSelectBrand.Click += new System.EventHandler(this.btnSelectBrand_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormCoverageMap
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnSelectBrand);
            this.Controls.Add(this.txtBrand);
            this.Controls.Add(this.btnFileSelect);
            this.Controls.Add(this.txtFilePath);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.lblBrand);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormCoverageMap";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
