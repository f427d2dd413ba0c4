/*
 * Shows the results of one PK test run as a set of tabs, each hosting a child results control for
 * pricing, customer pricing, BOM, drawing, PK attribute conversion, conformance rules, product
 * search, fatal errors or additional client tests. InitControls stores three flags and removes the
 * tabs they exclude. LoadData then passes ResultData and the test settings to each child and sets
 * each tab's ImageIndex: 0 when that check found a problem, 1 when it passed, 2 when it was not
 * run or was cleared. Clear resets the children and returns the icons to 2. The progress methods
 * forward to the message-and-progress bar on the additional tests tab. InitControls should run
 * before LoadData, because LoadData reads the flags it stores.
 */
using System.Collections;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
	public class ResultsControl : System.Windows.Forms.UserControl
    {
        public ResultsControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Each removal is guarded by Contains, so repeated calls do nothing extra. Nothing in this
        /// class adds a removed page back, so a tab removed here stays gone for the life of the
        /// control.
        /// </summary>
        public void InitControls(bool ShowCustomerData, bool ExternalUser, bool runConformanceRules)
        {
            m_bExternalUser       = ExternalUser;
            m_bShowCustomerData   = ShowCustomerData;
            m_RunConformanceRules = runConformanceRules;

            if (!ShowCustomerData)
            {
                if (tcMain.TabPages.Contains(tpCustomerPrice))
                    tcMain.TabPages.Remove(tpCustomerPrice);
            }

            // External users lose the BOM and drawing tabs here. LoadData also skips the BOM,
            // drawing and product search icons for them.
            if (ExternalUser)
            {
                if (tcMain.TabPages.Contains(tpBOM))
                    tcMain.TabPages.Remove(tpBOM);

                if (tcMain.TabPages.Contains(tpDrawing))
                    tcMain.TabPages.Remove(tpDrawing);
            }

            if (!m_RunConformanceRules)
            {
                if (tcMain.TabPages.Contains(tpConformanceRules))
                    tcMain.TabPages.Remove(tpConformanceRules);
            }
        }

        /// <summary>
        /// Every child is reset first; the tab icons are then set to 2, the same index LoadData
        /// uses for a test that did not run.
        /// </summary>
        public void Clear()
        {
            pricingResultsControl1.Clear();
            bomResultsControl1.Clear();
            drawingResultsControl1.Clear();
            pkConversionControl1.Clear();
            pricingResultsControlCustomer.Clear();
            ctlMessageAndProgressBar.Clear();
            productSearchResultsControl1.Clear();

            // An empty rule list leaves the PK1 conformance output with no rows.
            ctrlPKConformanceRulesOutputPK1.Initialize(new ZALDETIA.CommonLibrary.PKConformanceRules.PKConformanceRuleList());

            tpPricing.ImageIndex          = 2;
            tpCustomerPrice.ImageIndex    = 2;
            tpDrawing.ImageIndex          = 2;
            tpPKAttributes.ImageIndex     = 2;
            tpBOM.ImageIndex              = 2;
            tpConformanceRules.ImageIndex = 2;
            tpAdditionalTests.ImageIndex  = 2;
            tpProductSearch.ImageIndex    = 2;
        }

        /// <summary>
        /// data and oTest are dereferenced without null checks, so both must be non-null. When
        /// RunPricingTest is set, data.PricingMessage must also be non-null because its Length is
        /// read. The fatal errors text comes from data.ErrorMessage, and the customer price icon
        /// follows the flag stored by InitControls.
        /// </summary>
        public void LoadData(string ErrorMessage, ResultData data, PkTestingClass oTest
                            , PKTestPriceModList alMods, ArrayList alPK1Mods, ArrayList alPK2Mods
                            , double SavedPrice, double PK1Price, double PK2Price
                            , PKTestPriceModList alModsCustomer, ArrayList alPK1ModsCustomer, ArrayList alPK2ModsCustomer
                            , double SavedPriceCustomer, double PK1PriceCustomer, double PK2PriceCustomer
                            , bool ShowCustomerData)
        {
            // Pricing
            pricingResultsControl1.LoadData(data, alMods, alPK1Mods, alPK2Mods, SavedPrice, PK1Price, PK2Price, false);
            // The two pricing controls get the same ResultData and differ in their mod lists,
            // prices and final flag (false for standard, true for customer).
            pricingResultsControlCustomer.LoadData(data, alModsCustomer, alPK1ModsCustomer, alPK2ModsCustomer, SavedPriceCustomer, PK1PriceCustomer, PK2PriceCustomer, true);

            // BOM
            bomResultsControl1.LoadData(data, oTest);

            // Drawings
            drawingResultsControl1.LoadData(data, oTest);

            // PK Conversion Errors
            pkConversionControl1.LoadData(data.PKConversionErrors);

            // Additional Tests
            if (oTest.Group != null && oTest.Group.ClientIDs.Count > 0)
            {
                ctlMessageAndProgressBar.LoadData(data, oTest);
                // The tab is marked as passed only when every client in the group has been
                // processed. For example, with 3 client IDs and 2 processed, the icon keeps its
                // earlier value (2 after Clear).
                if (data.ClientGroupingProcessedCount == oTest.Group.ClientIDs.Count)
                    tpAdditionalTests.ImageIndex = 1;
            }
            else
            {
                // With no group or an empty client list, the tab is removed. Since nothing re-adds
                // it, it stays absent for later loads as well.
                tcMain.TabPages.Remove(tpAdditionalTests);
            }

            textData.Text = data.ErrorMessage;

            if (oTest.RunNomenclatureTest)
            {
                productSearchResultsControl1.LoadData(data, oTest);
            }
            else
            {
                // Only the child control is hidden; tpProductSearch itself stays in the tab
                // control.
                productSearchResultsControl1.Enabled = false;
                productSearchResultsControl1.Visible = false;
            }


            //Update the tab images to indicate whether or not there are issues
            if (!string.IsNullOrEmpty(data.ErrorMessage))
            {
                tcFatalErrors.ImageIndex = 0;
            }
            else
            {
                tcFatalErrors.ImageIndex = 1;
            }

            // ResultCount is read after pkConversionControl1.LoadData has run above, so the icon
            // reflects the errors just loaded.
            if (pkConversionControl1.ResultCount > 0)
            {
                tpPKAttributes.ImageIndex = 0;
            }
            else
            {
                tpPKAttributes.ImageIndex = 1;
            }

            if (oTest.RunPricingTest)
            {
                if (data.PricingMessage.Length > 0)
                {
                    tpPricing.ImageIndex = 0;
                }
                else
                {
                    tpPricing.ImageIndex = 1;
                }
                // The customer icon is only updated when pricing ran and customer data is shown. A
                // null or empty customer message counts as passed.
                if (m_bShowCustomerData)
                {
                    if (data != null && data.PricingMessageCustomer != null && data.PricingMessageCustomer.Length>0)
                    {
                        tpCustomerPrice.ImageIndex = 0;
                    }
                    else
                    {
                        tpCustomerPrice.ImageIndex = 1;
                    }
                }
            }
            else
            {
                tpPricing.ImageIndex = 2;
            }

            // The tab is flagged if either PK version has any failed rule. Both outputs are
            // refilled only when conformance rules run; otherwise they keep whatever they showed
            // before.
            if (m_RunConformanceRules)
            {
                if (data.ConformanceRuleResultsPK1.HasFailedRule() || data.ConformanceRuleResultsPK2.HasFailedRule())
                {
                    tpConformanceRules.ImageIndex = 0;
                }
                else
                {
                    tpConformanceRules.ImageIndex = 1;
                }

                ctrlPKConformanceRulesOutputPK1.Initialize(data.ConformanceRuleResultsPK1);
                ctrlPKConformanceRulesOutputPK2.Initialize(data.ConformanceRuleResultsPK2);
            }

            // These tabs may have been removed for external users, so their icons are updated only
            // for internal users.
            if (!m_bExternalUser)
            {
                if (oTest.RunBOMTest)
                {
                    if (!data.BomMatches)
                    {
                        tpBOM.ImageIndex = 0;
                    }
                    else
                    {
                        tpBOM.ImageIndex = 1;
                    }
                }
                else
                {
                    tpBOM.ImageIndex = 2;
                }

                if (oTest.RunDrawingTest)
                {
                    if (!data.DrawingMatches)
                    {
                        tpDrawing.ImageIndex = 0;
                    }
                    else
                    {
                        tpDrawing.ImageIndex = 1;
                    }
                }
                else
                {
                    tpDrawing.ImageIndex = 2;
                }

                if (oTest.RunNomenclatureTest)
                {
                    // The branch order is the reverse of the BOM and drawing checks, but the
                    // mapping is the same: a match gives 1 and a mismatch gives 0.
                    if (data.NomenclatureMatches)
                    {
                        tpProductSearch.ImageIndex = 1;
                    }
                    else
                    {
                        tpProductSearch.ImageIndex = 0;
                    }
                }
                else
                {
                    tpProductSearch.ImageIndex = 2;
                }
            }
        }


        /// <summary>
        /// The page is matched by Name, not by reference. If LoadData has removed the additional
        /// tests tab, no page matches and the current selection is unchanged.
        /// </summary>
        public void SetTabFocusForAdditionalTests()
        {
            foreach (TabPage t in tcMain.TabPages)
            {
                if (t.Name == tpAdditionalTests.Name)
                {
                    tcMain.SelectTab(t);
                    break;
                }
            }
        }

        /// <summary>
        /// The message, value and verification ID are passed straight to the progress bar; this
        /// control keeps no progress state of its own.
        /// </summary>
        public void UpdateProgress(string message, int value, int? verificationID)
        {
            ctlMessageAndProgressBar.UpdateProgress(message, value, verificationID);
        }

        public void UpdateProgressMessage(string message, int? verificationID)
        {
            ctlMessageAndProgressBar.UpdateProgressMessage(message, verificationID);
        }

        public void UpdateProgressValue(int value, int? verificationID)
        {
            ctlMessageAndProgressBar.UpdateProgressValue(value, verificationID);
        }

        /// <summary>
        /// Only the designer's components container is disposed here; the child controls are
        /// disposed through the base class.
        /// </summary>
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

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResultsControl));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.tcMain = new System.Windows.Forms.TabControl();
            this.tpPricing = new System.Windows.Forms.TabPage();
            this.pricingResultsControl1 = new ZALDETIA.PKTesting.PricingResultsControl();
            this.tpDrawing = new System.Windows.Forms.TabPage();
            this.drawingResultsControl1 = new ZALDETIA.PKTesting.DrawingResultsControl();
            this.tpBOM = new System.Windows.Forms.TabPage();
            this.bomResultsControl1 = new ZALDETIA.PKTesting.BOMResultsControl();
            this.tpPKAttributes = new System.Windows.Forms.TabPage();
            this.pkConversionControl1 = new ZALDETIA.PKTesting.PKConversionControl();
            this.tpCustomerPrice = new System.Windows.Forms.TabPage();
            this.pricingResultsControlCustomer = new ZALDETIA.PKTesting.PricingResultsControl();
            this.tpConformanceRules = new System.Windows.Forms.TabPage();
            this.tcConformanceRulePKVersions = new System.Windows.Forms.TabControl();
            this.tpConformanceRulesPK1 = new System.Windows.Forms.TabPage();
            this.ctrlPKConformanceRulesOutputPK1 = new ZALDETIA.CommonLibrary.PKConformanceRules.CtrlPKConformanceRulesOutput();
            this.tpConformanceRulesPK2 = new System.Windows.Forms.TabPage();
            this.ctrlPKConformanceRulesOutputPK2 = new ZALDETIA.CommonLibrary.PKConformanceRules.CtrlPKConformanceRulesOutput();
            this.tpProductSearch = new System.Windows.Forms.TabPage();
            this.productSearchResultsControl1 = new ZALDETIA.PKTesting.ProductSearchResultsControl();
            this.tcFatalErrors = new System.Windows.Forms.TabPage();
            this.textData = new System.Windows.Forms.RichTextBox();
            this.tpAdditionalTests = new System.Windows.Forms.TabPage();
            this.ctlMessageAndProgressBar = new ZALDETIA.PKTesting.MessageAndProgressBar();
            this.tcMain.SuspendLayout();
            this.tpPricing.SuspendLayout();
            this.tpDrawing.SuspendLayout();
            this.tpBOM.SuspendLayout();
            this.tpPKAttributes.SuspendLayout();
            this.tpCustomerPrice.SuspendLayout();
            this.tpConformanceRules.SuspendLayout();
            this.tcConformanceRulePKVersions.SuspendLayout();
            this.tpConformanceRulesPK1.SuspendLayout();
            this.tpConformanceRulesPK2.SuspendLayout();
            this.tpProductSearch.SuspendLayout();
            this.tcFatalErrors.SuspendLayout();
            this.tpAdditionalTests.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            // 
            // tcMain
            // 
            this.tcMain.Controls.Add(this.tpPricing);
            this.tcMain.Controls.Add(this.tpDrawing);
            this.tcMain.Controls.Add(this.tpBOM);
            this.tcMain.Controls.Add(this.tpPKAttributes);
            this.tcMain.Controls.Add(this.tpCustomerPrice);
            this.tcMain.Controls.Add(this.tpConformanceRules);
            this.tcMain.Controls.Add(this.tpProductSearch);
            this.tcMain.Controls.Add(this.tcFatalErrors);
            this.tcMain.Controls.Add(this.tpAdditionalTests);
            resources.ApplyResources(this.tcMain, "tcMain");
            this.tcMain.ImageList = this.imageList1;
            this.tcMain.Name = "tcMain";
            this.tcMain.SelectedIndex = 0;
            // 
            // tpPricing
            // 
            this.tpPricing.Controls.Add(this.pricingResultsControl1);
            resources.ApplyResources(this.tpPricing, "tpPricing");
            this.tpPricing.Name = "tpPricing";
            this.tpPricing.UseVisualStyleBackColor = true;
            // 
            // pricingResultsControl1
            // 
            resources.ApplyResources(this.pricingResultsControl1, "pricingResultsControl1");
            this.pricingResultsControl1.Name = "pricingResultsControl1";
            // 
            // tpDrawing
            // 
            this.tpDrawing.Controls.Add(this.drawingResultsControl1);
            resources.ApplyResources(this.tpDrawing, "tpDrawing");
            this.tpDrawing.Name = "tpDrawing";
            this.tpDrawing.UseVisualStyleBackColor = true;
            // 
            // drawingResultsControl1
            // 
            resources.ApplyResources(this.drawingResultsControl1, "drawingResultsControl1");
            this.drawingResultsControl1.Name = "drawingResultsControl1";
            // 
            // tpBOM
            // 
            this.tpBOM.Controls.Add(this.bomResultsControl1);
            resources.ApplyResources(this.tpBOM, "tpBOM");
            this.tpBOM.Name = "tpBOM";
            this.tpBOM.UseVisualStyleBackColor = true;
            // 
            // bomResultsControl1
            // 
            resources.ApplyResources(this.bomResultsControl1, "bomResultsControl1");
            this.bomResultsControl1.Name = "bomResultsControl1";
            // 
            // tpPKAttributes
            // 
            this.tpPKAttributes.Controls.Add(this.pkConversionControl1);
            resources.ApplyResources(this.tpPKAttributes, "tpPKAttributes");
            this.tpPKAttributes.Name = "tpPKAttributes";
            this.tpPKAttributes.UseVisualStyleBackColor = true;
            // 
            // pkConversionControl1
            // 
            resources.ApplyResources(this.pkConversionControl1, "pkConversionControl1");
            this.pkConversionControl1.Name = "pkConversionControl1";
            // 
            // tpCustomerPrice
            // 
            this.tpCustomerPrice.Controls.Add(this.pricingResultsControlCustomer);
            resources.ApplyResources(this.tpCustomerPrice, "tpCustomerPrice");
            this.tpCustomerPrice.Name = "tpCustomerPrice";
            this.tpCustomerPrice.UseVisualStyleBackColor = true;
            // 
            // pricingResultsControlCustomer
            // 
            resources.ApplyResources(this.pricingResultsControlCustomer, "pricingResultsControlCustomer");
            this.pricingResultsControlCustomer.Name = "pricingResultsControlCustomer";
            // 
            // tpConformanceRules
            // 
            this.tpConformanceRules.Controls.Add(this.tcConformanceRulePKVersions);
            resources.ApplyResources(this.tpConformanceRules, "tpConformanceRules");
            this.tpConformanceRules.Name = "tpConformanceRules";
            this.tpConformanceRules.UseVisualStyleBackColor = true;
            // 
            // tcConformanceRulePKVersions
            // 
            this.tcConformanceRulePKVersions.Controls.Add(this.tpConformanceRulesPK1);
            this.tcConformanceRulePKVersions.Controls.Add(this.tpConformanceRulesPK2);
            resources.ApplyResources(this.tcConformanceRulePKVersions, "tcConformanceRulePKVersions");
            this.tcConformanceRulePKVersions.Name = "tcConformanceRulePKVersions";
            this.tcConformanceRulePKVersions.SelectedIndex = 0;
            // 
            // tpConformanceRulesPK1
            // 
            this.tpConformanceRulesPK1.Controls.Add(this.ctrlPKConformanceRulesOutputPK1);
            resources.ApplyResources(this.tpConformanceRulesPK1, "tpConformanceRulesPK1");
            this.tpConformanceRulesPK1.Name = "tpConformanceRulesPK1";
            this.tpConformanceRulesPK1.UseVisualStyleBackColor = true;
            // 
            // ctrlPKConformanceRulesOutputPK1
            // 
            resources.ApplyResources(this.ctrlPKConformanceRulesOutputPK1, "ctrlPKConformanceRulesOutputPK1");
            this.ctrlPKConformanceRulesOutputPK1.Name = "ctrlPKConformanceRulesOutputPK1";
            // 
            // tpConformanceRulesPK2
            // 
            this.tpConformanceRulesPK2.Controls.Add(this.ctrlPKConformanceRulesOutputPK2);
            resources.ApplyResources(this.tpConformanceRulesPK2, "tpConformanceRulesPK2");
            this.tpConformanceRulesPK2.Name = "tpConformanceRulesPK2";
            this.tpConformanceRulesPK2.UseVisualStyleBackColor = true;
            // 
            // ctrlPKConformanceRulesOutputPK2
            // 
            resources.ApplyResources(this.ctrlPKConformanceRulesOutputPK2, "ctrlPKConformanceRulesOutputPK2");
            this.ctrlPKConformanceRulesOutputPK2.Name = "ctrlPKConformanceRulesOutputPK2";
            // 
            // tpProductSearch
            // 
            this.tpProductSearch.Controls.Add(this.productSearchResultsControl1);
            resources.ApplyResources(this.tpProductSearch, "tpProductSearch");
            this.tpProductSearch.Name = "tpProductSearch";
            this.tpProductSearch.UseVisualStyleBackColor = true;
            // 
            // productSearchResultsControl1
            // 
            resources.ApplyResources(this.productSearchResultsControl1, "productSearchResultsControl1");
            this.productSearchResultsControl1.Name = "productSearchResultsControl1";
            // 
            // tcFatalErrors
            // 
            this.tcFatalErrors.Controls.Add(this.textData);
            resources.ApplyResources(this.tcFatalErrors, "tcFatalErrors");
            this.tcFatalErrors.Name = "tcFatalErrors";
            this.tcFatalErrors.UseVisualStyleBackColor = true;
            // 
            // textData
            // 
            this.textData.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.textData, "textData");
            this.textData.Name = "textData";
            this.textData.ReadOnly = true;
            // 
            // tpAdditionalTests
            //             
            this.tpAdditionalTests.Controls.Add(this.ctlMessageAndProgressBar);
            resources.ApplyResources(this.tpAdditionalTests, "tpAdditionalTests");
            this.tpAdditionalTests.Name = "tpAdditionalTests";
            this.tpAdditionalTests.UseVisualStyleBackColor = true;
            // 
            // ctlMessageAndProgressBar
            // 
            resources.ApplyResources(this.ctlMessageAndProgressBar, "ctlMessageAndProgressBar");
            this.ctlMessageAndProgressBar.Name = "ctlMessageAndProgressBar";
            // 
            // ResultsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tcMain);
            this.Name = "ResultsControl";
            this.tcMain.ResumeLayout(false);
            this.tpPricing.ResumeLayout(false);
            this.tpDrawing.ResumeLayout(false);
            this.tpBOM.ResumeLayout(false);
            this.tpPKAttributes.ResumeLayout(false);
            this.tpCustomerPrice.ResumeLayout(false);
            this.tpConformanceRules.ResumeLayout(false);
            this.tcConformanceRulePKVersions.ResumeLayout(false);
            this.tpConformanceRulesPK1.ResumeLayout(false);
            this.tpConformanceRulesPK2.ResumeLayout(false);
            this.tpProductSearch.ResumeLayout(false);
            this.tcFatalErrors.ResumeLayout(false);
            this.tpAdditionalTests.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Supplies the three images that every tab's ImageIndex (0, 1 or 2) refers to.
        /// </summary>
        private System.Windows.Forms.ImageList imageList1;
        private PricingResultsControl pricingResultsControl1;
        private BOMResultsControl bomResultsControl1;
        private DrawingResultsControl drawingResultsControl1;
        private PKConversionControl pkConversionControl1;
        private PricingResultsControl pricingResultsControlCustomer;
        private System.Windows.Forms.TabControl tcMain;
        private System.Windows.Forms.TabPage tpPricing;
        private System.Windows.Forms.TabPage tpDrawing;
        private System.Windows.Forms.TabPage tpBOM;
        private System.Windows.Forms.TabPage tpPKAttributes;
        private System.Windows.Forms.TabPage tpCustomerPrice;
        private System.Windows.Forms.TabPage tpConformanceRules;
        private ZALDETIA.CommonLibrary.PKConformanceRules.CtrlPKConformanceRulesOutput ctrlPKConformanceRulesOutputPK1;
        private System.Windows.Forms.TabControl tcConformanceRulePKVersions;
        private System.Windows.Forms.TabPage tpConformanceRulesPK1;
        private System.Windows.Forms.TabPage tpConformanceRulesPK2;
        private ZALDETIA.CommonLibrary.PKConformanceRules.CtrlPKConformanceRulesOutput ctrlPKConformanceRulesOutputPK2;
        /// <summary>
        /// Despite its prefix, this is a TabPage; it holds the read-only text box that displays
        /// data.ErrorMessage.
        /// </summary>
        private System.Windows.Forms.TabPage tcFatalErrors;
        private System.Windows.Forms.RichTextBox textData;
        private System.Windows.Forms.TabPage tpProductSearch;
        private ProductSearchResultsControl productSearchResultsControl1;
        private System.Windows.Forms.TabPage tpAdditionalTests;
        private MessageAndProgressBar ctlMessageAndProgressBar;
        private System.ComponentModel.IContainer components;


        /// <summary>
        /// These three flags are set once by InitControls and read by LoadData to decide which tab
        /// icons to update.
        /// </summary>
        private bool m_bExternalUser;
        private bool m_bShowCustomerData;
        private bool m_RunConformanceRules;
    }
}
