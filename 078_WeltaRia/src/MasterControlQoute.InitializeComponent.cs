/*
 * Sets up the quote line-item toolbar and its favorite context menu, and holds helpers that its
 * handlers call. The managed accessories dialog is created from a configured assembly and class,
 * or from a built-in form when that fails. Dealer callback checks and saves go to either
 * RemoteDataAccessSQL or RemoteDataAccess, depending on whether the user is a manufacturer. A
 * vendor service line is edited by asking the vendor side to copy it, then putting the returned
 * line where the old one was.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.QuoteManagement;
using ZALDETIA.StockUnitConfigurator;
using ZALDETIA.User;


using Button = System.Windows.Forms.Button;
using CheckBox = System.Windows.Forms.CheckBox;
using Exception = System.Exception;
using MenuItem = System.Windows.Forms.MenuItem;
using TextBox = System.Windows.Forms.TextBox;
using HorizontalAlignment = System.Windows.Forms.HorizontalAlignment;
using WeltaRia.WebCommon;
using WeltaRia;
using WeltaRia.CenterpointQuoteControlsResources;
using System.Windows.Input;
using Keyboard = System.Windows.Input.Keyboard;
using ComboBox = System.Windows.Forms.ComboBox;

namespace WeltaRia
{
    public partial class MasterControlQoute : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Text, images and layout come from the resx through ApplyResources, so changing a caption
        /// or icon means editing resources, not this code. The order in AddRange sets the
        /// left-to-right order of the toolbar buttons, and every toolbar button reaches code
        /// through the single ItemClicked handler. Layout stays suspended until all properties are
        /// set, then resumes once at the end.
        /// </summary>
        private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterControlQoute));
			this.toolStripLineItems = new System.Windows.Forms.ToolStrip();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.tsbtnTouchQuote = new System.Windows.Forms.ToolStripButton();
			this.tsbtnNewLine = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbtnMyBuild = new System.Windows.Forms.ToolStripButton();
			this.tsbtnBuildMore = new System.Windows.Forms.ToolStripButton();
			this.tsbtnInsertLine = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbtnQuotePromotions = new System.Windows.Forms.ToolStripButton();
			this.tsbtnEditLine = new System.Windows.Forms.ToolStripButton();
			this.tsbtnEditReturn = new System.Windows.Forms.ToolStripButton();
			this.tsbtnDeleteLine = new System.Windows.Forms.ToolStripButton();
			this.tsbtnCopyLine = new System.Windows.Forms.ToolStripButton();
			this.tsbtnCopyLineSplit = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbtnCancelLine = new System.Windows.Forms.ToolStripButton();
			this.tsbtnCustomerCancel = new System.Windows.Forms.ToolStripButton();
			this.tsbtnItemInfo = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbtnCAD = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbtnPreferences = new System.Windows.Forms.ToolStripButton();
			this.tsbtnGlobalChanges = new System.Windows.Forms.ToolStripDropDownButton();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbtnDiscount = new System.Windows.Forms.ToolStripButton();
			this.tsbtnQuoteDiscounts = new System.Windows.Forms.ToolStripButton();
			this.tsbtnDiscountCodes = new System.Windows.Forms.ToolStripButton();
			this.tsbtnScaledDrawing = new System.Windows.Forms.ToolStripDropDownButton();
			this.tsbtnScheduleStatus = new System.Windows.Forms.ToolStripButton();
			this.tsbtnDetailPageStatus = new System.Windows.Forms.ToolStripButton();
			this.tsbtnManagedAccessories = new System.Windows.Forms.ToolStripButton();
			this.tsbtnAttributeDisplay = new System.Windows.Forms.ToolStripButton();
			this.tsbtnQuoteAttachments = new System.Windows.Forms.ToolStripButton();
			this.tsbtnViewAssessmentFields = new System.Windows.Forms.ToolStripButton();
			this.tsbnFavoriteProduct = new System.Windows.Forms.ToolStripButton();
			this.tsbtnUpdateLineItems = new System.Windows.Forms.ToolStripButton();
			this.tsbtnPriceBook = new System.Windows.Forms.ToolStripButton();
			this.tsbtnVerifyQuote = new System.Windows.Forms.ToolStripButton();
			this.tsbtnAdvanceWorkflow = new System.Windows.Forms.ToolStripButton();
			this.tsbtnServiceQuote = new System.Windows.Forms.ToolStripButton();
			this.tsbtnWarranty = new System.Windows.Forms.ToolStripButton();
			this.tsbtnHeldItems = new System.Windows.Forms.ToolStripButton();
			this.tsbtnTemplate = new System.Windows.Forms.ToolStripButton();
			this.tsbtnTranslateQuote = new System.Windows.Forms.ToolStripButton();
			this.tsbtnReloadWPF = new System.Windows.Forms.ToolStripButton();
			this.tsbtnRunExternalCustomPricingApp = new System.Windows.Forms.ToolStripButton();
			this.tsbtnImportCustomPricingFromExternalApp = new System.Windows.Forms.ToolStripButton();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.menuItem3 = new System.Windows.Forms.MenuItem();
			this.menuItem4 = new System.Windows.Forms.MenuItem();
			this.menuItem5 = new System.Windows.Forms.MenuItem();
			this.tsmiCADExport = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiCADImport = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalAddVA = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalChanges = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalChangesFindAndReplace = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalRenumber = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalInstallationCharges = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalLineItemInfo = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalPricingChanges = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalSeriesChanges = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiGlobalChangesProductSearch = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiHalfInchToOneFoot = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiHalfInchToOneFootCopyToClipboard = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiHalfInchToOneFootSave = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiQuarterInchToOneFoot = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiQuarterInchToOneFootCopyToClipboard = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiQuarterInchToOneFootSave = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiEighthInchToOneFoot = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiEighthInchToOneFootCopyToClipboard = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiEighthInchToOneFootSave = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiCopyToEnd = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmiCopyAndInsert = new System.Windows.Forms.ToolStripMenuItem();
			this.contextMenuStripFavorite = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.saveAsFavoriteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.saveToQuotePreferencesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripLineItems.SuspendLayout();
			this.contextMenuStripFavorite.SuspendLayout();
			this.SuspendLayout();
			// 
			// toolStripLineItems
			// 
			this.toolStripLineItems.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripLineItems.ImageList = this.imageList1;
			this.toolStripLineItems.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnTouchQuote,
            this.tsbtnNewLine,
            this.tsbtnMyBuild,
            this.tsbtnBuildMore,
            this.tsbtnInsertLine,
            this.tsbtnQuotePromotions,
            this.tsbtnEditLine,
            this.tsbtnEditReturn,
            this.tsbtnDeleteLine,
            this.tsbtnCopyLine,
            this.tsbtnCopyLineSplit,
            this.tsbtnCancelLine,
            this.tsbtnCustomerCancel,
            this.tsbtnItemInfo,
            this.toolStripSeparator1,
            this.tsbtnCAD,
            this.tsbtnPreferences,
            this.tsbtnGlobalChanges,
            this.toolStripSeparator2,
            this.tsbtnDiscount,
            this.tsbtnQuoteDiscounts,
            this.tsbtnDiscountCodes,
            this.tsbtnScaledDrawing,
            this.tsbtnScheduleStatus,
            this.tsbtnDetailPageStatus,
            this.tsbtnManagedAccessories,
            this.tsbtnAttributeDisplay,
            this.tsbtnQuoteAttachments,
            this.tsbtnViewAssessmentFields,
            this.tsbnFavoriteProduct,
            this.tsbtnUpdateLineItems,
            this.tsbtnPriceBook,
            this.tsbtnVerifyQuote,
            this.tsbtnAdvanceWorkflow,
            this.tsbtnServiceQuote,
            this.tsbtnWarranty,
            this.tsbtnHeldItems,
            this.tsbtnTemplate,
            this.tsbtnTranslateQuote,
            this.tsbtnReloadWPF,
            this.tsbtnRunExternalCustomPricingApp,
            this.tsbtnImportCustomPricingFromExternalApp});
			resources.ApplyResources(this.toolStripLineItems, "toolStripLineItems");
			this.toolStripLineItems.Name = "toolStripLineItems";
			this.toolStripLineItems.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStripLineItems_ItemClicked);
			this.toolStripLineItems.MouseDown += new System.Windows.Forms.MouseEventHandler(this.toolStripLineItems_MouseDown);
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "");
			this.imageList1.Images.SetKeyName(1, "");
			this.imageList1.Images.SetKeyName(2, "");
			this.imageList1.Images.SetKeyName(3, "");
			this.imageList1.Images.SetKeyName(4, "");
			this.imageList1.Images.SetKeyName(5, "");
			this.imageList1.Images.SetKeyName(6, "");
			this.imageList1.Images.SetKeyName(7, "");
			this.imageList1.Images.SetKeyName(8, "");
			this.imageList1.Images.SetKeyName(9, "");
			this.imageList1.Images.SetKeyName(10, "XPWip.ico");
			this.imageList1.Images.SetKeyName(11, "XPQuoteAttributes.ico");
			this.imageList1.Images.SetKeyName(12, "ManageAcc.ico");
			this.imageList1.Images.SetKeyName(13, "NoManageAcc2.ico");
			this.imageList1.Images.SetKeyName(14, "");
			this.imageList1.Images.SetKeyName(15, "XPReturnQuote.ico");
			this.imageList1.Images.SetKeyName(16, "XPPriceBook.ico");
			this.imageList1.Images.SetKeyName(17, "XPRubberStamp.ico");
			this.imageList1.Images.SetKeyName(18, "XPAttachment.ico");
			this.imageList1.Images.SetKeyName(19, "XPArrowUp.ico");
			this.imageList1.Images.SetKeyName(20, "XPArrowDown.ico");
			this.imageList1.Images.SetKeyName(21, "XPServiceOrderAdd.ico");
			this.imageList1.Images.SetKeyName(22, "XPWarrantyInfo.ico");
			this.imageList1.Images.SetKeyName(23, "");
			this.imageList1.Images.SetKeyName(24, "import_icon_16x16.png");
			this.imageList1.Images.SetKeyName(25, "XPTemplateQuote.ico");
			this.imageList1.Images.SetKeyName(26, "XPHeldItems.ico");
			this.imageList1.Images.SetKeyName(27, "XPTranslate.ico");
			this.imageList1.Images.SetKeyName(28, "GarbageCan.ico");
			// 
			// tsbtnTouchQuote
			// 
			this.tsbtnTouchQuote.Name = "tsbtnTouchQuote";
			resources.ApplyResources(this.tsbtnTouchQuote, "tsbtnTouchQuote");
			// 
			// tsbtnNewLine
			// 
			resources.ApplyResources(this.tsbtnNewLine, "tsbtnNewLine");
			this.tsbtnNewLine.Name = "tsbtnNewLine";
			// 
			// tsbtnBuildMore
			// 
			resources.ApplyResources(this.tsbtnBuildMore, "tsbtnBuildMore");
			this.tsbtnBuildMore.Name = "tsbtnBuildMore";
			// 
			// tsbtnMyBuild
			// 
			resources.ApplyResources(this.tsbtnMyBuild, "tsbtnMyBuild");
			this.tsbtnMyBuild.Name = "tsbtnMyBuild";
			// 
			// tsbtnInsertLine
			// 
			resources.ApplyResources(this.tsbtnInsertLine, "tsbtnInsertLine");
			this.tsbtnInsertLine.Name = "tsbtnInsertLine";
			// 
			// tsbtnQuotePromotions
			// 
			resources.ApplyResources(this.tsbtnQuotePromotions, "tsbtnQuotePromotions");
			this.tsbtnQuotePromotions.Name = "tsbtnQuotePromotions";
			// 
			// tsbtnEditLine
			// 
			resources.ApplyResources(this.tsbtnEditLine, "tsbtnEditLine");
			this.tsbtnEditLine.Name = "tsbtnEditLine";
			// 
			// tsbtnEditReturn
			// 
			this.tsbtnEditReturn.Name = "tsbtnEditReturn";
			resources.ApplyResources(this.tsbtnEditReturn, "tsbtnEditReturn");
			// 
			// tsbtnDeleteLine
			// 
			resources.ApplyResources(this.tsbtnDeleteLine, "tsbtnDeleteLine");
			this.tsbtnDeleteLine.Name = "tsbtnDeleteLine";
			// 
			// tsbtnCopyLine
			// 
			resources.ApplyResources(this.tsbtnCopyLine, "tsbtnCopyLine");
			this.tsbtnCopyLine.Name = "tsbtnCopyLine";
			// 
			// tsbtnCopyLineSplit
			// 
			resources.ApplyResources(this.tsbtnCopyLineSplit, "tsbtnCopyLineSplit");
			this.tsbtnCopyLineSplit.Name = "tsbtnCopyLineSplit";
			// 
			// tsbtnCancelLine
			// 
			resources.ApplyResources(this.tsbtnCancelLine, "tsbtnCancelLine");
			this.tsbtnCancelLine.Name = "tsbtnCancelLine";
			// 
			// tsbtnCustomerCancel
			// 
			resources.ApplyResources(this.tsbtnCustomerCancel, "tsbtnCustomerCancel");
			this.tsbtnCustomerCancel.Name = "tsbtnCustomerCancel";
			// 
			// tsbtnItemInfo
			// 
			resources.ApplyResources(this.tsbtnItemInfo, "tsbtnItemInfo");
			this.tsbtnItemInfo.Name = "tsbtnItemInfo";
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
			// 
			// tsbtnCAD
			// 
			resources.ApplyResources(this.tsbtnCAD, "tsbtnCAD");
			this.tsbtnCAD.Name = "tsbtnCAD";
			// 
			// tsbtnPreferences
			// 
			resources.ApplyResources(this.tsbtnPreferences, "tsbtnPreferences");
			this.tsbtnPreferences.Name = "tsbtnPreferences";
			// 
			// tsbtnGlobalChanges
			// 
			resources.ApplyResources(this.tsbtnGlobalChanges, "tsbtnGlobalChanges");
			this.tsbtnGlobalChanges.Name = "tsbtnGlobalChanges";
			// 
			// toolStripSeparator2
			// 
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
			// 
			// tsbtnDiscount
			// 
			resources.ApplyResources(this.tsbtnDiscount, "tsbtnDiscount");
			this.tsbtnDiscount.Name = "tsbtnDiscount";
			// 
			// tsbtnQuoteDiscounts
			// 
			resources.ApplyResources(this.tsbtnQuoteDiscounts, "tsbtnQuoteDiscounts");
			this.tsbtnQuoteDiscounts.Name = "tsbtnQuoteDiscounts";
			// 
			// tsbtnDiscountCodes
			// 
			resources.ApplyResources(this.tsbtnDiscountCodes, "tsbtnDiscountCodes");
			this.tsbtnDiscountCodes.Name = "tsbtnDiscountCodes";
			// 
			// tsbtnScaledDrawing
			// 
			resources.ApplyResources(this.tsbtnScaledDrawing, "tsbtnScaledDrawing");
			this.tsbtnScaledDrawing.Name = "tsbtnScaledDrawing";
			// 
			// tsbtnScheduleStatus
			// 
			resources.ApplyResources(this.tsbtnScheduleStatus, "tsbtnScheduleStatus");
			this.tsbtnScheduleStatus.Name = "tsbtnScheduleStatus";
			// 
			// tsbtnDetailPageStatus
			// 
			resources.ApplyResources(this.tsbtnDetailPageStatus, "tsbtnDetailPageStatus");
			this.tsbtnDetailPageStatus.Name = "tsbtnDetailPageStatus";
			// 
			// tsbtnManagedAccessories
			// 
			resources.ApplyResources(this.tsbtnManagedAccessories, "tsbtnManagedAccessories");
			this.tsbtnManagedAccessories.Name = "tsbtnManagedAccessories";
			// 
			// tsbtnAttributeDisplay
			// 
			resources.ApplyResources(this.tsbtnAttributeDisplay, "tsbtnAttributeDisplay");
			this.tsbtnAttributeDisplay.Name = "tsbtnAttributeDisplay";
			// 
			// tsbtnQuoteAttachments
			// 
			resources.ApplyResources(this.tsbtnQuoteAttachments, "tsbtnQuoteAttachments");
			this.tsbtnQuoteAttachments.Name = "tsbtnQuoteAttachments";
			// 
			// tsbtnViewAssessmentFields
			// 
			resources.ApplyResources(this.tsbtnViewAssessmentFields, "tsbtnViewAssessmentFields");
			this.tsbtnViewAssessmentFields.Name = "tsbtnViewAssessmentFields";
			// 
			// tsbnFavoriteProduct
			// 
			resources.ApplyResources(this.tsbnFavoriteProduct, "tsbnFavoriteProduct");
			this.tsbnFavoriteProduct.Name = "tsbnFavoriteProduct";
			// 
			// tsbtnUpdateLineItems
			// 
			resources.ApplyResources(this.tsbtnUpdateLineItems, "tsbtnUpdateLineItems");
			this.tsbtnUpdateLineItems.Name = "tsbtnUpdateLineItems";
			// 
			// tsbtnPriceBook
			// 
			resources.ApplyResources(this.tsbtnPriceBook, "tsbtnPriceBook");
			this.tsbtnPriceBook.Name = "tsbtnPriceBook";
			// 
			// tsbtnVerifyQuote
			// 
			resources.ApplyResources(this.tsbtnVerifyQuote, "tsbtnVerifyQuote");
			this.tsbtnVerifyQuote.Name = "tsbtnVerifyQuote";
			// 
			// tsbtnAdvanceWorkflow
			// 
			resources.ApplyResources(this.tsbtnAdvanceWorkflow, "tsbtnAdvanceWorkflow");
			this.tsbtnAdvanceWorkflow.Name = "tsbtnAdvanceWorkflow";
			// 
			// tsbtnServiceQuote
			// 
			resources.ApplyResources(this.tsbtnServiceQuote, "tsbtnServiceQuote");
			this.tsbtnServiceQuote.Name = "tsbtnServiceQuote";
			// 
			// tsbtnWarranty
			// 
			resources.ApplyResources(this.tsbtnWarranty, "tsbtnWarranty");
			this.tsbtnWarranty.Name = "tsbtnWarranty";
			// 
			// tsbtnHeldItems
			// 
			resources.ApplyResources(this.tsbtnHeldItems, "tsbtnHeldItems");
			this.tsbtnHeldItems.Name = "tsbtnHeldItems";
			// 
			// tsbtnTemplate
			// 
			resources.ApplyResources(this.tsbtnTemplate, "tsbtnTemplate");
			this.tsbtnTemplate.Name = "tsbtnTemplate";
			// 
			// tsbtnTranslateQuote
			// 
			resources.ApplyResources(this.tsbtnTranslateQuote, "tsbtnTranslateQuote");
			this.tsbtnTranslateQuote.Name = "tsbtnTranslateQuote";
			// 
			// tsbtnReloadWPF
			// 
			this.tsbtnReloadWPF.Name = "tsbtnReloadWPF";
			resources.ApplyResources(this.tsbtnReloadWPF, "tsbtnReloadWPF");
			// 
			// tsbtnRunExternalCustomPricingApp
			// 
			this.tsbtnRunExternalCustomPricingApp.Name = "tsbtnRunExternalCustomPricingApp";
			resources.ApplyResources(this.tsbtnRunExternalCustomPricingApp, "tsbtnRunExternalCustomPricingApp");
			// 
			// tsbtnImportCustomPricingFromExternalApp
			// 
			this.tsbtnImportCustomPricingFromExternalApp.Name = "tsbtnImportCustomPricingFromExternalApp";
			resources.ApplyResources(this.tsbtnImportCustomPricingFromExternalApp, "tsbtnImportCustomPricingFromExternalApp");
			// 
			// menuItem1
			// 
			this.menuItem1.Index = -1;
			resources.ApplyResources(this.menuItem1, "menuItem1");
			// 
			// menuItem2
			// 
			this.menuItem2.Index = -1;
			resources.ApplyResources(this.menuItem2, "menuItem2");
			// 
			// menuItem3
			// 
			this.menuItem3.Index = -1;
			resources.ApplyResources(this.menuItem3, "menuItem3");
			// 
			// menuItem4
			// 
			this.menuItem4.Index = -1;
			resources.ApplyResources(this.menuItem4, "menuItem4");
			// 
			// menuItem5
			// 
			this.menuItem5.Index = -1;
			resources.ApplyResources(this.menuItem5, "menuItem5");
			// 
			// tsmiCADExport
			// 
			this.tsmiCADExport.Name = "tsmiCADExport";
			resources.ApplyResources(this.tsmiCADExport, "tsmiCADExport");
			// 
			// tsmiCADImport
			// 
			this.tsmiCADImport.Name = "tsmiCADImport";
			resources.ApplyResources(this.tsmiCADImport, "tsmiCADImport");
			// 
			// tsmiGlobalAddVA
			// 
			this.tsmiGlobalAddVA.Name = "tsmiGlobalAddVA";
			resources.ApplyResources(this.tsmiGlobalAddVA, "tsmiGlobalAddVA");
			// 
			// tsmiGlobalChanges
			// 
			this.tsmiGlobalChanges.Name = "tsmiGlobalChanges";
			resources.ApplyResources(this.tsmiGlobalChanges, "tsmiGlobalChanges");
			// 
			// tsmiGlobalChangesFindAndReplace
			// 
			this.tsmiGlobalChangesFindAndReplace.Name = "tsmiGlobalChangesFindAndReplace";
			resources.ApplyResources(this.tsmiGlobalChangesFindAndReplace, "tsmiGlobalChangesFindAndReplace");
			// 
			// tsmiGlobalRenumber
			// 
			this.tsmiGlobalRenumber.Name = "tsmiGlobalRenumber";
			resources.ApplyResources(this.tsmiGlobalRenumber, "tsmiGlobalRenumber");
			// 
			// tsmiGlobalInstallationCharges
			// 
			this.tsmiGlobalInstallationCharges.Name = "tsmiGlobalInstallationCharges";
			resources.ApplyResources(this.tsmiGlobalInstallationCharges, "tsmiGlobalInstallationCharges");
			// 
			// tsmiGlobalLineItemInfo
			// 
			this.tsmiGlobalLineItemInfo.Name = "tsmiGlobalLineItemInfo";
			resources.ApplyResources(this.tsmiGlobalLineItemInfo, "tsmiGlobalLineItemInfo");
			// 
			// tsmiGlobalPricingChanges
			// 
			this.tsmiGlobalPricingChanges.Name = "tsmiGlobalPricingChanges";
			resources.ApplyResources(this.tsmiGlobalPricingChanges, "tsmiGlobalPricingChanges");
			// 
			// tsmiGlobalSeriesChanges
			// 
			this.tsmiGlobalSeriesChanges.Name = "tsmiGlobalSeriesChanges";
			resources.ApplyResources(this.tsmiGlobalSeriesChanges, "tsmiGlobalSeriesChanges");
			// 
			// tsmiGlobalChangesProductSearch
			// 
			this.tsmiGlobalChangesProductSearch.Name = "tsmiGlobalChangesProductSearch";
			resources.ApplyResources(this.tsmiGlobalChangesProductSearch, "tsmiGlobalChangesProductSearch");
			// 
			// tsmiHalfInchToOneFoot
			// 
			this.tsmiHalfInchToOneFoot.Name = "tsmiHalfInchToOneFoot";
			resources.ApplyResources(this.tsmiHalfInchToOneFoot, "tsmiHalfInchToOneFoot");
			// 
			// tsmiHalfInchToOneFootCopyToClipboard
			// 
			this.tsmiHalfInchToOneFootCopyToClipboard.Name = "tsmiHalfInchToOneFootCopyToClipboard";
			resources.ApplyResources(this.tsmiHalfInchToOneFootCopyToClipboard, "tsmiHalfInchToOneFootCopyToClipboard");
			// 
			// tsmiHalfInchToOneFootSave
			// 
			this.tsmiHalfInchToOneFootSave.Name = "tsmiHalfInchToOneFootSave";
			resources.ApplyResources(this.tsmiHalfInchToOneFootSave, "tsmiHalfInchToOneFootSave");
			// 
			// tsmiQuarterInchToOneFoot
			// 
			this.tsmiQuarterInchToOneFoot.Name = "tsmiQuarterInchToOneFoot";
			resources.ApplyResources(this.tsmiQuarterInchToOneFoot, "tsmiQuarterInchToOneFoot");
			// 
			// tsmiQuarterInchToOneFootCopyToClipboard
			// 
			this.tsmiQuarterInchToOneFootCopyToClipboard.Name = "tsmiQuarterInchToOneFootCopyToClipboard";
			resources.ApplyResources(this.tsmiQuarterInchToOneFootCopyToClipboard, "tsmiQuarterInchToOneFootCopyToClipboard");
			// 
			// tsmiQuarterInchToOneFootSave
			// 
			this.tsmiQuarterInchToOneFootSave.Name = "tsmiQuarterInchToOneFootSave";
			resources.ApplyResources(this.tsmiQuarterInchToOneFootSave, "tsmiQuarterInchToOneFootSave");
			// 
			// tsmiEighthInchToOneFoot
			// 
			this.tsmiEighthInchToOneFoot.Name = "tsmiEighthInchToOneFoot";
			resources.ApplyResources(this.tsmiEighthInchToOneFoot, "tsmiEighthInchToOneFoot");
			// 
			// tsmiEighthInchToOneFootCopyToClipboard
			// 
			this.tsmiEighthInchToOneFootCopyToClipboard.Name = "tsmiEighthInchToOneFootCopyToClipboard";
			resources.ApplyResources(this.tsmiEighthInchToOneFootCopyToClipboard, "tsmiEighthInchToOneFootCopyToClipboard");
			// 
			// tsmiEighthInchToOneFootSave
			// 
			this.tsmiEighthInchToOneFootSave.Name = "tsmiEighthInchToOneFootSave";
			resources.ApplyResources(this.tsmiEighthInchToOneFootSave, "tsmiEighthInchToOneFootSave");
			// 
			// tsmiCopyToEnd
			// 
			this.tsmiCopyToEnd.Name = "tsmiCopyToEnd";
			resources.ApplyResources(this.tsmiCopyToEnd, "tsmiCopyToEnd");
			// 
			// tsmiCopyAndInsert
			// 
			this.tsmiCopyAndInsert.Name = "tsmiCopyAndInsert";
			resources.ApplyResources(this.tsmiCopyAndInsert, "tsmiCopyAndInsert");
			// 
			// contextMenuStripFavorite
			// 
			this.contextMenuStripFavorite.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.saveAsFavoriteToolStripMenuItem,
            this.saveToQuotePreferencesToolStripMenuItem});
			this.contextMenuStripFavorite.Name = "contextMenuStripFavorite";
			resources.ApplyResources(this.contextMenuStripFavorite, "contextMenuStripFavorite");
			this.contextMenuStripFavorite.Opened += new System.EventHandler(this.contextMenuStripFavorite_Opened);
			// 
			// saveAsFavoriteToolStripMenuItem
			// 
			this.saveAsFavoriteToolStripMenuItem.Name = "saveAsFavoriteToolStripMenuItem";
			resources.ApplyResources(this.saveAsFavoriteToolStripMenuItem, "saveAsFavoriteToolStripMenuItem");
			this.saveAsFavoriteToolStripMenuItem.Click += new System.EventHandler(this.saveAsFavoriteToolStripMenuItem_Click);
			// 
			// saveToQuotePreferencesToolStripMenuItem
			// 
			this.saveToQuotePreferencesToolStripMenuItem.Name = "saveToQuotePreferencesToolStripMenuItem";
			resources.ApplyResources(this.saveToQuotePreferencesToolStripMenuItem, "saveToQuotePreferencesToolStripMenuItem");
			this.saveToQuotePreferencesToolStripMenuItem.Click += new System.EventHandler(this.saveToQuotePreferencesToolStripMenuItem_Click);
			// 
			// MasterControlQoute
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "MasterControlQoute";
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.MasterControlQoute_Paint);
			this.toolStripLineItems.ResumeLayout(false);
			this.toolStripLineItems.PerformLayout();
			this.contextMenuStripFavorite.ResumeLayout(false);
			this.ResumeLayout(false);

		}

        /// <summary>
        /// Create the the custom managed accessories control
        /// If one is not defined then create the default one in quote management
        /// </summary>
        private IManagedAccessories CreateCustomManagedAccessoriesForm(Icon AppIcon, bool IsPOView)
        {
            // Both config strings must be non-empty to try the custom class; otherwise the
            // built-in form is used.
            IManagedAccessories newManagedAccessories = null;
            //Custom Managed Accessories class object not define, using the default pre built one
            if (AppObject.AppConfig.ManagedAccessoriesFormAssembly.Length > 0
               && AppObject.AppConfig.ManagedAccessoriesFormClass.Length > 0)
            {
                try
                {
                    string AssemblyName = AppObject.AppConfig.ManagedAccessoriesFormAssembly;
                    string ClassString = AppObject.AppConfig.ManagedAccessoriesFormClass;

                    Assembly assemCurrentAssembly = Assembly.Load(AssemblyName);

                    if (assemCurrentAssembly != null)
                    {
                        // CreateInstance ignores case and returns null when the type is not found,
                        // and a class that does not implement IManagedAccessories throws on the
                        // cast; either way the built-in form below is used.
                        newManagedAccessories = (IManagedAccessories)assemCurrentAssembly.CreateInstance(
                                                        ClassString, true, BindingFlags.Default,
                                                        null, null, null, null);
                    }
                }
                catch { /*If it throws an exception default onto using the SeperateShipDates class */}
            }
            if (newManagedAccessories == null)
            {
                newManagedAccessories = new FormSeparateShipDates();
            }

            // The search starts at the grandparent and climbs until it finds a MasterControl or
            // runs out of parents.
            Control oParent = this.Parent;
            MasterControl masterControl = oParent.Parent as MasterControl;
            while (masterControl == null && oParent != null)
            {
                masterControl = oParent.Parent as MasterControl;
                oParent = oParent.Parent;
            }
            // This runs before Initialize receives m_oQuote, so the dialog is given the quote
            // after AcquireDirtyData.
            if (masterControl != null)
                masterControl.AcquireDirtyData();

            newManagedAccessories.Initialize(AppIcon, m_oQuote, IsPOView, AppObject);
            return newManagedAccessories;
        }

        #region Scale Drawing

        /// <summary>
        /// The copy handler passes false and the save handler passes true, both with a scale factor
        /// of .5.
        /// </summary>
        private void menu12Copy_Click(object sender, EventArgs e)
        {
            if (AppConfig.BackendType == ManufacturerMeasurementTypes.Unknown)
            {
                ScaledDrawing(false, .5);
            }
            else
            {
                ScaledDrawing(false, .5);
            }
        }

        private void menu12Save_Click(object sender, EventArgs e)
        {
            if (AppConfig.BackendType == ManufacturerMeasurementTypes.Unknown)
            {
                ScaledDrawing(true, .5);
            }
            else
            {
                ScaledDrawing(true, .5);
            }
        }
        #endregion

        /// <summary>
        /// Returns true only when the backend reports that the callback question is due at the
        /// configured frequency.
        /// </summary>
        private bool DealerCallBackNeedsQuestion(int DealerVendorID)
        {
            bool needsToBeChanged = false;
            if (AppObject.User.Manufacturer)
            {
                // For manufacturers the SQL layer answers with a bool directly.
                if (AppObject.RemoteDataAccessSQL.DealerCallBackNeedsQuestion(DealerVendorID, AppConfig.DealerCallBackQuestionFrequency))
                {
                    needsToBeChanged = true;
                }
            }
            else
			{
                bool callBackRequired = false;
                // Any return code other than Success counts as no question needed, whatever the
                // ref flag holds.
                if (AppObject.RemoteDataAccess.DealerCallBackNeedsQuestion(DealerVendorID, ref callBackRequired, AppConfig.DealerCallBackQuestionFrequency) == ReturnCodes.Success)                
				{
                    if (callBackRequired)
                    {
                        needsToBeChanged = true;
                    }
                }
            }
            return needsToBeChanged;
        }

        /// <summary>
        /// The response is saved through the same layer that answered the check: SQL for
        /// manufacturers, remote access otherwise.
        /// </summary>
        private void DealerCallBackSaveResponse(int DealerVendorID, bool Response)
        {
            if (AppObject.User.Manufacturer)
            {
                AppObject.RemoteDataAccessSQL.DealerCallBackSaveResponse(DealerVendorID, Response);
            }
            else
			{
                AppObject.RemoteDataAccess.DealerCallBackSaveResponse(DealerVendorID, Response);
            }
        }
        /// <summary>
        /// Handles the process of a user trying to edit and order a pulled vendor line back
        /// into their own system.  This will either create a new line in the extranet account
        /// and follow the workflow to repull the new line into our quote, or it will simply
        /// stop the vendor data and enable editing on the line.
        /// </summary>
        /// <param name="oLIM"></param>
        private void EditServiceOrderVendorLine(clsLineItemMaster oLIM)
        {
            // Captured first so that UpdateUIAfterVendorEvent gets an ID even when the user
            // answers No.
            Guid id = oLIM.LineItemMasterID;
            if (ZALDETIABox.Show(Strings.ToEditAndOrderAVendorLineItemYouNeedToCreateALineItemInTheVendorSystemWouldYouLikeToDoSo, "Edit Service Line", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                
                var quoteID = oLIM.DealerVendor.QuoteID;
                var vendorID = oLIM.DealerVendor.VendorID;
                
                //Build quote copy options.  This will be used by the copy code to request
                //our quote be copied already.
                QuoteCopyOptions options = new QuoteCopyOptions();
                options.LIMsToCopy = new List<Guid>();
                options.NewLIMQuantities = new Dictionary<Guid, float>();

                // Only the source line is requested, and the copy keeps the current line's
                // quantity.
                options.LIMsToCopy.Add(oLIM.SourceLineItemMaster);
                options.NewLIMQuantities.Add(oLIM.SourceLineItemMaster, oLIM.Quantity);
                if (VendorCopyLineRequest != null)
                {
                    // The copy is expected to be appended, so the count taken beforehand is its
                    // index: with 5 lines, the new one is read from index 5.
                    int _limCount = m_oQuote.LineItemMasterCount();

                    if (VendorCopyLineRequest(quoteID, options, vendorID))
                    {
                        //Tag new line in the extranet so that when it comes back we know to attach it here.
                        //Here is the code to move 'New Line' to the correct position, then remove this LIM
                        //since it will no longer be used (But needed to form the copy).

                        int newIndex = ((ArrayList)m_oQuote.LineItemMasters).IndexOf(oLIM);
                        clsLineItemMaster _newLim = m_oQuote.LineItemMasters[_limCount];

                        id = oLIM.LineItemMasterID;
                        
                        // Taking the old line's index before moving lets the new line take its
                        // place; for example, old at 2 means new at 2, and then the old line is
                        // removed.
                        m_oQuote.MoveLineItemMaster(_newLim, newIndex);
                        m_oQuote.DeleteLineItemMaster(oLIM);

                        // Service-order line items from the old line are carried to the new line
                        // unless one with the same LineItemID is already there.
                        foreach (clsLineItem item in oLIM.LineItems)
                        {
                            if (item.ConfiguratorType == ConfiguratorTypes.ServiceOrder)
                            {
                                bool needsToBeAdded = true;
                                
                                foreach (clsLineItem item2 in _newLim.LineItems)
                                {
                                    var lineItemID = item2.LineItemID;

                                    if (lineItemID.Equals(item.LineItemID))
                                    {
                                        needsToBeAdded = false;
                                        break;
                                    }
                                }
                                
                                if (needsToBeAdded)
                                {
                                    _newLim.LineItems.Add(item);
                                }
                            }
                        }
                        //Notify that this item has been added to our account so
                        //We can let our user edit it.
                        CopyLineHelper.OnLineItemAdd(m_oQuote, _newLim.LineItemMasterID, AppObject);

                        //Update Pricing, and notify any other controls that something new was just added.
                        PricingHelper.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount, AppObject, m_oProgrammingPoints);
                        // After pricing is recalculated, other controls are notified of the new
                        // line.
                        LineItemAdded(_newLim.LineItemMasterID);

                    }
                }
                else
                {
                    // Reached when no handler is subscribed to VendorCopyLineRequest.
                    ZALDETIABox.Show(HelperClasses.Resources.Strings.ThisLineMustBeCopiedFromWithinTheVendorSystem, Strings.RequestValidation);
                }
            }
            else
            {
                //Remove the stop type so the user can edit this themselves.
                oLIM.StopType = StopTypeEnum.Unknown;
            }
            // Runs on every path, including the No answer and a failed copy request.
            DisplayQuote();
            UpdateUIAfterVendorEvent(id);
        }

        private void tsmiGlobalVAAdd_Click(object sender, EventArgs e)
        {
            DoGlobalChangesVA();
        }

        private void tsbtnGlobalChanges_DropDownOpened(object sender, EventArgs e)
        {
            // When renumbering is not allowed, the item's Enabled state is left as it was.
            if (AppObject.AppConfig.AllowLineRenumbering)
            {
                tsmiGlobalRenumber.Enabled = QuoteCanBeRenumbered();
            }
        }
    }
}
