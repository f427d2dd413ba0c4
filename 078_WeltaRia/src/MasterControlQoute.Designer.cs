// MasterControlQoute.Designer: the designer's field declarations, one per control that InitializeComponent
// (MasterControlQoute.InitializeComponent.cs) creates, typed as it creates it (tsbtnPriceBook and
// tsmiGlobalInstallationCharges are declared in MasterControlQoute.cs). The class is still left out of the build (see
// the csproj).
namespace WeltaRia
{
    public partial class MasterControlQoute
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripFavorite;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem menuItem4;
        private System.Windows.Forms.MenuItem menuItem5;
        private System.Windows.Forms.ToolStripMenuItem saveAsFavoriteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem saveToQuotePreferencesToolStripMenuItem;
        private System.Windows.Forms.ToolStrip toolStripLineItems;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tsbnFavoriteProduct;
        private System.Windows.Forms.ToolStripButton tsbtnAdvanceWorkflow;
        private System.Windows.Forms.ToolStripButton tsbtnAttributeDisplay;
        private System.Windows.Forms.ToolStripButton tsbtnBuildMore;
        private System.Windows.Forms.ToolStripSplitButton tsbtnCAD;
        private System.Windows.Forms.ToolStripButton tsbtnCancelLine;
        private System.Windows.Forms.ToolStripButton tsbtnCopyLine;
        private System.Windows.Forms.ToolStripSplitButton tsbtnCopyLineSplit;
        private System.Windows.Forms.ToolStripButton tsbtnCustomerCancel;
        private System.Windows.Forms.ToolStripButton tsbtnDeleteLine;
        private System.Windows.Forms.ToolStripButton tsbtnDetailPageStatus;
        private System.Windows.Forms.ToolStripButton tsbtnDiscount;
        private System.Windows.Forms.ToolStripButton tsbtnDiscountCodes;
        private System.Windows.Forms.ToolStripButton tsbtnEditLine;
        private System.Windows.Forms.ToolStripButton tsbtnEditReturn;
        private System.Windows.Forms.ToolStripDropDownButton tsbtnGlobalChanges;
        private System.Windows.Forms.ToolStripButton tsbtnHeldItems;
        private System.Windows.Forms.ToolStripButton tsbtnImportCustomPricingFromExternalApp;
        private System.Windows.Forms.ToolStripSplitButton tsbtnInsertLine;
        private System.Windows.Forms.ToolStripButton tsbtnItemInfo;
        private System.Windows.Forms.ToolStripButton tsbtnManagedAccessories;
        private System.Windows.Forms.ToolStripButton tsbtnMyBuild;
        private System.Windows.Forms.ToolStripSplitButton tsbtnNewLine;
        private System.Windows.Forms.ToolStripButton tsbtnPreferences;
        private System.Windows.Forms.ToolStripButton tsbtnQuoteAttachments;
        private System.Windows.Forms.ToolStripButton tsbtnQuoteDiscounts;
        private System.Windows.Forms.ToolStripButton tsbtnQuotePromotions;
        private System.Windows.Forms.ToolStripButton tsbtnReloadWPF;
        private System.Windows.Forms.ToolStripButton tsbtnRunExternalCustomPricingApp;
        private System.Windows.Forms.ToolStripDropDownButton tsbtnScaledDrawing;
        private System.Windows.Forms.ToolStripButton tsbtnScheduleStatus;
        private System.Windows.Forms.ToolStripButton tsbtnServiceQuote;
        private System.Windows.Forms.ToolStripButton tsbtnTemplate;
        private System.Windows.Forms.ToolStripButton tsbtnTouchQuote;
        private System.Windows.Forms.ToolStripButton tsbtnTranslateQuote;
        private System.Windows.Forms.ToolStripButton tsbtnUpdateLineItems;
        private System.Windows.Forms.ToolStripButton tsbtnVerifyQuote;
        private System.Windows.Forms.ToolStripButton tsbtnViewAssessmentFields;
        private System.Windows.Forms.ToolStripButton tsbtnWarranty;
        private System.Windows.Forms.ToolStripMenuItem tsmiCADExport;
        private System.Windows.Forms.ToolStripMenuItem tsmiCADImport;
        private System.Windows.Forms.ToolStripMenuItem tsmiCopyAndInsert;
        private System.Windows.Forms.ToolStripMenuItem tsmiCopyToEnd;
        private System.Windows.Forms.ToolStripMenuItem tsmiEighthInchToOneFoot;
        private System.Windows.Forms.ToolStripMenuItem tsmiEighthInchToOneFootCopyToClipboard;
        private System.Windows.Forms.ToolStripMenuItem tsmiEighthInchToOneFootSave;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalAddVA;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalChanges;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalChangesFindAndReplace;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalChangesProductSearch;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalLineItemInfo;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalPricingChanges;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalRenumber;
        private System.Windows.Forms.ToolStripMenuItem tsmiGlobalSeriesChanges;
        private System.Windows.Forms.ToolStripMenuItem tsmiHalfInchToOneFoot;
        private System.Windows.Forms.ToolStripMenuItem tsmiHalfInchToOneFootCopyToClipboard;
        private System.Windows.Forms.ToolStripMenuItem tsmiHalfInchToOneFootSave;
        private System.Windows.Forms.ToolStripMenuItem tsmiQuarterInchToOneFoot;
        private System.Windows.Forms.ToolStripMenuItem tsmiQuarterInchToOneFootCopyToClipboard;
        private System.Windows.Forms.ToolStripMenuItem tsmiQuarterInchToOneFootSave;
    }
}
