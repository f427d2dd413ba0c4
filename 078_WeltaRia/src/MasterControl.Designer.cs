using WeltaRia.ProgrammingPoints;
namespace WeltaRia
{
    partial class MasterControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterControl));
            this.notesControl1 = new NotesControl();
            this.setupChargesControl1 = new SetupChargesControl();
            this.masterControlQuoteResponse1 = new MasterControlQuoteResponse();
            this.masterControlQoute1 = new MasterControlQoute();
            this.quoteHeaderControl21 = new QuoteHeaderControl2();
            this.quoteHeaderControl1 = new QuoteHeaderControl();
            this.m_tcMasterTabControl = new System.Windows.Forms.TabControl();
            this.tpDummy = new System.Windows.Forms.TabPage();
            this.m_tcMasterTabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // notesControl1
            // 
            resources.ApplyResources(this.notesControl1, "notesControl1");
            this.notesControl1.Name = "notesControl1";
            this.notesControl1.NoteLocation = ZALDETIA.CommonLibrary.QuoteNoteControlLocation.QuoteStatus;
            // 
            // setupChargesControl1
            // 
            resources.ApplyResources(this.setupChargesControl1, "setupChargesControl1");
            this.setupChargesControl1.Name = "setupChargesControl1";
            // 
            // masterControlQuoteResponse1
            // 
            resources.ApplyResources(this.masterControlQuoteResponse1, "masterControlQuoteResponse1");
            this.masterControlQuoteResponse1.Name = "masterControlQuoteResponse1";
            this.masterControlQuoteResponse1.ProgrammingPoints = null;
            // 
            // masterControlQoute1
            // 
            this.masterControlQoute1.CalculateSetupCharges = null;
            resources.ApplyResources(this.masterControlQoute1, "masterControlQoute1");
            this.masterControlQoute1.Name = "masterControlQoute1";
            this.masterControlQoute1.OnRefreshLines = null;
            this.masterControlQoute1.OpenFromOrderHoldForm = false;
            this.masterControlQoute1.ReadOnly = false;
            this.masterControlQoute1.RefreshSetupCharges = null;
            // 
            // quoteHeaderControl21
            // 
            resources.ApplyResources(this.quoteHeaderControl21, "quoteHeaderControl21");
            this.quoteHeaderControl21.Name = "quoteHeaderControl21";
            this.quoteHeaderControl21.Quote = null;
            // 
            // quoteHeaderControl1
            // 
            this.quoteHeaderControl1.AlternateProgrammingPoints = null;
            this.quoteHeaderControl1.CalculateSetupCharges = null;
            resources.ApplyResources(this.quoteHeaderControl1, "quoteHeaderControl1");
            this.quoteHeaderControl1.EnableJobInfo = null;
            this.quoteHeaderControl1.Name = "quoteHeaderControl1";
            this.quoteHeaderControl1.PreloadedBaseQuoteHeader = null;
            this.quoteHeaderControl1.QuoteHeaderComment = "";
            this.quoteHeaderControl1.RefreshSetupCharges = null;
            this.quoteHeaderControl1.UsePreloadedBaseQuoteHeader = false;
            // 
            // m_tcMasterTabControl
            // 
            this.m_tcMasterTabControl.AllowDrop = true;
            this.m_tcMasterTabControl.Controls.Add(this.tpDummy);
            resources.ApplyResources(this.m_tcMasterTabControl, "m_tcMasterTabControl");
            this.m_tcMasterTabControl.Name = "m_tcMasterTabControl";
            this.m_tcMasterTabControl.SelectedIndex = 0;
            this.m_tcMasterTabControl.SelectedIndexChanged += new System.EventHandler(this.m_tcMasterTabControl_SelectedIndexChanged);
            this.m_tcMasterTabControl.DragOver += new System.Windows.Forms.DragEventHandler(this.m_tcMasterTabControl_DragOver);
            this.m_tcMasterTabControl.MouseDown += new System.Windows.Forms.MouseEventHandler(this.m_tcMasterTabControl_MouseDown);
            this.m_tcMasterTabControl.MouseMove += new System.Windows.Forms.MouseEventHandler(this.m_tcMasterTabControl_MouseMove);
            // 
            // tpDummy
            // 
            resources.ApplyResources(this.tpDummy, "tpDummy");
            this.tpDummy.Name = "tpDummy";
            this.tpDummy.UseVisualStyleBackColor = true;
            // 
            // MasterControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_tcMasterTabControl);
            this.Controls.Add(this.notesControl1);
            this.Controls.Add(this.setupChargesControl1);
            this.Controls.Add(this.masterControlQuoteResponse1);
            this.Controls.Add(this.masterControlQoute1);
            this.Controls.Add(this.quoteHeaderControl21);
            this.Controls.Add(this.quoteHeaderControl1);
            this.Name = "MasterControl";
            this.m_tcMasterTabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl m_tcMasterTabControl;
        private QuoteHeaderControl quoteHeaderControl1;
        private QuoteHeaderControl2 quoteHeaderControl21;
        private MasterControlQoute masterControlQoute1;
        private MasterControlQuoteResponse masterControlQuoteResponse1;
        private MasterControlQuoteHistory relatedQuotesControl;
        private QuoteHistory quoteHistory1;
        private ViewDiscountsControl viewDiscountsControl1;
        private FaxStatusControl faxStatusControl1;
        private SetupChargesControl setupChargesControl1;
        private NotesControl notesControl1;
        private ZALDETIA.CommonLibrary.QuoteTabs m_ePreviousTab;
        private WorkflowQueueControl workflowQueueControl1;
        private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
        private WeltaRia.ExtraPricing.AExtraPricing oExtraPricing;
        private ZALDETIA.HelperClasses.QuoteBasedPricing oExtraPricingQuote;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private CustomItemsControl customItemsControl;

        private AProgrammingPoints m_oProgrammingPoints;
        private ZALDETIA.GeneralUI.ctlTemplateInfo ctlTemplateInfo1;
        private ZALDETIA.WorkflowProject.WorkflowHelper m_oWFHelper;
        private MasterControlQuoteBillingInfo masterControlQuoteBillingInfo1;
        private ZALDETIA.CenterpointUI.ProjectDataControl m_oProjectsDataControl;

        private bool m_bInitializationComplete;
        private System.Windows.Forms.TabPage tpDummy;
        private ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay ctlQuoteDealerVendorDisplay;

        private ZALDETIA.CenterpointUI.QuotePurchasingControl ctrlQuotePurchasing;

        private bool m_bDisplayQuoteDirtyForHistory;
        private ZALDETIA.CommonLibrary.QuoteNoteControlLocation m_eLastModifiedQuoteNotesLocation;
        private ZALDETIA.CenterpointUI.CustomOrderVerificationControl m_oOrderVerificationControl;
        private bool m_bDisplayingQuote;

        private bool m_bTabIndexAutoChanged;
        private bool bLineItemEditFromQuoteCustomItems = false;

        private LineItemHeaderGrid m_oLineItemAdditionalData;
    }
}
