/*
 * Shows a test case's bill of materials in two tabs, a multilevel tree viewer and a read-only text
 * view, and offers an override checkbox that makes the tree editable. LoadData fills the control
 * from either a PKTest or raw compressed bytes, setting m_bLoading meanwhile so the checkbox
 * handler does not prompt. SaveData writes back to the PKTest given to LoadData. Unchecking a
 * saved override asks for confirmation and raises RegenerateBOM. When the data is not a multilevel
 * BOM, the tree tab is removed and the override is hidden.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
	public class BOMControl : UserControl
	{
        /// <summary>
        /// True only while a LoadData overload runs; the CheckedChanged handler checks it so that
        /// checkbox changes made by code do not show the reset prompt.
        /// </summary>
        private bool m_bLoading;
		/// <summary>
		/// Set only by LoadData(PKTest, bool); SaveData dereferences it, and the checkbox handler
		/// skips its prompt while it is null.
		/// </summary>
		private ZALDETIA.CommonLibrary.PKTest oPKTest;
        /// <summary>
        /// Compressed BOM bytes; every parse path passes them through Zip.UnZipData first, and
        /// SaveData writes them back unchanged when no override is active.
        /// </summary>
        private Byte[] m_btCurrentBOM;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlBOM;
        private ZALDETIA.CommonLibrary.MultilevelBomViewerControl multilevelBomViewerControl1;
        private System.Windows.Forms.RichTextBox textBoxBOM;
        private System.Windows.Forms.CheckBox checkBoxBOMOverride;
        private System.Windows.Forms.TabControl tcBOM;
        private System.Windows.Forms.TabPage tpMultiLevelBOM;
        private System.Windows.Forms.TabPage tpXmlBOM;
		private System.ComponentModel.Container components = null;

        /// <summary>
        /// Raised after the user confirms dropping an override; this control does not rebuild the
        /// BOM itself, and a subscriber can push new bytes through CurrentBOM.
        /// </summary>
        public event OnRegenerateBOMHandler RegenerateBOM;
        public delegate void OnRegenerateBOMHandler();
		public BOMControl()
		{
			InitializeComponent();
		}

        public bool ShowOverride
        {
            set
            {
                checkBoxBOMOverride.Visible = value;
            }
        }

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}

			}
			base.Dispose( disposing );
		}
        public Byte[] CurrentBOM
        {
            // Replaces the stored bytes and rebuilds the tree. If the bytes are null, or unzipping
            // or parsing throws, the viewer gets an empty list. The tree is editable only while
            // the override box is checked, and the text tab is not refreshed here.
            set
            {
                m_btCurrentBOM = value;
                List<MultilevelBomWrapper> MultilevelBomWrappers = new List<MultilevelBomWrapper>();
                try
                {
                    if (m_btCurrentBOM != null)
                    {
                        string bomError = string.Empty;
                        MultilevelBomWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(Zip.UnZipData(m_btCurrentBOM), out bomError);
                    }
                }
                catch
                {

                }
                multilevelBomViewerControl1.Initialize(new MultiLevelBomViewerParameters { Wrappers = MultilevelBomWrappers, Editable = checkBoxBOMOverride.Checked });
            }
        }
        public bool OverRideBOM
        {
            get { return checkBoxBOMOverride.Checked; }
        }
		public bool EditData()
		{
			return true;
		}

		/// <summary>
		/// With the override checked, the viewer's edited XML goes to BOM; otherwise the stored
		/// compressed bytes go to BOMNative. The flag is saved last in both cases.
		/// </summary>
		public void SaveData()
		{
            if (checkBoxBOMOverride.Checked)
                oPKTest.BOM = multilevelBomViewerControl1.newXML;
            else
                oPKTest.BOMNative = m_btCurrentBOM;
            
            oPKTest.BOMOverRide = checkBoxBOMOverride.Checked;
		}


        /// <summary>
        /// The override flag comes from the test, and the multilevel check uses the raw BOMNative
        /// bytes. The tree, however, is parsed from the string Test.BOM, which also fills the text
        /// tab.
        /// </summary>
        public void LoadData( ZALDETIA.CommonLibrary.PKTest Test, bool AllowEdit)
		{
            m_bLoading = true;
			oPKTest = Test;
            m_btCurrentBOM = oPKTest.BOMNative;
            checkBoxBOMOverride.Checked = oPKTest.BOMOverRide;
            if (Test.BOMNative != null && Test.BOMNative.Length > 0)
            {
                if (BomHelpers.IsMultiLevelBom(Test.BOMNative))
                {
                    List<MultilevelBomWrapper> MultilevelBomWrappers2 = new List<MultilevelBomWrapper>();

                    try
                    {
                        MultilevelBomWrappers2 = MultilevelBom.GetMultilevelBillOfMaterialsForLine(Test.BOM);
                    }
                    catch
                    {
                        
                    }

                    multilevelBomViewerControl1.Initialize(new MultiLevelBomViewerParameters { Wrappers = MultilevelBomWrappers2, Editable = AllowEdit });
                }
                else
                {
                    // Not a multilevel BOM, so only the text tab remains and overriding is turned
                    // off; m_bLoading keeps this uncheck from prompting.
                    tcBOM.TabPages.Remove(tpMultiLevelBOM);
                    checkBoxBOMOverride.Visible = false;
                    checkBoxBOMOverride.Checked = false;
                }
                textBoxBOM.Text = Test.BOM;
            }
            else
            {
                multilevelBomViewerControl1.Initialize(new MultiLevelBomViewerParameters { Wrappers = new List<MultilevelBomWrapper>(), Editable = AllowEdit });
                textBoxBOM.Text = "";
            }
            m_bLoading = false;
        }

        /// <summary>
        /// Loads raw compressed bytes and sets no PKTest. AllowEdit both shows the override box and
        /// makes the tree editable; empty input hides the box regardless.
        /// </summary>
        public void LoadData(Byte[] BomData, bool AllowEdit)
        {
            m_bLoading = true;
            m_btCurrentBOM = BomData;
            if (!AllowEdit)
            {
                checkBoxBOMOverride.Checked = false;
                checkBoxBOMOverride.Visible = false;
            }
            else
            {
                checkBoxBOMOverride.Visible = true;
            }
            if (BomData != null && BomData.Length > 0)
            {
                if (BomHelpers.IsMultiLevelBom(BomData))
                {
                    // Unzipped once and reused for both the tree and the text tab, so a parse
                    // failure leaves the tree empty while the text still shows.
                    string unZappedData = Zip.UnZipData(BomData);
                    List<MultilevelBomWrapper> MultilevelBomWrappers = new List<MultilevelBomWrapper>();

                    try
                    {
                        MultilevelBomWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(unZappedData);
                    }
                    catch
                    {

                    }
                    multilevelBomViewerControl1.Initialize(new MultiLevelBomViewerParameters { Wrappers = MultilevelBomWrappers, Editable = AllowEdit });
                    textBoxBOM.Text = unZappedData;
                }
                else
                {
                    tcBOM.TabPages.Remove(tpMultiLevelBOM);
                    textBoxBOM.Text = Zip.UnZipData(BomData);
                    checkBoxBOMOverride.Checked = false;
                    checkBoxBOMOverride.Visible = false;
                }
            }
            else
            {
                multilevelBomViewerControl1.Initialize(new MultiLevelBomViewerParameters { Wrappers = new List<MultilevelBomWrapper>(), Editable = AllowEdit });
                textBoxBOM.Text = "";
                checkBoxBOMOverride.Checked = false;
                checkBoxBOMOverride.Visible = false;
            }
            m_bLoading = false;
        }

		#region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.PKTesting.BOMControl));
            this.pnlTop = new System.Windows.Forms.Panel();
            this.checkBoxBOMOverride = new System.Windows.Forms.CheckBox();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pnlBOM = new System.Windows.Forms.Panel();
            this.tcBOM = new System.Windows.Forms.TabControl();
            this.tpMultiLevelBOM = new System.Windows.Forms.TabPage();
            this.multilevelBomViewerControl1 = new ZALDETIA.CommonLibrary.MultilevelBomViewerControl();
            this.tpXmlBOM = new System.Windows.Forms.TabPage();
            this.textBoxBOM = new System.Windows.Forms.RichTextBox();
            this.pnlTop.SuspendLayout();
            this.pnlBOM.SuspendLayout();
            this.tcBOM.SuspendLayout();
            this.tpMultiLevelBOM.SuspendLayout();
            this.tpXmlBOM.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.checkBoxBOMOverride);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // checkBoxBOMOverride
            // 
            resources.ApplyResources(this.checkBoxBOMOverride, "checkBoxBOMOverride");
            this.checkBoxBOMOverride.Name = "checkBoxBOMOverride";
            this.checkBoxBOMOverride.UseVisualStyleBackColor = true;
            this.checkBoxBOMOverride.CheckedChanged += new System.EventHandler(this.checkBoxBOMOverride_CheckedChanged);
            // 
            // pnlBottom
            // 
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // pnlBOM
            // 
            this.pnlBOM.Controls.Add(this.tcBOM);
            resources.ApplyResources(this.pnlBOM, "pnlBOM");
            this.pnlBOM.Name = "pnlBOM";
            // 
            // tcBOM
            // 
            this.tcBOM.Controls.Add(this.tpMultiLevelBOM);
            this.tcBOM.Controls.Add(this.tpXmlBOM);
            resources.ApplyResources(this.tcBOM, "tcBOM");
            this.tcBOM.Name = "tcBOM";
            this.tcBOM.SelectedIndex = 0;
            // 
            // tpMultiLevelBOM
            // 
            this.tpMultiLevelBOM.Controls.Add(this.multilevelBomViewerControl1);
            resources.ApplyResources(this.tpMultiLevelBOM, "tpMultiLevelBOM");
            this.tpMultiLevelBOM.Name = "tpMultiLevelBOM";
            this.tpMultiLevelBOM.UseVisualStyleBackColor = true;
            // 
            // multilevelBomViewerControl1
            // 
            resources.ApplyResources(this.multilevelBomViewerControl1, "multilevelBomViewerControl1");
            this.multilevelBomViewerControl1.isEditable = false;
            this.multilevelBomViewerControl1.Name = "multilevelBomViewerControl1";
            this.multilevelBomViewerControl1.newXML = null;
            // 
            // tpXmlBOM
            // 
            this.tpXmlBOM.Controls.Add(this.textBoxBOM);
            resources.ApplyResources(this.tpXmlBOM, "tpXmlBOM");
            this.tpXmlBOM.Name = "tpXmlBOM";
            this.tpXmlBOM.UseVisualStyleBackColor = true;
            // 
            // textBoxBOM
            // 
            resources.ApplyResources(this.textBoxBOM, "textBoxBOM");
            this.textBoxBOM.Name = "textBoxBOM";
            this.textBoxBOM.ReadOnly = true;
            // 
            // BOMControl
            // 
            this.Controls.Add(this.pnlBOM);
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlTop);
            this.Name = "BOMControl";
            resources.ApplyResources(this, "$this");
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.pnlBOM.ResumeLayout(false);
            this.tcBOM.ResumeLayout(false);
            this.tpMultiLevelBOM.ResumeLayout(false);
            this.tpXmlBOM.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        private void checkBoxBOMOverride_CheckedChanged(object sender, System.EventArgs e)
        {
            // Prompts only when the user unchecks an override that the loaded test already has
            // saved. Choosing No re-checks the box, which re-enters this handler; the condition is
            // then false, so that pass only re-applies editability.
            if (!m_bLoading && oPKTest != null && oPKTest.BOMOverRide && !this.checkBoxBOMOverride.Checked)
            {
                if (MessageBox.Show(this, PKTestingResources.Strings.ThisWillResetTheBOMToThePKGeneratedBOMAreYouSureYouWantToContinue,
                PKTestingResources.Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    if (RegenerateBOM != null)
                    {
                        RegenerateBOM();
                    }
                }
                else
                {
                    checkBoxBOMOverride.Checked = true;
                }
            }
            // Runs for every change, including during loading, so the tree's editability always
            // follows the checkbox.
            multilevelBomViewerControl1.isEditable = checkBoxBOMOverride.Checked;
            multilevelBomViewerControl1.CheckTreeviewEditable();
        }
	}
}
