/*
 * A WinForms user control that lists a user's quotes in an iGrid, one row per quote, with optional
 * auto-grouping, multi-column sorting and an indented tree of child quotes under their parents.
 * Initialize stores the application services, applies the saved column view through
 * ApplyDefaultView and DisplayView, loads rows through BuildQuoteList and AddQuotesToGrid, and
 * then restores which rows are expanded. Quote rows carry a ProjectGridDisplayQuoteInfo in Tag,
 * while auto-group rows carry a Key built as column key, "^", group text; nearly every handler
 * tells the two apart by those two fields. Child rows are removed before each sort or group and
 * reinserted afterwards, and two dictionaries carry expansion state across these rebuilds. The
 * context menu is rebuilt from rights, configuration and the first selected quote every time it
 * opens, and most menu clicks end by raising one of the public events for the host form.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using QuoteInfo = ZALDETIA.IDataAccess.QuoteInfo;

namespace WeltaRia
{
    public class ProjectControlGrid : UserControl
    {
        /// <summary>
        /// These signatures fix what each event passes out: most carry one quote ID taken from the
        /// first selected row's Tag, a few carry a project name, and the credit, return, contract
        /// adjustment, template option and service order ones carry clsQuotation objects loaded by
        /// GetSelectedParentChildQuote.
        /// </summary>
        public delegate void OnSelectedQuoteHandler(Guid gQuoteID);
        /// <summary>
        /// menuItemDelete_Click raises this once per quote to delete and always passes true as the
        /// second argument.
        /// </summary>
        public delegate void OnDeleteQuoteHandler(Guid gQuoteID, bool justDoIt);
        /// <summary>
        /// The handler returns, through the out list, the IDs it did not remove;
        /// menuItemDelete_Click compares that count with the number it asked for and rebuilds the
        /// grid only when at least one quote went away.
        /// </summary>
        public delegate bool OnDeleteQuotesFromTreeHandler(List<Guid> quoteIDsToDelete, out List<Guid> quoteIDsNotDeleted);
        public delegate void OnCreateNewQuoteHandler(string projectName);
        public delegate void OnCreateNewPurchaseOrderHandler(string ProjectName);
        public delegate void OnUpdatePKHandler(Guid gQuoteID, bool DisplayUI);
        public delegate void OnUpdatePriceHandler(Guid QuoteID);
        public delegate void OnUpdateDPRatingsHandler(Guid gQuoteID);
        /// <summary>
        /// The bool results of CopyQuote and CreateAlternate are not read by the click handlers in
        /// this class.
        /// </summary>
        public delegate bool OnCopyQuoteHandler(Guid gQuoteID);
        public delegate bool OnCreateAlternateHandler(Guid gQuoteID);
        public delegate void OnDeleteQuoteErrorHandler(Guid gQuoteID);
        public delegate void OnSetQuoteFlagHandler(Guid gQuoteID, string sQuoteNumber);
        public delegate void OnClearQuoteFlagHandler(Guid gQuoteID);
        public delegate void OnViewQuoteXMLHandler(Guid gQuoteID);
        public delegate void OnPrintQuoteHandler(Guid gQuoteID);
        public delegate void OnSetQuoteCancelledStatusHandler(Guid gQuoteID, CanceledStatus CancelledStatus);
        public delegate void OnRemoveCertifyHandler(Guid gQuoteID);
        /// <summary>
        /// Callers choose the flags by menu item: a regular download passes the local missing-data
        /// result for both SuppressMessage and LoadAllLines, a full download forces LoadAllLines
        /// true, and an update from cache forces both LoadAllLines and UseQuoteCache true.
        /// </summary>
        public delegate void OnDownloadQuoteHandler(Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache);
        public delegate bool OnForecastingHandler(Guid gQuoteID);
        public delegate void OnRevertToActiveHandler(Guid gQuoteID);
        public delegate void OnCustomProcessHandler(Guid gQuoteID);
        public delegate void OnOpportunityHandler(string sProjectName);
        public delegate void OnSetQuoteReadOnlyHandler(Guid gQuoteID, bool ReadOnly);
        public delegate void OnResetQuoteLastUpdateHandler(Guid gQuoteID);
        public delegate void OnResetQuoteLockHandler(Guid gQuoteID);
        public delegate void OnViewManufacturingDetails(string quoteNumber);
        public delegate void OnCreateContractAdjustment(clsQuotation QuoteToAdjust);
        public delegate void OnAddTemplateOption(clsQuotation Quote);
        public delegate void OnCreateCredit(clsQuotation oSourceQuote, clsQuotation oCreditQuote);
        public delegate void OnOpenForReturn(clsQuotation oParentQuote, clsQuotation oReturnQuote);
        public delegate void OnUpdateAfterCopy(clsQuotation oQuote);
        /// <summary>
        /// Used as a query rather than a notification: UnSelectQuote, the double-click handler and
        /// the menu code ask it whether a quote is open in an editor to decide highlighting and
        /// which actions are allowed.
        /// </summary>
        public delegate bool OnIsQuoteOpen(Guid gQuoteID);
        public delegate void OnCreateServiceOrder(clsQuotation Quote);
        public delegate void OnCreateNewQuoteFromQuoteHandler(Guid sourceQuoteID);
        /// <summary>
        /// The returned flag picks the success or failure message shown by mnuShipOrder_Click; the
        /// grid is refreshed either way.
        /// </summary>
        public delegate bool OnShipOrder(Guid quoteID);
        public delegate bool OnCloseQuote(Guid quoteID);
        public delegate void OnCustomMenuItemHandler(List<Guid> sourceQuoteIDList);
        public delegate void OnCreateTemplate(Guid quoteID);

        /// <summary>
        /// Most click handlers check for a subscriber and do nothing without one; DeleteQuote,
        /// DeleteQuotesFromTree, IsQuoteOpen, CreateServiceOrderClicked,
        /// CreateContractAdjustmentClicked, AddTemplateOptionClicked, CustomMenuItemClicked and
        /// Form_UpdateAfterCopy are raised directly, so a host using those paths must subscribe to
        /// them.
        /// </summary>
        public event OnSelectedQuoteHandler SelectedQuote;
        public event OnDeleteQuoteHandler DeleteQuote;
        public event OnDeleteQuotesFromTreeHandler DeleteQuotesFromTree;
        public event OnCreateNewQuoteHandler CreateQuote;
        public event OnCreateNewPurchaseOrderHandler CreatePurchaseOrder;
        public event OnUpdatePKHandler UpdatePK;
        public event OnUpdatePriceHandler UpdatePrice;
        public event OnUpdateDPRatingsHandler UpdateDPRatings;
        public event OnCopyQuoteHandler CopyQuote;
        public event OnCreateAlternateHandler CreateAlternate;
        public event OnDeleteQuoteErrorHandler DeleteQuoteError;
        public event OnSetQuoteFlagHandler SetQuoteFlag;
        public event OnClearQuoteFlagHandler ClearQuoteFlag;
        public event OnViewQuoteXMLHandler ViewQuoteXML;
        public event OnPrintQuoteHandler PrintQuote;
        public event OnSetQuoteCancelledStatusHandler SetQuoteCancelledStatus;
        public event OnRemoveCertifyHandler RemoveCertify;
        public event OnDownloadQuoteHandler DownloadQuote;
        public event OnForecastingHandler ForecastClicked;
        public event OnRevertToActiveHandler RevertToActiveClicked;
        public event OnCustomProcessHandler CustomProcessClicked;
        public event OnOpportunityHandler OpportunityClicked;
        public event OnSetQuoteReadOnlyHandler SetQuoteReadOnly;
        public event OnResetQuoteLastUpdateHandler ResetQuoteLastUpdate;
        public event OnResetQuoteLockHandler ResetQuoteLock;
        public event OnViewManufacturingDetails ViewManufacturingDetails;
        public event OnCreateContractAdjustment CreateContractAdjustmentClicked;
        public event OnAddTemplateOption AddTemplateOptionClicked;
        public event OnCreateCredit CreateCreditClicked;
        public event OnOpenForReturn OpenForReturnClicked;
        public event OnUpdateAfterCopy Form_UpdateAfterCopy;
        public event OnIsQuoteOpen IsQuoteOpen;
        public event OnCreateServiceOrder CreateServiceOrderClicked;
        public event OnCreateNewQuoteFromQuoteHandler CreateNewQuoteFromQuote;
        public event OnShipOrder ShipOrderClicked;
        public event OnCloseQuote CloseQuote;
        public event OnCustomMenuItemHandler CustomMenuItemClicked;
        public event OnCreateTemplate CreateQuoteFromTemplate;

        /// <summary>
        /// Quotations the host reports as open; passed to the drag-drop manager in Initialize,
        /// matched by QuoteNumber to enable cancel and update price in the context menu, and used
        /// as the recent list in vendor mode.
        /// </summary>
        protected List<clsQuotation> m_lOpenQuotes;
        /// <summary>
        /// IDs whose rows carry the selected style; AddQuoteToGrid reapplies that style when a row
        /// is rebuilt, so the highlight survives a full reload.
        /// </summary>
        protected List<Guid> m_lSelectedQuotes;
        private clsApplicationObject m_oAppObject;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        private SimpleQuoteOperations m_oSimpleQuoteOperations;
        private CenterpointView m_oCurrentView;
        /// <summary>
        /// Expanded state of auto-group rows keyed by row Key ("colKey^text"); because the key is
        /// rebuilt from the same text after every regroup, RestoreGroupState can put each group
        /// back the way the user left it.
        /// </summary>
        private Dictionary<string, bool> m_alExpandedGroups;
        /// <summary>
        /// Expanded state of parent quote rows keyed by quote ID, kept separately from groups
        /// because quote rows have no Key.
        /// </summary>
        private Dictionary<Guid, bool> m_alExpandedQuotes;
        /// <summary>
        /// Holding list for child quote rows lifted out in BeforeContentsSorted or
        /// BeforeContentsGrouped and put back by the matching After handler.
        /// </summary>
        private ProjectGridDisplayQuoteInfoList m_alQuotesThatCannotBeSorted;
        private iGDragDropManager m_oDragAndDropManager;
        /// <summary>
        /// Quote IDs passed to the remote load for manufacturer users; it starts from the local
        /// stored list, grows with every quote loaded, and is replaced by the open quotes in vendor
        /// mode.
        /// </summary>
        private List<Guid> m_alRecentQuotes;
        /// <summary>
        /// When true the grid only adds quotes with an error, the filter ID stays at -1, and the
        /// context menu offers only the error and download items.
        /// </summary>
        private bool m_bShowErrorsOnly;
        /// <summary>
        /// The four "ever" flags and the aggregate flag are fixed once in Initialize from
        /// configuration and rights; contextMenuGrid_Opening ANDs them with per-quote results, so
        /// when one is false its item never appears, whatever quote is selected.
        /// </summary>
        private bool m_bDeleteIsEverAvailable;
        private bool m_bReturnIsEverAvailable;
        private bool m_bCancelIsEverAvailable;
        private bool m_bShipOrderEverAvailable;
        private bool m_bAggregateQuoteStatusesEverShown;
        /// <summary>
        /// Built at the end of Initialize; selected or opened rows get the light-blue style and are
        /// returned to the white one by RemoveOpenQuote, UnSelectQuote and the double-click path,
        /// with the same instance assigned to many rows.
        /// </summary>
        private iGCellStyle m_cDefaultColorStyle;
        private iGCellStyle m_cDefaultSelectedColorStyle;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelToolbar;
        private System.Windows.Forms.ToolStrip toolStripActions;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.ToolStripButton toolStripButtonDisplaySettings;
        protected TenTec.Windows.iGridLib.iGrid iGridProjects;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        protected System.Windows.Forms.ImageList imageListStatusIcons;
        private System.Windows.Forms.ToolStripButton toolStripButtonExpandAll;
        private System.Windows.Forms.ToolStripButton toolStripButtonCollapseAll;
        private System.Windows.Forms.ContextMenuStrip contextMenuGrid;
        private System.Windows.Forms.ToolStripMenuItem NewQuoteMenuItem;
        private System.Windows.Forms.ToolStripMenuItem menuItemNewPO;
        private System.Windows.Forms.ToolStripMenuItem CopyMenuItem;
        private System.Windows.Forms.ToolStripMenuItem menuItemCreateAlternate;
        private System.Windows.Forms.ToolStripMenuItem mnuItemForecast;
        private System.Windows.Forms.ToolStripMenuItem menuItemDelete;
        private System.Windows.Forms.ToolStripMenuItem UpdatePKMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuItmUpdatePrice;
        private System.Windows.Forms.ToolStripMenuItem menuItemDPRatings;
        private System.Windows.Forms.ToolStripMenuItem ViewErrorMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ClearErrorMenuItem;
        private System.Windows.Forms.ToolStripMenuItem menuItemViewXML;
        private System.Windows.Forms.ToolStripMenuItem menuItem1;
        private System.Windows.Forms.ToolStripMenuItem menuItemResetLock;
        private System.Windows.Forms.ToolStripMenuItem menuItemResetLastUpdate;
        private System.Windows.Forms.ToolStripMenuItem menuItemPrint;
        private System.Windows.Forms.ToolStripMenuItem FollowUpMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ClearFlagMenuItem;
        private System.Windows.Forms.ToolStripMenuItem menuItemCancelOrder;
        private System.Windows.Forms.ToolStripMenuItem menuItemClearTree;
        private System.Windows.Forms.ToolStripMenuItem menuItemReadOnly;
        private System.Windows.Forms.ToolStripMenuItem mnuItmRevertToActive;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemoveCertify;
        private System.Windows.Forms.ToolStripMenuItem mnuCustomProcess;
        private System.Windows.Forms.ToolStripMenuItem mnuCreateCredit;
        private System.Windows.Forms.ToolStripMenuItem menuItemEditReturn;
        private System.Windows.Forms.ToolStripMenuItem mnuItmContractAdjustment;
        private System.Windows.Forms.ToolStripMenuItem mnuManufacturingDetails;
        private System.Windows.Forms.ToolStripMenuItem mnuItemRemoveFromProjectTree;
        private System.Windows.Forms.ToolStripMenuItem mnuServiceOrder;
        private System.Windows.Forms.ToolStripMenuItem mnuItmTemplateOption;
        private System.Windows.Forms.ToolStripMenuItem NewQuoteFromQuoteMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuItemProjectInfo;
        private System.Windows.Forms.ToolStripMenuItem mnuUpdateFromCache;
        private System.Windows.Forms.ToolStripMenuItem menuItemDownloadQuote;
        private System.Windows.Forms.ToolStripMenuItem menuItemUpdateFromServer;
        private System.Windows.Forms.ToolStripMenuItem menuItemCancelUpdateFromServer;
        private System.Windows.Forms.ToolStripMenuItem mnuOpportunity;
        private System.Windows.Forms.ToolStripMenuItem mnuRegularDownload;
        private System.Windows.Forms.ToolStripMenuItem mnuFullDownload;
        private System.Windows.Forms.ToolStripMenuItem mnuShipOrder;
        private System.Windows.Forms.ToolStripMenuItem mnuRemoveFromVerificationQueue;
        private System.Windows.Forms.ToolStripMenuItem mnuCustomItem1;
        private TenTec.Windows.iGridLib.iGCellStyleDesign iGCellStyleDesign1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemCreateTemplate;

        /// <summary>
        /// Only the collections are created here, so that methods such as AddOpenQuote work before
        /// Initialize; every member that uses m_oAppObject, the view or the programming points
        /// needs Initialize to have run first.
        /// </summary>
        public ProjectControlGrid()
        {
            InitializeComponent();
            m_lOpenQuotes = new List<clsQuotation>();
            m_lSelectedQuotes = new List<Guid>();
            m_alExpandedGroups = new Dictionary<string, bool>();
            m_alExpandedQuotes = new Dictionary<Guid, bool>();
            m_alRecentQuotes = new List<Guid>();
            m_alQuotesThatCannotBeSorted = new ProjectGridDisplayQuoteInfoList(null);
        }

        /// <summary>
        /// Must be called once before the control is used. The order matters: services are stored
        /// first, then icons, drag-and-drop, captions and the "ever" flags, then ApplyDefaultView
        /// builds the columns, BuildQuoteList fills rows into them, and only then can stored
        /// expansion be applied to the group rows that exist.
        /// </summary>
        public virtual void Initialize(clsApplicationObject oAO, SimpleQuoteOperations oSQO, bool ShowErrorsOnly, AProgrammingPoints programmingPoints)
        {
            FontFixer.Fix(this);
            m_oAppObject = oAO;
            m_oSimpleQuoteOperations = oSQO;
            m_oProgrammingPoints = programmingPoints;
            m_bShowErrorsOnly = ShowErrorsOnly;
            // Reading Handle creates the window handle when it does not yet exist, so the DPI
            // comes from the real display surface.
            using (var g = Graphics.FromHwnd(this.Handle))
            {
                // Icon size scales with horizontal DPI against the 96 DPI baseline: at 144 DPI, 16
                // * 144 / 96 = 24, giving 24x24 icons; at 96 DPI they stay 16x16. The original
                // images are then loaded from the resource stream into the resized list.
                imageListStatusIcons.ImageSize = new Size(Convert.ToInt32(16 * g.DpiX / 96), Convert.ToInt32(16 * g.DpiX / 96));
                var rm = new System.ComponentModel.ComponentResourceManager(typeof(ProjectControlGrid));
                var tempImageList = new ImageList();
                // The same resource key InitializeComponent uses, read into a temporary list so
                // each image can be added to the resized imageListStatusIcons in its original
                // position.
                tempImageList.ImageStream = (ImageListStreamer)rm.GetObject("imageListStatusIcons.ImageStream");
                for (int counter = 0; counter < tempImageList.Images.Count; counter++)
                {
                    this.imageListStatusIcons.Images.Add(tempImageList.Images[counter]);
                    imageListStatusIcons.Draw(g, new System.Drawing.Point(0, 0), counter);
                }
                imageListStatusIcons.TransparentColor = System.Drawing.Color.Transparent;
                // Key names are reassigned per index in the same order as InitializeComponent.
                // Status cells refer to icons by index through
                // ProjectControlGridHelpers.GetImageIndex, and group captions map indexes back to
                // statuses, so the order of images in the resource must not change.
                imageListStatusIcons.Images.SetKeyName(0, "");
                imageListStatusIcons.Images.SetKeyName(1, "");
                imageListStatusIcons.Images.SetKeyName(2, "");
                imageListStatusIcons.Images.SetKeyName(3, "");
                imageListStatusIcons.Images.SetKeyName(4, "");
                imageListStatusIcons.Images.SetKeyName(5, "");
                imageListStatusIcons.Images.SetKeyName(6, "");
                imageListStatusIcons.Images.SetKeyName(7, "");
                imageListStatusIcons.Images.SetKeyName(8, "");
                imageListStatusIcons.Images.SetKeyName(9, "");
                imageListStatusIcons.Images.SetKeyName(10, "");
                imageListStatusIcons.Images.SetKeyName(11, "XPCertifyPending.ico");
                imageListStatusIcons.Images.SetKeyName(12, "");
                imageListStatusIcons.Images.SetKeyName(13, "XPCertify.ico");
                imageListStatusIcons.Images.SetKeyName(14, "");
                imageListStatusIcons.Images.SetKeyName(15, "");
                imageListStatusIcons.Images.SetKeyName(16, "XPCertifyWarning.ico");
                imageListStatusIcons.Images.SetKeyName(17, "");
                imageListStatusIcons.Images.SetKeyName(18, "XPPendingBooking.ico");
                imageListStatusIcons.Images.SetKeyName(19, "");
                imageListStatusIcons.Images.SetKeyName(20, "");
                imageListStatusIcons.Images.SetKeyName(21, "");
                imageListStatusIcons.Images.SetKeyName(22, "");
                imageListStatusIcons.Images.SetKeyName(23, "");
                imageListStatusIcons.Images.SetKeyName(24, "");
                imageListStatusIcons.Images.SetKeyName(25, "");
                imageListStatusIcons.Images.SetKeyName(26, "");
                imageListStatusIcons.Images.SetKeyName(27, "");
                imageListStatusIcons.Images.SetKeyName(28, "");
                imageListStatusIcons.Images.SetKeyName(29, "XPReturnQuote.ico");
                imageListStatusIcons.Images.SetKeyName(30, "credit_icon.ico");
                imageListStatusIcons.Images.SetKeyName(31, "XPContractQuote.ico");
                imageListStatusIcons.Images.SetKeyName(32, "XPTemplateQuote.ico");
                imageListStatusIcons.Images.SetKeyName(33, "XPRubberStampPending.ico");
                imageListStatusIcons.Images.SetKeyName(34, "XPRubberStamp.ico");
                imageListStatusIcons.Images.SetKeyName(35, "XPServiceOrder.ico");
                imageListStatusIcons.Images.SetKeyName(36, "XPArchive.gif");
                imageListStatusIcons.Images.SetKeyName(37, "XPArchiveFile.gif");
                imageListStatusIcons.Images.SetKeyName(38, "ShippedQuote.ico");
                imageListStatusIcons.Images.SetKeyName(39, "InvoicedQuote.ico");
                imageListStatusIcons.Images.SetKeyName(40, "Ordered.ico");
                imageListStatusIcons.Images.SetKeyName(41, "XPLeadTime.png");
                imageListStatusIcons.Images.SetKeyName(42, "XPServiceOrderInvoiced.png");
                Application.DoEvents();
            }
            // Dragging and dropping rows is delegated to an iGDragDropManager; its refresh and
            // copy events are routed back through ProjectManagerUpdate and this control's
            // Form_UpdateAfterCopy event so the grid reloads after a move or copy.
            m_oDragAndDropManager = new iGDragDropManager();
            m_oDragAndDropManager.ProjectManagerUpdate += m_oDragAndDropManager_ProjectManagerUpdate;
            m_oDragAndDropManager.Form_UpdateAfterCopy += m_oDragAndDropManager_Form_UpdateAfterCopy;
            m_oDragAndDropManager.AllowMoveWithinOneGrid = true;
            m_oDragAndDropManager.Manage(iGridProjects, false, true, m_oAppObject, m_lOpenQuotes, this, m_oSimpleQuoteOperations, m_oProgrammingPoints);
            m_oDragAndDropManager.AllowInsert = true;
            m_oDragAndDropManager.AllowMove = true;
            m_oDragAndDropManager.AllowCopy = true;
            // Internal users with the right, outside vendor mode, start from their stored recent
            // quote IDs; everyone else starts empty, and BuildQuoteList then adds every quote it
            // loads.
            if (m_oAppObject.User.ValidateSecurity("InternalUserKeepsRecentQuotes") && !m_oAppObject.VendorMode)
            {
                m_alRecentQuotes = m_oAppObject.LocalDataAccess.GetUserRecentQuoteIDs(m_oAppObject.User.UserID);
            }
            else
            {
                m_alRecentQuotes = new List<Guid>();
            }

            toolStripButtonDisplaySettings.Visible = m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay");

            // The opportunity caption is only replaced when configuration supplies a non-empty
            // one; otherwise the designer text stays.
            if (oAO.AppConfig.CreateQuoteFromOpportunityButtonCaption.Length > 0)
            {
                mnuOpportunity.Text = m_oAppObject.AppConfig.CreateQuoteFromOpportunityButtonCaption;
            }

            // The resource caption is filled with the capitalised singular retail-quote name as
            // argument 0 and the singular template name as argument 1.
            toolStripMenuItemCreateTemplate.Text = String.Format(Strings.CreateQuoteFromTemplateButton, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular.Capitalize(), m_oAppObject.AppConfig.SystemNameTemplateSingular);

            // Manufacturer users may delete only when configuration allows internal deletes and
            // they hold the DeleteQuote right; other users can always remove quotes from their
            // tree except in errors-only mode.
            if (m_oAppObject.User.Manufacturer)
            {
                //don't allow internals to delete quotes when remove from tree is turned off
                m_bDeleteIsEverAvailable = !oAO.AppConfig.DoNotAllowInternalDelete && oAO.User.ValidateSecurity("DeleteQuote");
            }
            else
            {
                m_bDeleteIsEverAvailable = !m_bShowErrorsOnly;
            }
            m_bReturnIsEverAvailable = oAO.User.Manufacturer && oAO.AppConfig.ShowNewReturnButton && oAO.User.ValidateSecurity("CanModifyReturns");
            // CancellationHelper decides once whether cancelling can ever be offered; the
            // per-quote check in the context menu only runs when this is true.
            m_bCancelIsEverAvailable = CancellationHelper.CanEverCancelOrder(oAO, programmingPoints, true);
            m_bShipOrderEverAvailable = oAO.AppConfig.ShipOrderOptionAllowed && oAO.User.Manufacturer && oAO.User.ValidateSecurity("CanShipOrdersFromCP");
            m_bAggregateQuoteStatusesEverShown = oAO.AppConfig.ShowAggregateQuoteStatuses;

            // For non-manufacturers the configured name replaces the caption here, but
            // contextMenuGrid_Opening sets the caption to Strings.RemoveFromTree for them on every
            // opening.
            if (!m_oAppObject.User.Manufacturer)
            {
                //change the delete menuitem to remove
                menuItemDelete.Text = oAO.AppConfig.NameForExternalDelete;
            }

            // With OnlyUseProjectsFromQuotes the user's stored project list in the preferences is
            // emptied.
            if (m_oAppObject.AppConfig.OnlyUseProjectsFromQuotes)
            {
                m_oAppObject.User.ApplicationPreferences.ClearProjects();
            }

            NewQuoteFromQuoteMenuItem.Text = m_oAppObject.AppConfig.NewQuoteFromQuoteDisplay;
            // The designer caption holds a format placeholder that is filled with the singular
            // quote name; after this line the placeholder is gone, so formatting it again changes
            // nothing.
            NewQuoteMenuItem.Text = string.Format(NewQuoteMenuItem.Text, oAO.AppConfig.SystemNameRetailQuoteSingularCaps);
            
            // Columns must exist before BuildQuoteList, because AddQuoteToGrid fills cells column
            // by column and BuildQuoteList asks m_oCurrentView for the field metadata to load.
            ApplyDefaultView();

            ToolTipManager.AttachToolTip(iGridProjects, ProjectControlGridHelpers.CreateFieldListForToolTips(m_oCurrentView));

            BuildQuoteList();

            // Everything is collapsed first, then either expanded in full or reopened group by
            // group from the stored preferences, so rows without a stored state stay collapsed.
            iGridProjects.Rows.CollapseAll();
            if (!m_oAppObject.AppConfig.StoreProjectGridExpansion)
            {
                ExpandGridAll();
            }
            else
            {
                // Stored states are keyed by row Key, which only auto-group rows have, so only
                // groups are restored; each state is also copied into m_alExpandedGroups so
                // RestoreGroupState keeps it after the next sort or regroup.
                Dictionary<string, bool> alStoredExpansionStates = m_oAppObject.User.ApplicationPreferences.GetUserGridPreference(m_oAppObject.User.UserID);
                if (alStoredExpansionStates != null)
                {
                    foreach (iGRow gridRow in iGridProjects.Rows)
                    {
                        if (gridRow.Key != null && alStoredExpansionStates.ContainsKey(gridRow.Key))
                        {
                            gridRow.Expanded = alStoredExpansionStates[gridRow.Key];
                            if (m_alExpandedGroups.ContainsKey(gridRow.Key))
                            {
                                m_alExpandedGroups[gridRow.Key] = alStoredExpansionStates[gridRow.Key];
                            }
                            else
                            {
                                m_alExpandedGroups.Add(gridRow.Key, alStoredExpansionStates[gridRow.Key]);
                            }
                        }
                    }
                }
                else
                {
                    ExpandGridAll();    //pevious user does NOT have stored expansion settings...revert to all
                }
            }

            // Both styles copy the font of the grid's default row style so highlighted rows keep
            // the same text size as the others.
            m_cDefaultColorStyle = new iGCellStyle();
            m_cDefaultColorStyle.ReadOnly = iGBool.False;
            m_cDefaultColorStyle.ForeColor = Color.Black;
            m_cDefaultColorStyle.BackColor = Color.White;
            m_cDefaultColorStyle.Font = iGridProjects.DefaultRow.CellStyle.Font;

            m_cDefaultSelectedColorStyle = new iGCellStyle();
            m_cDefaultSelectedColorStyle.ReadOnly = iGBool.False;
            m_cDefaultSelectedColorStyle.ForeColor = Color.Black;
            m_cDefaultSelectedColorStyle.BackColor = Color.LightBlue;
            m_cDefaultSelectedColorStyle.Font = iGridProjects.DefaultRow.CellStyle.Font;
        }

        /// <summary>
        /// Distinct project names of all quote rows, in row order and including collapsed rows;
        /// group rows are skipped because their Tag is null.
        /// </summary>
        public virtual ArrayList Projects
        {
            get
            {
                ArrayList al = new ArrayList();
                foreach (iGRow row in this.iGridProjects.Rows)
                {
                    if (row.Tag != null)
                    {
                        ProjectGridDisplayQuoteInfo PGDQI = (ProjectGridDisplayQuoteInfo)row.Tag;
                        if (!al.Contains(PGDQI.ProjectName))
                        {
                            al.Add(PGDQI.ProjectName);
                        }
                    }
                }
                return al;
            }
        }

        public virtual void MarkAsDownloadedForFolder(Guid QuoteID, global::ReasonForLocalDownloadMessage ModeDownloadedIn)
        {
        }

        public void AddToArchivedList(QuoteInfo quoteInfo)
        {
        }

        /// <summary>
        /// IDs of every quote row in current row order, collapsed children included; group rows are
        /// skipped.
        /// </summary>
        public List<Guid> AllQuotesDisplayed()
        {
            List<Guid> results = new List<Guid>();
            foreach (iGRow gridRow in iGridProjects.Rows)
            {
                if (gridRow.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo pann = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    if (pann != null)
                        results.Add(pann.QuoteID);
                }
            }
            return results;
        }

        /// <summary>
        /// No duplicate check; RemoveOpenQuote takes out the first element the list considers
        /// equal.
        /// </summary>
        public void AddOpenQuote(clsQuotation oQuote)
        {
            m_lOpenQuotes.Add(oQuote);
        }

        public virtual void ForceLoadChildren(Guid quoteID)
        {
        }

        /// <summary>
        /// Rewrites one quote's row from freshly loaded display data or, when the quote is not
        /// shown yet, inserts it as a top-level row or under its parent. stopUpdates wraps the work
        /// in BeginUpdate/EndUpdate and reGroup reruns grouping and sorting afterwards.
        /// </summary>
        private void UpdateQuote(Guid quoteID, bool reGroup, bool stopUpdates, bool setTreeGridButton)
        {
             if (stopUpdates)
                iGridProjects.BeginUpdate();
            bool bFound = false;
            //update quote in grid if currently in grid
            foreach (iGRow gridRow in iGridProjects.Rows)
            {
               ProjectGridDisplayQuoteInfo pann = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
               if (pann != null && pann.QuoteID == quoteID)
               {
                  ProjectGridDisplayQuoteInfo quote = m_oAppObject.DataAccess.GetProjectGridDisplayQuoteInfo(m_oCurrentView.GetDisplayFieldMetaData(), quoteID);
                  // Fresh display data does not know where the row sits, so a child keeps its
                  // current level; this matters because the sort and group handlers lift out rows
                  // whose GridLevel is above zero.
                  if (quote.ParentQuoteID != Guid.Empty && m_oCurrentView.GroupChildren)
                  {
                      quote.GridLevel = gridRow.Level;
                  }
                  AddQuoteToGrid(gridRow, quote);
                  bFound = true;
                  break;
               }
            }

            // Any exception while loading or inserting a quote that is not on screen is caught and
            // ignored, and the grid keeps the rows it had.
            if (!bFound)
            {
                try
                {
                    ProjectGridDisplayQuoteInfo quote = m_oAppObject.DataAccess.GetProjectGridDisplayQuoteInfo(m_oCurrentView.GetDisplayFieldMetaData(), quoteID);
                    if (quote != null)
                    {
                        iGRow gridRow = null;
                        if (!m_oCurrentView.GroupChildren || quote.ParentQuoteID == Guid.Empty)
                        {
                            gridRow = iGridProjects.Rows.Add();
                        }
                        else
                        {
                            gridRow = GetChildQuoteRowForInsert(quote, setTreeGridButton);
                        }
                        AddQuoteToGrid(gridRow, quote);
                    }
                }
                catch
                {
                }
            }

            // GroupGrid calls Group and Sort, which fire the Before/After handlers that lift out
            // and reinsert child rows.
            if (reGroup)
                GroupGrid();
            if (stopUpdates)
                iGridProjects.EndUpdate();
        }

        /// <summary>
        /// Full rebuild of every row from the data store.
        /// </summary>
        public virtual void ProjectManagerUpdate()
        {
            BuildQuoteList();
        }

        /// <summary>
        /// Users with ReloadProjectTreeOnUpdate always get a full rebuild; others get only that
        /// quote's row refreshed, with tree buttons set when grouping or sorting is active.
        /// </summary>
        public virtual void ProjectManagerUpdate(Guid QuoteID)
        {
            if(m_oAppObject.User.ValidateSecurity("ReloadProjectTreeOnUpdate"))
            {
                BuildQuoteList();
            }
            else
            {
                UpdateQuote(QuoteID, true, true, HaveGroupOrSortData());
            }
        }

        public void UpdateArchivedQuoteErrorMessage(Guid quoteID, string errorMessage)
        {
        }

        /// <summary>
        /// Apart from dropping the quote from the open list, the first row showing it is deselected
        /// and returned to the default style.
        /// </summary>
        public void RemoveOpenQuote(clsQuotation oQuote)
        {
            if (oQuote != null)
            {
                m_lOpenQuotes.Remove(oQuote);
                foreach (iGRow gridRow in iGridProjects.Rows)
                {
                    ProjectGridDisplayQuoteInfo pann = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    if (pann != null && pann.QuoteID == oQuote.QuotationID)
                    {
                        gridRow.Selected = false;
                        gridRow.CellStyle = m_cDefaultColorStyle;
                        break;
                    }
                }
            }
        }

        public virtual bool CancelAllProjectFolderUpdates()
        {
            return true;
        }

        /// <summary>
        /// Only the first row with this ID is handled. Other selected rows are left selected; the
        /// row is added to m_lSelectedQuotes, highlighted, its ancestors opened so it can be seen,
        /// scrolled into view, and SelectedQuote is raised only when RaiseEvent is true.
        /// </summary>
        public virtual void SelectQuote(Guid QuoteID, bool RaiseEvent)
        {
            foreach (iGRow gridRow in iGridProjects.Rows)
            {
                if (gridRow.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    if (quote != null && quote.QuoteID == QuoteID)
                    {
                        if (!m_lSelectedQuotes.Contains(QuoteID))
                        {
                            m_lSelectedQuotes.Add(QuoteID);
                        }
                        
                        gridRow.CellStyle = m_cDefaultSelectedColorStyle;
                        ExpandRowParents(gridRow);
                        gridRow.EnsureVisible();
                        gridRow.Selected = true;
                        if (SelectedQuote != null && RaiseEvent)
                        {
                            SelectedQuote(quote.QuoteID);
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// With IDs recorded, the rows are walked and the first recorded quote that is not open is
        /// set back to the default style and forgotten, then the walk stops; with selected {A, B}
        /// where A is open, only B is cleared. With nothing recorded, every quote row is reset.
        /// </summary>
        public void UnSelectQuote()
        {
            if (m_lSelectedQuotes.Count > 0)
            {
                foreach (iGRow gridRow in iGridProjects.Rows)
                {
                    if (gridRow.Tag != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (quote != null && m_lSelectedQuotes.Contains(quote.QuoteID) && !(IsQuoteOpen(quote.QuoteID)))
                        {
                            gridRow.CellStyle = m_cDefaultColorStyle;
                            m_lSelectedQuotes.Remove(quote.QuoteID);
                            break;
                        }
                    }
                }
            }
            else
            {
                foreach (iGRow gridRow in iGridProjects.Rows)
                {
                    if (gridRow.Tag != null)
                    {
                        gridRow.CellStyle = m_cDefaultColorStyle;
                    }
                }
            }
        }

        /// <summary>
        /// Walks upward from the row above. A row whose level is below the current tracked level is
        /// the next ancestor; it is expanded, its state recorded, and its level becomes the new
        /// tracked level. Example: target at level 2 with rows above at levels 2, 1 and 0 opens the
        /// level-1 row, then the level-0 row, then stops.
        /// </summary>
        private void ExpandRowParents(iGRow row)
        {
            int index = row.Index - 1;
            int level = row.Level;
            bool parentsFound = true;
            while (parentsFound)
            {
                if (index < 0 || level == 0)
                {
                    break;
                }
                if (iGridProjects.Rows[index].Level < level)
                {
                    iGridProjects.Rows[index].Expanded = true;

                    // Group rows are remembered by Key and parent quote rows by quote ID, matching
                    // the two dictionaries RestoreGroupState and RestoreChildQuoteState read.
                    if (iGridProjects.Rows[index].Type == iGRowType.AutoGroup)
                    {
                        if (m_alExpandedGroups.ContainsKey(iGridProjects.Rows[index].Key))
                        {
                            m_alExpandedGroups[iGridProjects.Rows[index].Key] = true;
                        }
                        else
                        {
                            m_alExpandedGroups.Add(iGridProjects.Rows[index].Key, true);
                        }
                    }
                    else if (iGridProjects.Rows[index].Type == iGRowType.Normal && iGridProjects.Rows[index].Tag != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)iGridProjects.Rows[index].Tag;
                        if (m_alExpandedQuotes.ContainsKey(quote.QuoteID))
                        {
                            m_alExpandedQuotes[quote.QuoteID] = true;
                        }
                        else
                        {
                            m_alExpandedQuotes.Add(quote.QuoteID, true);
                        }
                    }

                    level = iGridProjects.Rows[index].Level;
                }

                --index;
            }
        }

        /// <summary>
        /// Snapshots the on-screen column order, widths and, when asked, the sort and group orders
        /// into the user's saved view settings.
        /// </summary>
        public void SaveCurrentViewSettings(bool saveSorting)
        {
            m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.AddCenterpointView(GetViewFromGrid(saveSorting), saveSorting);
        }

        /// <summary>
        /// Memory only; RemoveQuoteFromProjectTreeAndRecentList also deletes the ID from the local
        /// store.
        /// </summary>
        public void RemoveRecentQuotes(Guid QuoteID)
        {
            if (m_alRecentQuotes.Contains(QuoteID))
            {
                m_alRecentQuotes.Remove(QuoteID);
            }
        }

        /// <summary>
        /// Each new ID is inserted at the front, so the batch ends up reversed: list [A, B] with
        /// additions [C, D] becomes [D, C, A, B]. Each element is cast to Guid by the foreach, so
        /// any other element type throws.
        /// </summary>
        public void AddRecentQuotes(ArrayList addQuotes)
        {
            foreach (Guid QuoteID in addQuotes)
            {
                if (!m_alRecentQuotes.Contains(QuoteID))
                {
                    m_alRecentQuotes.Insert(0, QuoteID);
                }
            }
        }

        public virtual void NewProject()
        {
        }

        /// <summary>Raises CreateQuote for a project (the tree's project nodes).</summary>
        protected void OnCreateQuote(string projectName)
        {
            if (CreateQuote != null) CreateQuote(projectName);
        }

        /// <summary>
        /// Loads the full quotation for the first selected row. Child types other than
        /// ContractAdjustment and ServiceOrder count as children and their parent is loaded too;
        /// otherwise the quote itself is the parent. Returns false when nothing is loaded; a child
        /// whose parent fails to load is unlocked first. Callers such as mnuServiceOrder_Click
        /// unlock what comes back.
        /// </summary>
        public bool GetSelectedParentChildQuote(out clsQuotation oParentQuote, out clsQuotation oChildQuote)
        {
            bool bRetVal = false;
            oParentQuote = null;
            oChildQuote = null;
            if (iGridProjects.SelectedRows.Count > 0 && iGridProjects.SelectedRows[0].Tag != null)
            {
                ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)iGridProjects.SelectedRows[0].Tag;
                if (quote.QuoteID != Guid.Empty)
                {
                    clsQuotation chosenQuote = m_oSimpleQuoteOperations.LoadQuote(quote.QuoteID, true, false, m_oAppObject.AppConfig.ApplicationName, false);
                    if (chosenQuote != null)
                    {
                        // Example: a Credit quote becomes oChildQuote with its parent loaded
                        // separately, while a ServiceOrder or plain quote becomes oParentQuote
                        // with oChildQuote left null.
                        if (chosenQuote.ChildType != ChildQuoteTypes.None && chosenQuote.ChildType != ChildQuoteTypes.ContractAdjustment && chosenQuote.ChildType != ChildQuoteTypes.ServiceOrder)
                        {
                            oChildQuote = chosenQuote;
                            Guid parentID = quote.ParentQuoteID;
                            if (parentID != Guid.Empty)
                            {
                                oParentQuote = m_oSimpleQuoteOperations.LoadQuote(parentID, true, false, m_oAppObject.AppConfig.ApplicationName, false);
                                // The child is unlocked through the remote store for manufacturers
                                // and the local store for others, the same split the callers use.
                                if (oParentQuote == null)
                                {
                                    if (m_oAppObject.User.Manufacturer)
                                    {
                                        m_oAppObject.RemoteDataAccessSQL.UnlockQuote(oChildQuote.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                                    }
                                    else
                                    {
                                        m_oAppObject.LocalDataAccess.UnlockQuote(oChildQuote.QuotationID, m_oAppObject.LocalDataAccess.UserID);
                                    }
                                    return bRetVal;
                                }
                            }
                        }
                        else
                        {
                            oParentQuote = chosenQuote;
                        }
                        // For a quote also in the open list, GetQuoteDirtyData is called on the
                        // loaded object, checking the child before the parent.
                        if (m_lOpenQuotes != null)
                        {
                            if (oChildQuote != null && m_lOpenQuotes.Contains(oChildQuote))
                            {
                                m_oAppObject.GetQuoteDirtyData(oChildQuote);
                            }
                            else if (oParentQuote != null && m_lOpenQuotes.Contains(oParentQuote))
                            {
                                m_oAppObject.GetQuoteDirtyData(oParentQuote);
                            }

                        }
                        bRetVal = true;
                    }
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Has a side effect: the user's stored grid preferences are wiped and rewritten from every
        /// keyed row, so only auto-group rows are saved, and the fresh stored copy is returned.
        /// </summary>
        public Dictionary<string, bool> GetCurrentProjectGridState()
        {
            string userId = m_oAppObject.User.UserID.ToString();
            m_oAppObject.User.ApplicationPreferences.ClearGridPreferencesForUser(userId);

            foreach (iGRow gridRow in iGridProjects.Rows)
            {
                if (gridRow.Key != null)
                {
                    m_oAppObject.User.ApplicationPreferences.StoreUserGridPreference(userId, gridRow.Key, gridRow.Expanded);
                }
            }

            return m_oAppObject.User.ApplicationPreferences.GetUserGridPreference(m_oAppObject.User.UserID);
        }

        /// <summary>
        /// Sum of all column widths plus a fixed 40; columns of 120, 80 and 200 give 440.
        /// </summary>
        public int GetCurrentProjectGridWidth()
        {
            int width = 0;
            foreach (iGCol gridCol in iGridProjects.Cols)
            {
                width += gridCol.Width;
            }
            return width + 40;
        }

        #region Initialization Methods

        /// <summary>
        /// Users who may change the display get their chosen default view with their saved
        /// adjustments merged in; everyone else gets view 0 unchanged. DisplayView then builds the
        /// columns from it.
        /// </summary>
        private void ApplyDefaultView()
        {
            if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
            {
                m_oCurrentView = (CenterpointView)m_oAppObject.DataAccess.GetDefaultCenterpointView(CenterpointViewTypes.ProjectGrid, m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.DefaultViewID);
            }
            else
            {
                m_oCurrentView = (CenterpointView)m_oAppObject.DataAccess.GetDefaultCenterpointView(CenterpointViewTypes.ProjectGrid, 0);
            }

            if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
            {
                CenterpointView view = m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.GetCenterpointView(m_oCurrentView.ViewID);
                if (view != null)
                {
                    m_oCurrentView.MergeSavedSettings(view);
                }
            }

            DisplayView();
        }

        /// <summary>
        /// Returns a copy of the current view whose field list follows the on-screen order: visible
        /// columns left to right, then fields with no column in their previous order. Columns
        /// QuoteNumber, ProjectName plus a hidden ContactName give fields [QuoteNumber,
        /// ProjectName, ContactName].
        /// </summary>
        private CenterpointView GetViewFromGrid(bool saveSorting)
        {
            // Round-tripping through the DB form produces a separate view object, so the field
            // edits below do not touch m_oCurrentView's fields.
            CenterpointView newView = m_oCurrentView.ConvertToCenterpointViewDB(false, saveSorting).ConvertToCenterpointView();
            List<CenterPointViewFieldProjectGrid> alFields = new List<CenterPointViewFieldProjectGrid>();
            // Keyed by display Order, so the loop below follows the visual left-to-right order
            // rather than the order columns were added.
            SortedList<int, iGCol> sortedCols = new SortedList<int, iGCol>();
            foreach (iGCol col in iGridProjects.Cols)
            {
                sortedCols.Add(col.Order, col);
            }
            
            foreach (iGCol col in sortedCols.Values)
            {
                // Column keys are the numeric field type written by DisplayView, so parsing
                // restores the field type.
                CenterpointProjectGridFields fieldType = (CenterpointProjectGridFields)int.Parse(col.Key);
                foreach (CenterPointViewFieldProjectGrid field in newView.Fields)
                {
                    if (fieldType == field.FieldType)
                    {
                        field.ColumnWidth = col.Width;
                        if (saveSorting)
                        {
                            // Sorted columns keep their position in the sort and their direction;
                            // grouped columns keep only their direction; columns in neither get
                            // -1, which DisplayView skips when it rebuilds the default sort.
                            if (iGridProjects.SortObject.Contains(col.Key))
                            {
                                for (int index = 0; index < iGridProjects.SortObject.Count; ++index)
                                {
                                    iGSortItem sortCol = iGridProjects.SortObject[index];
                                    if (iGridProjects.Cols[sortCol.ColIndex].Key == col.Key)
                                    {
                                        field.DefaultSortIndex = sortCol.Index;
                                        field.DefaultSortOrder = ProjectControlGridHelpers.GetSortOrder(sortCol.SortOrder);
                                        break;
                                    }
                                }
                            }
                            else if (iGridProjects.GroupObject.Contains(col.Key))
                            {
                                for (int index = 0; index < iGridProjects.GroupObject.Count; ++index)
                                {
                                    iGSortItem groupCol = iGridProjects.GroupObject[index];
                                    if (iGridProjects.Cols[groupCol.ColIndex].Key == col.Key)
                                    {
                                        field.DefaultSortOrder = ProjectControlGridHelpers.GetSortOrder(groupCol.SortOrder);
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                field.DefaultSortIndex = -1;
                            }
                        }
                        alFields.Add(field);
                        break;
                    }
                }
            }
            
            // Fields with no column on the grid are appended after the visible ones so hidden
            // fields are not lost from the saved view.
            foreach (CenterPointViewFieldProjectGrid field in newView.Fields)
            {
                bool found = false;
                foreach (CenterPointViewFieldProjectGrid alField in alFields)
                {
                    if (alField.FieldType == field.FieldType)
                    {
                        found = true;
                        break;
                    }
                }
                if (!found)
                {
                    alFields.Add(field);
                }
            }

            newView.Fields.Clear();
            foreach (CenterPointViewFieldProjectGrid field in alFields)
            {
                newView.Fields.Add(field);
            }
            return newView;
        }

        /// <summary>
        /// Rebuilds every column from m_oCurrentView. Grouping, sorting and columns are cleared
        /// first; each visible field becomes one column keyed by its field-type number, group
        /// fields are registered in field order, default sorts are added in DefaultSortIndex order,
        /// and then the grid is grouped and sorted and the toolbar adjusted.
        /// </summary>
        private void DisplayView()
        {
            iGridProjects.BeginUpdate();
            iGridProjects.GroupObject.Clear();
            iGridProjects.SortObject.Clear();
            iGridProjects.Cols.Clear();
            iGridProjects.PressedMouseMoveMode = iGPressedMouseMoveMode.None;
            // The tooltip field list is refreshed from the view at this point as well.
            ToolTipManager.FieldListForToolTips = ProjectControlGridHelpers.CreateFieldListForToolTips(m_oCurrentView);

            SortedList<int, CenterPointViewFieldProjectGrid> sortedCols = new SortedList<int, CenterPointViewFieldProjectGrid>();

            iGCol col;
            foreach (CenterPointViewFieldProjectGrid field in m_oCurrentView.Fields)
            {
                if (field.Visible)
                {
                    //need to create a col in the grid
                    col = iGridProjects.Cols.Add();
                    // Without the display right columns can be neither grouped nor moved by hand;
                    // with it, group columns can be grouped but not dragged, and the rest can be
                    // dragged but not grouped.
                    if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
                    {
                        col.AllowGrouping = field.IsGroup;
                        col.AllowMoving = !(field.IsGroup);
                    }
                    else
                    {
                        col.AllowGrouping = false;
                        col.AllowMoving = false;
                    }
                    col.AllowSizing = true;
                    // This key is the link back to the field type everywhere else:
                    // GetViewFromGrid, AddQuoteToGrid and the group-row code all parse it back to
                    // CenterpointProjectGridFields.
                    col.Key = Convert.ToInt32(field.FieldType).ToString();
                    col.SortOrder = ProjectControlGridHelpers.GetColumnSortOrder(field);
                    switch (field.FieldType)
                    {
                        case CenterpointProjectGridFields.ProjectName:
                            col.Text = Strings.Project;
                            break;
                        case CenterpointProjectGridFields.ContactName:
                            col.Text = m_oAppObject.AppConfig.SystemNameContactSingular + " " + Strings.Name;
                            break;
                        case CenterpointProjectGridFields.QuoteStatus:
                            col.Text = Strings.Status;
                            break;
                        default:
                            col.Text = field.Name;
                            break;
                    }
                    // Any caption containing "Quote" gets that word replaced by the configured
                    // singular name, which also covers the default field names.
                    if (col.Text.ToString().Contains("Quote"))
                    {
                        col.Text = col.Text.ToString().Replace("Quote", m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                    }
                    // The minimum width is the measured caption width rounded up, 57.3 pixels
                    // giving 58, and the column starts at that width.
                    col.MinWidth = (int)System.Math.Ceiling(this.CreateGraphics().MeasureString(col.Text.ToString(), iGridProjects.Font).Width);
                    
                    col.Width = col.MinWidth;
                    switch (field.FieldType)
                    {
                        // Grouped date columns group by Outlook-style date ranges; ungrouped ones
                        // sort by AuxValue, which AddQuoteToGrid fills with ticks so ordering is
                        // chronological.
                        case CenterpointProjectGridFields.LastModified:
                        case CenterpointProjectGridFields.BookDate:
                            if (field.IsGroup)
                            {
                                col.SortType = iGSortType.DateTimeOutlookStyle;
                            }
                            else
                            {
                                col.SortType = iGSortType.ByAuxValue;
                            }
                            break;
                        // Sorted by AuxValue, the integer quote number, so 100 comes after 99
                        // instead of before it as text would.
                        case CenterpointProjectGridFields.QuoteNumber:
                            col.SortType = iGSortType.ByAuxValue;
                            break;
                        // A grouped status column shows both text and icon in cells and header;
                        // otherwise status sorts by the sort index AddQuoteToGrid stores in
                        // AuxValue.
                        case CenterpointProjectGridFields.QuoteStatus:
                            if (field.IsGroup)
                            {
                                col.SortType = iGSortType.CaseSensitive;
                                col.CellStyle.Flags = iGCellFlags.DisplayText | iGCellFlags.DisplayImage;
                                col.ColHdrStyle.Flags = iGColHdrFlags.DisplayText | iGColHdrFlags.DisplayImage;
                            }
                            else
                            {
                                col.SortType = iGSortType.ByAuxValue;
                            }
                            break;
                    }
                    if (field.IsGroup)
                    {
                        iGridProjects.GroupObject.Add(col.Key, col.SortOrder);
                        switch (field.FieldType)
                        {
                            case CenterpointProjectGridFields.LastModified:
                            case CenterpointProjectGridFields.BookDate:
                                // Date groups use CustomGrouping, which makes the grid ask
                                // iGridProjects_CustomGroupValue for the group value, and stay
                                // visible as a column while grouped.
                                col.CustomGrouping = true;
                                col.ShowWhenGrouped = true;
                                break;
                        }
                    }
                    // Only the first field claiming a given DefaultSortIndex is used, and group
                    // columns not shown while grouped are left out. Example: BookDate at 2,
                    // QuoteNumber at 0, ProjectName at 0 give sorts QuoteNumber then BookDate,
                    // with ProjectName dropped.
                    if (!sortedCols.ContainsKey(field.DefaultSortIndex) && field.DefaultSortIndex > -1 && (!field.IsGroup || col.ShowWhenGrouped))
                    {
                        sortedCols.Add(field.DefaultSortIndex, field);
                    }
                }
            }
            foreach (CenterPointViewFieldProjectGrid field in sortedCols.Values)
            {
                iGridProjects.SortObject.Add(Convert.ToInt32(field.FieldType).ToString(), ProjectControlGridHelpers.GetColumnSortOrder(field));
            }
            iGridProjects.GroupBox.Visible = iGridProjects.GroupObject.Count > 0;
            GroupGrid();
            iGridProjects.EndUpdate();
            SetToolBarVisibility();
        }

        /// <summary>
        /// Reloads every quote row. Rows are cleared, a filter is chosen, display data is loaded
        /// locally for external users or remotely for manufacturers, a programming point may
        /// replace the list, archived quotes are dropped from both the list and the recent IDs, and
        /// the rest are added and grouped.
        /// </summary>
        private void BuildQuoteList()
        {
            iGridProjects.BeginUpdate();
            iGridProjects.Rows.Clear();
            iGridProjects.EndUpdate();
            // -1 means no filter. Errors-only mode never filters; otherwise a positive user
            // override wins over the configured filter: configured 3 with override 0 gives 3, with
            // override 5 gives 5.
            int filterID = -1;
            
            if (!m_bShowErrorsOnly && m_oAppObject.AppConfig.FilterProjectTree > -1)
            {
                if ((m_oAppObject.User.ApplicationPreferences != null) && (m_oAppObject.User.ApplicationPreferences.ProjectTreeFilterOverride > 0))
                    filterID = m_oAppObject.User.ApplicationPreferences.ProjectTreeFilterOverride;
                else
                    filterID = m_oAppObject.AppConfig.FilterProjectTree;
            }

            ProjectGridDisplayQuoteInfoList orderedList = null;
            if (!m_oAppObject.User.Manufacturer)
            {
                orderedList = m_oAppObject.LocalDataAccess.LoadQuoteDisplayInfo(m_oCurrentView.GetDisplayFieldMetaData(), filterID, m_oAppObject.User.UserID);
            }
            else
            {
                // In vendor mode the recent list is replaced by the IDs of the open quotes before
                // the remote load.
                if (m_oAppObject.VendorMode)
                {
                    m_alRecentQuotes.Clear();
                    if (m_lOpenQuotes != null && m_lOpenQuotes.Count > 0)
                    {
                        foreach (clsQuotation quote in m_lOpenQuotes)
                        {
                            m_alRecentQuotes.Add(quote.QuotationID);
                        }
                    }
                }
                orderedList = m_oAppObject.RemoteDataAccessSQL.LoadQuoteDisplayInfo(m_oCurrentView.GetDisplayFieldMetaData(), filterID, m_alRecentQuotes, m_oCurrentView.GroupChildren);
                // Outside vendor mode every loaded quote is added to the recent list, so it grows
                // with each rebuild.
                if (!m_oAppObject.VendorMode)
                {
                    foreach (ProjectGridDisplayQuoteInfo quote in orderedList)
                    {
                        if (!m_alRecentQuotes.Contains(quote.QuoteID))
                            m_alRecentQuotes.Add(quote.QuoteID);
                    }
                }
            }

            // The programming point may return a different list, which replaces the loaded one.
            AfterLoadProjectQuoteParameters alpqp = new AfterLoadProjectQuoteParameters(orderedList, m_oAppObject, m_oCurrentView.GetDisplayFieldMetaData());
            m_oProgrammingPoints.AfterLoadProjectQuote(alpqp);
            orderedList = alpqp.ProjectQuotes;

            // Archived quotes are collected first and removed afterwards, so the list is not
            // changed while it is being enumerated.
            List<ProjectGridDisplayQuoteInfo> itemsToRemove = new List<ProjectGridDisplayQuoteInfo>();
            foreach (ProjectGridDisplayQuoteInfo quote in orderedList)
            {
                if (quote.QuoteStatus == QuoteStatus.QuoteArchived)
                {
                    if (m_alRecentQuotes.Contains(quote.QuoteID))
                    {
                        m_alRecentQuotes.Remove(quote.QuoteID);
                    }
                    itemsToRemove.Add(quote);
                }
            }
            foreach (ProjectGridDisplayQuoteInfo quote in itemsToRemove)
            {
                orderedList.Remove(quote);
            }
            // Tree buttons are set only when no grouping or sorting is active.
            AddQuotesToGrid(orderedList, true, !HaveGroupOrSortData());
        }

        private bool HaveGroupOrSortData()
        {
            return iGridProjects.GroupObject.Count > 0 || iGridProjects.SortObject.Count > 0;
        }

        /// <summary>
        /// Inserts a new row directly under the parent quote's row at the parent's depth plus one;
        /// when the parent is not in the grid the row is appended at the end at the default level.
        /// Each new child is inserted just below the parent, so children added in the order C1, C2
        /// appear as C2 above C1.
        /// </summary>
        private iGRow GetChildQuoteRowForInsert(ProjectGridDisplayQuoteInfo quote, bool setTreeGridButton)
        {
            iGRow gridRowInsert = null;
            foreach (iGRow gridRow in iGridProjects.Rows)
            {
                if (gridRow.Type == iGRowType.Normal && gridRow.Tag != null && ((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID == quote.ParentQuoteID)
                {
                    //insert the new child row right after the selected parent Row
                    gridRowInsert = iGridProjects.Rows.Insert(gridRow.Index + 1);
                    if (setTreeGridButton)
                    {
                        gridRow.TreeButton = iGTreeButtonState.Visible | iGTreeButtonState.Collapsed;
                    }
                    // Levels start below any group levels: with one grouped column a child of a
                    // top-level quote gets level 1 + 1 = 2.
                    int childLevel = iGridProjects.GroupObject.Count;
                    CalculateLevelForChildQuote(quote, ref childLevel);
                    gridRowInsert.Level = childLevel;
                    quote.GridLevel = childLevel;
                    break;
                }
            }
            //if we didn't find a parent insert at the position generated by the Rows.Add()
            if (gridRowInsert == null)
            {
                gridRowInsert = iGridProjects.Rows.Add();
            }
            return gridRowInsert;
        }

        /// <summary>
        /// Adds one to level for each ancestor it finds in the grid, recursing up the parent chain.
        /// Example with no groups: a grandchild G under C under P finds C (1), then P (2), and P
        /// has no parent, so G gets level 2.
        /// </summary>
        private void CalculateLevelForChildQuote(ProjectGridDisplayQuoteInfo quote, ref int level)
        {
            foreach (iGRow gridRow in this.iGridProjects.Rows)
            {
                if (gridRow.Type == iGRowType.Normal && gridRow.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo checkQuote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    if (checkQuote.QuoteID == quote.ParentQuoteID)
                    {
                        ++level;
                        if (checkQuote.ParentQuoteID != Guid.Empty)
                        {
                            CalculateLevelForChildQuote(checkQuote, ref level);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills one row's cells from a quote's display data. A programming point can veto the add
        /// or update, and in that case the row is left as it was.
        /// </summary>
        private void AddQuoteToGrid(iGRow row, ProjectGridDisplayQuoteInfo quote)
        {
            BeforeAddOrUpdateQuoteInProjectGridParameters beforeAddParams = new BeforeAddOrUpdateQuoteInProjectGridParameters(quote, m_oAppObject, row);
            if (!m_oProgrammingPoints.BeforeAddOrUpdateQuoteInProjectGrid(beforeAddParams))
            {
                return;
            }
            // Tag is how every other method recognises a quote row and reaches its data.
            row.Tag = quote;
            if (m_lSelectedQuotes.Contains(quote.QuoteID))
            {
                row.CellStyle = m_cDefaultSelectedColorStyle;
                ExpandRowParents(row);
                row.EnsureVisible();
            }
            // Cells are filled per column by field type; columns whose key matches no field in the
            // view are skipped, and field types not listed below get no value.
            foreach (iGCol col in iGridProjects.Cols)
            {
                CenterPointViewFieldProjectGrid field = CenterPointViewFieldProjectGrid.GetField(m_oCurrentView.Fields, (CenterpointProjectGridFields)int.Parse(col.Key));
                if (field == null)
                {
                    continue;
                }
                DisplayValue displayValue;
                switch (field.FieldType)
                {
                    case CenterpointProjectGridFields.CustomField1:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.CustomField1);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = displayValue.FieldData;
                        }
                        break;
                    case CenterpointProjectGridFields.CustomField2:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.CustomField2);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = displayValue.FieldData;
                        }
                        break;
                    case CenterpointProjectGridFields.ContactName:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.ContactName);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = displayValue.FieldData;
                        }
                        break;
                    case CenterpointProjectGridFields.LastModified:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.LastModified);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = ((DateTime)displayValue.FieldData).ToShortDateString();
                            // The cell shows the short date text while AuxValue holds ticks, so
                            // the ByAuxValue sort set in DisplayView is chronological.
                            row.Cells[col.Key].AuxValue = ((DateTime)displayValue.FieldData).Ticks;
                        }
                        break;
                    case CenterpointProjectGridFields.BookDate:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.BookDate);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = displayValue.FieldData;
                            row.Cells[col.Key].AuxValue = ((DateTime)displayValue.FieldData).Ticks;
                        }
                        break;
                    case CenterpointProjectGridFields.PONumber:
                        displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.PONumber);
                        if (displayValue != null)
                        {
                            row.Cells[col.Key].Value = displayValue.FieldData;
                        }
                        break;
                    case CenterpointProjectGridFields.ProjectName:
                        row.Cells[col.Key].Value = quote.ProjectName;
                        break;
                    case CenterpointProjectGridFields.QuoteName:
                        // With a configured tab prefix the programming point builds the shown name
                        // from a temporary quotation; an empty result falls back to the plain
                        // quote name.
                        if (!string.IsNullOrEmpty(m_oAppObject.AppConfig.QuoteTabPrefix))
                        {
                            clsQuotation quoteForName = new clsQuotation();
                            quoteForName.QuotationName = quote.QuoteName;
                            string prefixedName = m_oProgrammingPoints.SetQuotationNameByPrefix(quoteForName, m_oAppObject.AppConfig);
                            if (!string.IsNullOrEmpty(prefixedName))
                            {
                                row.Cells[col.Key].Value = prefixedName;
                            }
                            else
                            {
                                row.Cells[col.Key].Value = quote.QuoteName;
                            }
                        }
                        else
                        {
                            row.Cells[col.Key].Value = quote.QuoteName;
                        }
                        break;
                    case CenterpointProjectGridFields.QuoteNumber:
                        row.Cells[col.Key].Value = quote.QuoteNumber;
                        row.Cells[col.Key].AuxValue = quote.QuoteNumberInt;
                        break;
                    case CenterpointProjectGridFields.QuoteStatus:
                        // The aggregate manufacturing status is used for sorting and group text
                        // only when that option is on. A quote in a workflow queue is shown as
                        // Ordered to users with OrderStartWorkflow, unless it is already Ordered
                        // or Canceled.
                        ScheduledStatus? manufacturingStatus = null;
                        if (m_bAggregateQuoteStatusesEverShown)
                        {
                            manufacturingStatus = quote.ManufacturingStatus;
                        }
                        QuoteStatus displayStatus = quote.QuoteStatus;
                        if (displayStatus != QuoteStatus.Ordered && displayStatus != QuoteStatus.Canceled)
                        {
                            if (quote.WorkflowQueueStatus > 0 && m_oAppObject.User.ValidateSecurity("OrderStartWorkflow"))
                            {
                                displayStatus = QuoteStatus.Ordered;
                            }
                        }
                        // A custom image is appended to the image list and the cell points at the
                        // last index; otherwise the helper picks one of the indexed status icons.
                        if (quote.CustomImage != null)
                        {
                            imageListStatusIcons.Images.Add(quote.CustomImage);
                            row.Cells[col.Key].ImageIndex = imageListStatusIcons.Images.Count - 1;
                        }
                        else
                        {
                            row.Cells[col.Key].ImageIndex = ProjectControlGridHelpers.GetImageIndex(!m_oAppObject.User.Manufacturer, displayStatus, quote.ChildType, quote.QuoteError, quote.QuoteFlag, quote.Dirty == 1, quote.HasNoManufacturerLines, quote.ManufacturingStatus);
                        }
                        row.Cells[col.Key].AuxValue = ProjectControlGridHelpers.GetQuoteStatusSortIndex(displayStatus, manufacturingStatus);
                        // Cell text is only written when the status column is grouped, so the
                        // auto-group has text to group on; ungrouped status cells show just the
                        // icon.
                        if (col.GroupIndex > -1)
                        {
                            row.Cells[col.Key].Value = manufacturingStatus.HasValue ? manufacturingStatus.Value.ToString() : quote.QuoteStatus.ToString();
                        }
                        break;
                }
            }
            row.AutoHeight();
        }

        /// <summary>
        /// Expand/collapse buttons appear when child quotes form a tree or any column is grouped;
        /// the whole toolbar is hidden only when those buttons are hidden and the user may not
        /// change the display.
        /// </summary>
        private void SetToolBarVisibility()
        {
            bool showExpandButtons = m_oCurrentView.GroupChildren || iGridProjects.GroupObject.Count > 0;
            toolStripButtonExpandAll.Visible = showExpandButtons;
            toolStripButtonCollapseAll.Visible = showExpandButtons;
            if (!m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay") && !showExpandButtons)
            {
                panelToolbar.Visible = false;
            }
            else
            {
                panelToolbar.Visible = true;
            }
        }

        /// <summary>
        /// Grouping then sorting fires the Before/After handlers that lift child rows out and put
        /// them back. With neither active but child grouping on, ExpandAll followed by CollapseAll
        /// leaves every parent row collapsed.
        /// </summary>
        private void GroupGrid()
        {
            if (HaveGroupOrSortData())
            {
                if (iGridProjects.GroupObject.Count > 0)
                {
                    iGridProjects.Group();
                }
                if (iGridProjects.SortObject.Count > 0)
                {
                    iGridProjects.Sort();
                }
            }
            else if (m_oCurrentView.GroupChildren)
            {
                iGridProjects.Rows.ExpandAll();
                iGridProjects.Rows.CollapseAll();
            }
        }

        /// <summary>
        /// Regrouping creates fresh group rows, collapsed by default through
        /// DefaultAutoGroupRow.Expanded; stored states are reapplied by Key, so a group reopens as
        /// long as its text is unchanged.
        /// </summary>
        private void RestoreGroupState()
        {
            if (m_oCurrentView.GroupChildren)
            {
                iGridProjects.Rows.ExpandAll();
                iGridProjects.Rows.CollapseAll();
            }
            foreach (iGRow row in iGridProjects.Rows)
            {
                if (row.Type == iGRowType.AutoGroup && row.Key != null && m_alExpandedGroups.ContainsKey(row.Key))
                {
                    row.Expanded = m_alExpandedGroups[row.Key];
                }
            }
        }

        /// <summary>
        /// Reopens parent quote rows recorded in m_alExpandedQuotes after a sort or group has
        /// rebuilt the rows.
        /// </summary>
        private void RestoreChildQuoteState()
        {
            foreach (iGRow row in iGridProjects.Rows)
            {
                if (row.Type == iGRowType.Normal && row.Tag != null && m_alExpandedQuotes.ContainsKey(((ProjectGridDisplayQuoteInfo)row.Tag).QuoteID))
                {
                    row.Expanded = m_alExpandedQuotes[((ProjectGridDisplayQuoteInfo)row.Tag).QuoteID];
                }
            }
        }

        /// <summary>
        /// In errors-only mode quotes without an error are skipped entirely; otherwise the quote
        /// becomes a top-level row, or a child row under its parent when child grouping is on.
        /// </summary>
        private void AddQuoteToGrid(ProjectGridDisplayQuoteInfo quote, bool reGroup, bool stopUpdates, bool setTreeGridButton)
        {
            if (stopUpdates)
                iGridProjects.BeginUpdate();
            if (m_bShowErrorsOnly && quote.QuoteError == QuoteErrors.None)
            {
                return;
            }

            iGRow gridRow = null;

            if (!m_oCurrentView.GroupChildren || quote.ParentQuoteID == Guid.Empty)
            {
                gridRow = iGridProjects.Rows.Add();
            }
            else
            {
                gridRow = GetChildQuoteRowForInsert(quote, setTreeGridButton);
            }

            AddQuoteToGrid(gridRow, quote);

            if (reGroup)
                GroupGrid();

            if (stopUpdates)
                iGridProjects.EndUpdate();
        }

        /// <summary>
        /// The first pass adds top-level quotes, or every quote when child grouping is off; the
        /// loop then adds children whose parent is already in, or whose parent is not in this batch
        /// at all. Reinsertion after a sort uses the second case: the batch holds only children,
        /// their top-level parents are still in the grid, and GetChildQuoteRowForInsert finds them
        /// there.
        /// </summary>
        private void AddQuotesToGrid(ProjectGridDisplayQuoteInfoList quotes, bool reGroup, bool setTreeGridButton)
        {
            List<Guid> insertedQuotes = new List<Guid>();
            iGridProjects.BeginUpdate();
            foreach (ProjectGridDisplayQuoteInfo quote in quotes)
            {
                if (!m_oCurrentView.GroupChildren || quote.ParentQuoteID == Guid.Empty)
                {
                    AddQuoteToGrid(quote, false, false, setTreeGridButton);
                    insertedQuotes.Add(quote.QuoteID);
                }
            }
            
            // Example with child grouping on and parent P already in the grid: batch [C1 under P,
            // G1 under C1] adds nothing in the first pass; in the loop C1 goes in because P is not
            // in the batch, then G1 because C1 is now inserted, and the counts match.
            while (insertedQuotes.Count != quotes.Count)
            {
                foreach (ProjectGridDisplayQuoteInfo quote in quotes)
                {
                    if (quote.ParentQuoteID != Guid.Empty && !insertedQuotes.Contains(quote.QuoteID))
                    {
                        if (insertedQuotes.Contains(quote.ParentQuoteID))
                        {
                            AddQuoteToGrid(quote, false, false, setTreeGridButton);
                            insertedQuotes.Add(quote.QuoteID);
                        }
                        else if (!quotes.ContainsQuote(quote.ParentQuoteID))
                        {
                            //the parent wasn't found and IS not in the list of quotes to be added to the tree so add it
                            AddQuoteToGrid(quote, false, false, setTreeGridButton);
                            // The ID is recorded even when AddQuoteToGrid skips the quote in
                            // errors-only mode, so the loop still ends.
                            insertedQuotes.Add(quote.QuoteID);
                        }
                    }
                }
            }
            if (reGroup)
                GroupGrid();
            iGridProjects.EndUpdate();
        }

        /// <summary>
        /// Removes the quote from the in-memory recent list and the local store; callers refresh
        /// the grid afterwards.
        /// </summary>
        public void RemoveQuoteFromProjectTreeAndRecentList(Guid QuoteID)
        {
            RemoveRecentQuotes(QuoteID);
            RemoveFromRecentLocalDB(QuoteID);
        }

        private void RemoveFromRecentLocalDB(Guid QuoteID)
        {
            m_oAppObject.LocalDataAccess.DeleteFromUserRecentQuotes(m_oAppObject.User.UserID, QuoteID);
        }

        /// <summary>
        /// Counts the consecutive rows below that are deeper than this row and stops at the first
        /// one that is not. A level-1 row followed by levels 2, 3 and 1 gives 2.
        /// </summary>
        private int GetChildRowCount(iGRow row)
        {
            int count = 0;
            for (int index = row.Index + 1; index < iGridProjects.Rows.Count; index++)
            {
                if (iGridProjects.Rows[index].Level > row.Level)
                {
                    ++count;
                }
                else if (iGridProjects.Rows[index].Level <= row.Level)
                    break;
            }
            return count;
        }

        /// <summary>
        /// First column in display order that is visible as a column, that is not grouped or still
        /// shown while grouped; null when there is none.
        /// </summary>
        private iGCol GetFirstNonGroupColumn()
        {
            for (int index = 0; index < iGridProjects.Cols.Count; ++index)
            {
                iGCol col = iGridProjects.Cols.FromOrder(index);
                if (col != null && (col.GroupIndex == -1 || col.ShowWhenGrouped))
                {
                    return col;
                }
            }
            return null;
        }

        #endregion

        #region Right Click(s)

        /// <summary>
        /// Rebuilt on every opening: all items are hidden, then shown and enabled for the current
        /// case. Only Visible is reset here, so Enabled, Checked and Text values carry over from
        /// the previous opening unless a branch below sets them again.
        /// </summary>
        private void contextMenuGrid_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            foreach (ToolStripItem item in this.contextMenuGrid.Items)
            {
                item.Visible = false;
            }
            // Errors-only mode offers the two error items and, for external users without the hide
            // right, the download item.
            if (m_bShowErrorsOnly)
            {
                ViewErrorMenuItem.Visible = true;
                ClearErrorMenuItem.Visible = true;
                menuItemDownloadQuote.Visible = !m_oAppObject.User.Manufacturer && !m_oAppObject.User.ValidateSecurity("HideProjectGridDownloadFromServer");
            }
            else
            {
                this.menuItemReadOnly.Checked = false;
                // Vendor mode has its own short rules, and the checks at the end of this method
                // are skipped for it.
                if (m_oAppObject.VendorMode)
                {
                    SetMenuForVendorMode();
                    return;
                }

                bool bDeleteAvailable = false;
                bool bCancelOrderAvailable = false;
                bool bUnCancelOrderAvailable = false;
                bool bEditReturnAvailable = false;
                bool bBooked = false;
                bool bAllowQuoteCreation = !m_oAppObject.User.ValidateSecurity("DisableNewQuote");
                
                //for new menu item - Ship Order
                bool bShipOrderAvailable = false;
                bool bGroupIsSelected = false;

                mnuItmUpdatePrice.Text = m_oAppObject.AppConfig.UpdateQuotePriceText;

                mnuItemProjectInfo.Text = m_oAppObject.AppConfig.ProjectInfoText;
                mnuServiceOrder.Text = m_oAppObject.AppConfig.ServiceOrderButtonCaption;
                mnuServiceOrder.Enabled = m_oAppObject.NetworkIsAvailable;
            
                //if this is a vendor (Vendor Portal) then they cannot remove items from the list.
                menuItemClearTree.Visible = m_oAppObject.User.Manufacturer;

                // For external users the delete item reads as removal from the tree on every
                // opening.
                if (!m_oAppObject.User.Manufacturer)
                {
                    menuItemDelete.Text = Strings.RemoveFromTree;
                }

                menuItemEditReturn.Text = m_oAppObject.AppConfig.NewReturnButtonText;

                mnuItmContractAdjustment.Text = m_oAppObject.AppConfig.ContractAdjustmentsText;
                
                mnuItmTemplateOption.Text = "Add " + m_oAppObject.AppConfig.SystemNameTemplateSingular + " Option";

                // Nothing is offered for a row while the application is disabled; the else branch
                // at the end covers this and the no-selection case.
                if (iGridProjects.SelectedRows.Count > 0 && !m_oAppObject.ApplicationDisabled)
                {
                    iGRow gridRow = iGridProjects.SelectedRows[0];
                    if (gridRow.Key != null)
                    {
                        // Group row keys start with the grouped column's field-type number; number
                        // 1 gets project-level actions and its group text is treated as a project
                        // name, while any other group row cancels the menu.
                        if (int.Parse(gridRow.Key.Split('^')[0]) == 1)
                        {
                            UpdatePKMenuItem.Enabled = false;
                            bGroupIsSelected = true;
                            // Delete is offered on a group row only when that row has a Tag.
                            bDeleteAvailable = gridRow.Tag != null;
                            if (iGridProjects.SelectedRows.Count > 1)
                            {
                                CopyMenuItem.Enabled = false;
                                menuItemCreateAlternate.Enabled = false;
                                menuItemDPRatings.Enabled = false;
                                menuItemNewPO.Enabled = false;
                                mnuOpportunity.Enabled = false;
                                NewQuoteMenuItem.Enabled = false;
                                NewQuoteFromQuoteMenuItem.Enabled = false;
                                UpdatePKMenuItem.Enabled = false;
                                ViewErrorMenuItem.Visible = false;
                            }
                            else
                            {
                                // For a single project group the new-quote items are enabled;
                                // cancelling is not offered for groups.
                                menuItemCancelOrder.Visible = false;
                                menuItemDPRatings.Enabled = true;
                                NewQuoteMenuItem.Enabled = bAllowQuoteCreation;
                                NewQuoteMenuItem.Visible = bAllowQuoteCreation;
                                NewQuoteFromQuoteMenuItem.Enabled = true;
                                menuItemNewPO.Enabled = true;
                            }
                            this.mnuRemoveFromVerificationQueue.Visible = false;
                        }
                        else
                        {
                            e.Cancel = true;
                        }
                    }
                    else
                    {

                        if (gridRow.Tag != null)
                        {
                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                            menuItemDownloadQuote.Visible = !m_oAppObject.User.Manufacturer && !m_oAppObject.User.ValidateSecurity("HideProjectGridDownloadFromServer");
                            // The regular download is disabled when the local copy is incomplete,
                            // leaving the full download.
                            mnuRegularDownload.Enabled = !m_oAppObject.LocalDataAccess.QuoteHasMissingData(quote.QuoteID);
                            mnuUpdateFromCache.Visible = !m_oAppObject.User.Manufacturer && m_oAppObject.AppConfig.AllowDataCaching && m_oAppObject.LocalDataAccess.QuoteCacheOptions.Enabled && !m_oAppObject.User.ValidateSecurity("HideProjectGridUpdateFromCache");
                            menuItemClearTree.Visible = false;
                            mnuOpportunity.Visible = m_oAppObject.AppConfig.AllowCreateQuoteFromOpportunity && !m_oAppObject.User.ValidateSecurity("CannotImportOpportunity");
                            mnuOpportunity.Enabled = m_oAppObject.NetworkIsAvailable;
                            // This value counts for multi-select and read-only rows; for a single
                            // editable quote the credit item is recomputed further down.
                            mnuCreateCredit.Visible = m_oAppObject.User.Manufacturer && (((m_oAppObject.AppConfig.AllowCredits && m_oAppObject.User.ValidateSecurity("CanModifyCredits")) && (quote.IsInvoiced || quote.ChildType != ChildQuoteTypes.None)) || m_oAppObject.AppConfig.OnlyAllowReturnsWhenInvoiced);
                            bEditReturnAvailable = (quote.IsInvoiced || quote.ChildType != ChildQuoteTypes.None || !m_oAppObject.AppConfig.OnlyAllowReturnsWhenInvoiced);
                            // && binds tighter than ||, so this reads (ReadOnly and no override
                            // right) or rubber stamp pending. A read-only quote whose user holds
                            // ModifyReadOnlyQuotes and whose status is ordinary is not treated as
                            // read-only.
                            bool readOnly = (quote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                            // Per-quote permission is checked only when deleting can ever be
                            // offered.
                            if (m_bDeleteIsEverAvailable)
                            {
                                bDeleteAvailable = ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly);
                            }
                            // A programming point decides whether the custom item shows, whether
                            // it is enabled, and its caption.
                            InitCustomProjectControlMenuItemParams iCPCMI = new InitCustomProjectControlMenuItemParams(m_oAppObject, iGridProjects.SelectedRows.Count);
                            iCPCMI.ItemTypeCode = CustomProjectControlMenuItemType.NewQuoteFromQuote;
                            m_oProgrammingPoints.InitCustomProjectControlMenuItem(iCPCMI);
                            mnuCustomItem1.Visible = iCPCMI.Visible;
                            mnuCustomItem1.Enabled = iCPCMI.Enabled;
                            mnuCustomItem1.Text = iCPCMI.ItemText;

                            // With several rows selected, actions that work on one quote are
                            // disabled; those handlers only ever act on the first selected row.
                            if (iGridProjects.SelectedRows.Count > 1)
                            {
                                CopyMenuItem.Enabled = false;
                                menuItemCreateAlternate.Enabled = false;
                                menuItemDownloadQuote.Visible = false;
                                menuItemDPRatings.Enabled = false;
                                menuItemNewPO.Enabled = false;
                                mnuItmUpdatePrice.Visible = false;
                                mnuServiceOrder.Enabled = false;
                                NewQuoteFromQuoteMenuItem.Enabled = false;
                                NewQuoteMenuItem.Enabled = false;
                                UpdatePKMenuItem.Enabled = false;
                                toolStripMenuItemCreateTemplate.Enabled = false;
                                bEditReturnAvailable = false;
                                this.mnuRemoveFromVerificationQueue.Visible = false;
                            }
                            else
                            {
                                // The Read-only item is a toggle that shows the current flag;
                                // users blocked from changing it can still clear it on a read-only
                                // quote when they hold ModifyReadOnlyQuotes.
                                menuItemReadOnly.Visible = true;
                                menuItemReadOnly.Enabled = !m_oAppObject.User.ValidateSecurity("CannotModifyReadOnlyFlag");
                                if (quote.ReadOnly)
                                {
                                    this.menuItemReadOnly.Checked = true;
                                    if (m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                                    {
                                        menuItemReadOnly.Enabled = true;
                                    }
                                }
                                // Read-only rows offer print, copy, create alternate, new quote
                                // and new PO, but no saving, pricing or ratings.
                                if (readOnly || quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed)
                                {
                                    //any write or modification should be disabled
                                    if (m_oAppObject.User.Manufacturer)
                                    {
                                        menuItem1.Visible = !(m_oAppObject.User.ValidateSecurity("CannotUnlockQuotes"));
                                        menuItemReadOnly.Visible = true;
                                        // && before ||: (may change the flag and not rubber stamp
                                        // pending) or override right. A rubber stamp pending quote
                                        // is therefore only togglable with ModifyReadOnlyQuotes.
                                        menuItemReadOnly.Enabled = !m_oAppObject.User.ValidateSecurity("CannotModifyReadOnlyFlag") && quote.QuoteStatus != QuoteStatus.RubberStampNotYetProcessed || m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes");
                                    }
                                    mnuItmUpdatePrice.Visible = false;
                                    menuItemPrint.Visible = !m_oAppObject.User.ValidateSecurity("HideProjectGridPrint");
                                    CopyMenuItem.Enabled = true;
                                    CopyMenuItem.Visible = CopyQuoteHelper.ShowCopyQuoteWorkflow(m_oAppObject);
                                    // Manufacturers may always create alternates from a read-only
                                    // quote; others only from a rubber stamp pending one.
                                    if (m_oAppObject.User.Manufacturer)
                                    {
                                        menuItemCreateAlternate.Enabled = true;
                                        menuItemCreateAlternate.Visible = true;
                                    }
                                    else
                                    {
                                        menuItemCreateAlternate.Enabled = quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed;
                                        menuItemCreateAlternate.Visible = quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed;
                                    }
                                    UpdatePKMenuItem.Enabled = false;
                                    UpdatePKMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("HideProjectGridUpdatePK");
                                    menuItemDPRatings.Enabled = false;
                                    NewQuoteMenuItem.Enabled = bAllowQuoteCreation;
                                    NewQuoteMenuItem.Visible = bAllowQuoteCreation;
                                    menuItemNewPO.Enabled = true;
                                    NewQuoteFromQuoteMenuItem.Enabled = true;
                                    if (quote.QuoteError != QuoteErrors.None)
                                    {
                                        ViewErrorMenuItem.Visible = true;
                                    }
                                    // Credit and return children lose error viewing, copying, new
                                    // quotes, printing and downloading as well.
                                    if (quote.ChildType == ChildQuoteTypes.Credit || quote.ChildType == ChildQuoteTypes.Return)
                                    {
                                        this.ViewErrorMenuItem.Visible = false;
                                        this.CopyMenuItem.Enabled = false;
                                        this.NewQuoteMenuItem.Enabled = false;
                                        this.menuItemPrint.Visible = false;
                                        this.menuItemDownloadQuote.Visible = false;
                                        this.NewQuoteFromQuoteMenuItem.Enabled = false;
                                    }
                                    this.mnuItmUpdatePrice.Visible = false;
                                    // The verification-queue item is shown but disabled here.
                                    if ((m_oAppObject.User.Manufacturer) && (m_oAppObject.User.ValidateSecurity("CanVerifyQuotes")))
                                    {
                                        this.mnuRemoveFromVerificationQueue.Visible = true;
                                        this.mnuRemoveFromVerificationQueue.Enabled = false;
                                    }
                                }
                                else
                                {
                                    // Editable single quote: each item is decided from the quote's
                                    // status, flags and error and from whether the quote is open.
                                    menuItemPrint.Visible = !m_oAppObject.User.ValidateSecurity("HideProjectGridPrint");
                                    if (m_oAppObject.User.Manufacturer)
                                    {
                                        menuItem1.Visible = !(m_oAppObject.User.ValidateSecurity("CannotUnlockQuotes"));
                                    }
                                    CopyMenuItem.Enabled = true;
                                    CopyMenuItem.Visible = CopyQuoteHelper.ShowCopyQuoteWorkflow(m_oAppObject);
                                    // For these three statuses only Enabled is set, so the item
                                    // stays hidden from the reset at the top.
                                    switch (quote.QuoteStatus)
                                    {
                                        case QuoteStatus.PendingOrderWithErrors:
                                        case QuoteStatus.PendingOrderUploadError:
                                        case QuoteStatus.ReadyToCreateWebOrderJD:
                                            menuItemCreateAlternate.Enabled = false;
                                            break;
                                        default:
                                            menuItemCreateAlternate.Enabled = true;
                                            menuItemCreateAlternate.Visible = true;
                                            break;
                                    }
                                    //You don't want to save over an order if it can never be changed.
                                    if (((m_oAppObject.AppConfig.DisableResaveOrderedQuote && quote.QuoteStatus == QuoteStatus.Ordered) || (m_oAppObject.AppConfig.DisableReSaveOrderHeldQuote && quote.QuoteStatus == QuoteStatus.OrderHeld)) && !this.IsQuoteOpen(quote.QuoteID))
                                    {
                                        UpdatePKMenuItem.Enabled = false;
                                    }
                                    else
                                    {
                                        UpdatePKMenuItem.Enabled = true;
                                        UpdatePKMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("HideProjectGridUpdatePK");
                                    }
                                    menuItemDPRatings.Enabled = true;
                                    menuItemDPRatings.Visible = m_oAppObject.AppConfig.CalculateDPRatings && m_oAppObject.User.ValidateSecurity("CalculateDPRatings");
                                    NewQuoteMenuItem.Enabled = bAllowQuoteCreation;
                                    NewQuoteMenuItem.Visible = bAllowQuoteCreation;
                                    NewQuoteFromQuoteMenuItem.Enabled = true;

                                    menuItemNewPO.Enabled = NewQuoteMenuItem.Enabled;
                                    mnuItemForecast.Visible = m_oAppObject.AppConfig.AllowForecasting;
                                    mnuItemForecast.Enabled = (mnuItemForecast.Visible);

                                    //these require some additional logic in the programming points
                                    mnuItmRevertToActive.Visible = this.m_oProgrammingPoints.AllowRevertToActiveOnQuote(quote.QuoteStatus);
                                    mnuItmRevertToActive.Enabled = mnuItmRevertToActive.Visible;

                                    if (quote.QuoteError != QuoteErrors.None)
                                    {
                                        ViewErrorMenuItem.Visible = true;
                                        ClearErrorMenuItem.Visible = true;
                                    }
                                    if (quote.QuoteStatus == QuoteStatus.Certified)
                                    {
                                        menuItemRemoveCertify.Visible = true;
                                    }
                                    // Together these branches hide both flag items for ordered
                                    // quotes and for those with upload errors; otherwise follow-up
                                    // is offered unless the user lacks the right, and clear-flag
                                    // only when a flag is set.
                                    if (quote.QuoteFlag == QuoteFlags.None && (quote.QuoteStatus != QuoteStatus.PendingOrderUploadError && quote.QuoteStatus != QuoteStatus.Ordered))
                                    {
                                        FollowUpMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("CannotFollowUp");
                                        ClearFlagMenuItem.Visible = false;
                                    }
                                    else if (quote.QuoteFlag == QuoteFlags.None && quote.QuoteStatus == QuoteStatus.PendingOrderUploadError && quote.QuoteStatus == QuoteStatus.Ordered)
                                    {
                                        FollowUpMenuItem.Visible = false;
                                        ClearFlagMenuItem.Visible = false;
                                    }
                                    else if (quote.QuoteFlag != QuoteFlags.None && (quote.QuoteStatus != QuoteStatus.PendingOrderUploadError && quote.QuoteStatus != QuoteStatus.Ordered))
                                    {
                                        FollowUpMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("CannotFollowUp");
                                        ClearFlagMenuItem.Visible = true;
                                    }
                                    else
                                    {
                                        FollowUpMenuItem.Visible = false;
                                        ClearFlagMenuItem.Visible = false;
                                    }
                                    // Cancel and uncancel can only be allowed for a quote that is
                                    // open, found by QuoteNumber; for a closed quote both stay
                                    // false, so the item is disabled.
                                    if (m_bCancelIsEverAvailable)
                                    {
                                        foreach (clsQuotation quoteInfo in m_lOpenQuotes)
                                        {
                                            
                                            if (quoteInfo.QuoteNumber == quote.QuoteNumber)
                                            {
                                                bCancelOrderAvailable = CancellationHelper.AllowCancelOrder(quoteInfo, m_oAppObject, m_oProgrammingPoints, true);
                                                bUnCancelOrderAvailable = CancellationHelper.AllowUncancelOrder(quoteInfo, m_oAppObject, m_oProgrammingPoints, true);
                                                // A first order date other than DateTime.MinValue
                                                // counts as booked and picks the order wording for
                                                // uncancel.
                                                bBooked = (quoteInfo.FirstOrderDate != DateTime.MinValue);
                                                break;
                                            }
                                        }
                                    }

                                    // Canceled quotes get an uncancel caption, order wording when
                                    // booked; others get cancel order when Ordered, otherwise
                                    // cancel quote.
                                    if (quote.QuoteStatus == QuoteStatus.Canceled)
                                    {
                                        if (bBooked)
                                        {
                                            menuItemCancelOrder.Text = Strings.UncancelOrder;
                                        }
                                        else
                                        {
                                            menuItemCancelOrder.Text = Strings.UncancelQuote;
                                        }
                                    }
                                    else
                                    {
                                        if (quote.QuoteStatus == QuoteStatus.Ordered)
                                        {
                                            menuItemCancelOrder.Text = Strings.CancelOrder;
                                        }
                                        else
                                        {
                                            menuItemCancelOrder.Text = Strings.CancelQuote;
                                        }
                                    }
                                    
                                    if ((m_oAppObject.AppConfig.SpecialOrderQuotes) && (m_oAppObject.User.ValidateSecurity("EngineerQuote")))
                                    {
                                        mnuCustomProcess.Visible = true;
                                    }

                                    if (m_oAppObject.AppConfig.AllowCredits && (quote.IsInvoiced || quote.ChildType != ChildQuoteTypes.None || !m_oAppObject.AppConfig.OnlyAllowReturnsWhenInvoiced) && m_oAppObject.User.ValidateSecurity("CanModifyCredits"))
                                    {
                                        mnuCreateCredit.Visible = true;
                                    }
                                    else
                                    {
                                        //internals can't create return/credits if not invoiced.
                                        mnuCreateCredit.Visible = false;
                                    }
                                    // When updating after booking is not allowed, saving is
                                    // disabled for quotes ready for a web order or with a book
                                    // date later than DateTime.MinValue.
                                    if (!m_oAppObject.AppConfig.AllowUpdatePKAfterBooking)
                                    {
                                        //they don't have the rights to perform the save operation
                                        //can't save if the quote has been ordered, i.e. has an order date != Jan 1, 1754,
                                        //can't save if the order is on hold (has jobcode number and still in Orders)
                                        if (quote.QuoteStatus == QuoteStatus.ReadyToCreateWebOrderJD || m_oAppObject.DataAccess.GetQuoteBookDate(quote.QuoteID) > DateTime.MinValue)
                                        {
                                            UpdatePKMenuItem.Enabled = false;
                                        }
                                    }
                                    //the ordered or held check needs to be here (as opposed to above) for it to work.
                                    if (m_oAppObject.User.ValidateSecurity("CanUpdateQuotePrice") && (quote.QuoteStatus == QuoteStatus.QuoteOnHold || quote.QuoteStatus == QuoteStatus.QuoteSpecialOrder))
                                    {
                                        mnuItmUpdatePrice.Visible = true;
                                    }
                                    else
                                    {
                                        mnuItmUpdatePrice.Visible = false;
                                    }
                                    // Update price is only enabled when an open quote has the same
                                    // QuoteNumber.
                                    mnuItmUpdatePrice.Enabled = false;

                                    foreach (clsQuotation quoteInfo in m_lOpenQuotes)
                                    {
                                        //can only do UpdatePrice if quote is open and there is a matching QuoteNumber
                                        if (quoteInfo.QuoteNumber == quote.QuoteNumber)
                                        {
                                            mnuItmUpdatePrice.Enabled = true;
                                            break;
                                        }
                                    }
                                    // Saving is disabled while the quote waits in the verification
                                    // queue.
                                    if (m_oAppObject.AppConfig.EnableQuoteVerificationQueue)
                                    {
                                        if (quote.QuoteStatus == QuoteStatus.PendingVerification)
                                        {
                                            this.UpdatePKMenuItem.Enabled = false;
                                        }
                                    }
                                    if (m_oAppObject.User.ValidateSecurity("Developer"))
                                    {
                                        menuItemViewXML.Visible = true;
                                    }
                                    // New quote appears only when creation is allowed, the grid is
                                    // not in errors-only mode and the user may edit quotes.
                                    if (bAllowQuoteCreation)
                                    {
                                        NewQuoteMenuItem.Visible = !m_bShowErrorsOnly && !m_oAppObject.User.ValidateSecurity("CannotEditQuotes");
                                    }
                                    else
                                    {
                                        NewQuoteMenuItem.Visible = bAllowQuoteCreation;
                                    }
                                    menuItemNewPO.Visible = m_oAppObject.AppConfig.EnablePOFunctionality && (m_oAppObject.User.Manufacturer || m_oAppObject.User.ValidateSecurity("DisplayPOLineItems") || m_oAppObject.User.ValidateSecurity("DisplayPOLineItemsAdmin"));
                                    CopyMenuItem.Visible = !m_bShowErrorsOnly && CopyQuoteHelper.ShowCopyQuoteWorkflow(m_oAppObject);
                                    mnuUpdateFromCache.Visible = !m_oAppObject.User.Manufacturer && m_oAppObject.AppConfig.AllowDataCaching && m_oAppObject.LocalDataAccess.QuoteCacheOptions.Enabled && !m_oAppObject.User.ValidateSecurity("HideProjectGridUpdateFromCache");
                                    // New-quote-from-quote appears only when a caption is
                                    // configured for it.
                                    if (!String.IsNullOrEmpty(m_oAppObject.AppConfig.NewQuoteFromQuoteDisplay))
                                    {
                                        //show the new quote menu for x items
                                        NewQuoteFromQuoteMenuItem.Visible = true;
                                    }
                                    else
                                    {
                                        //just show the new quote from quote as normal
                                        NewQuoteFromQuoteMenuItem.Visible = false;
                                    }

                                    // Ship order needs an Ordered quote whose manufacturing status
                                    // is NotScheduled, and never for contract adjustments.
                                    if (m_bShipOrderEverAvailable)
                                    {
                                        mnuShipOrder.Text = m_oAppObject.AppConfig.ShipOrderText;
                                        bShipOrderAvailable = (quote.QuoteStatus == QuoteStatus.Ordered && quote.ManufacturingStatus == ScheduledStatus.NotScheduled);

                                        if (quote.ChildType == ChildQuoteTypes.ContractAdjustment)
                                        {
                                            bShipOrderAvailable = false;
                                        }
                                    }

                                    // Verifiers see the item for every quote, enabled only while
                                    // it is PendingVerification.
                                    if (m_oAppObject.User.Manufacturer && (m_oAppObject.User.ValidateSecurity("CanVerifyQuotes")))
                                    {
                                        this.mnuRemoveFromVerificationQueue.Visible = true;
                                        if (quote.QuoteStatus != QuoteStatus.PendingVerification)
                                        {
                                            //don't enable if not waiting for verification
                                            this.mnuRemoveFromVerificationQueue.Enabled = false;
                                        }
                                        else
                                        {
                                            this.mnuRemoveFromVerificationQueue.Enabled = true;
                                        }
                                    }
                                    else
                                    {
                                        this.mnuRemoveFromVerificationQueue.Visible = false;
                                    }
                                    // Creating from a template needs a PendingScratchError quote
                                    // that is not a child, templates enabled in configuration and
                                    // a network connection.
                                    if (quote.QuoteStatus == QuoteStatus.PendingScratchError && quote.ChildType == ChildQuoteTypes.None && m_oAppObject != null && m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.UseQuoteTemplates && m_oAppObject.NetworkIsAvailable)
                                    {
                                        toolStripMenuItemCreateTemplate.Enabled = true;
                                        toolStripMenuItemCreateTemplate.Visible = true;
                                    }
                                    else
                                    {
                                        toolStripMenuItemCreateTemplate.Enabled = false;
                                        toolStripMenuItemCreateTemplate.Visible = false;
                                    }
                                }

                                mnuServiceOrder.Visible = quote.QuoteStatus == QuoteStatus.Ordered && QuoteServiceOrderHelper.AllowServiceOrders(m_oAppObject);

                                // Template options need a network connection, contract quoting, a
                                // PendingScratchError quote and the CanEditTemplates right.
                                if ((m_oAppObject.NetworkIsAvailable) && (m_oAppObject.AppConfig.EnableContractQuoting) && (quote.QuoteStatus == QuoteStatus.PendingScratchError) && (m_oAppObject.User.ValidateSecurity("CanEditTemplates")))
                                {
                                    mnuItmTemplateOption.Visible = true;
                                }
                                else
                                {
                                    mnuItmTemplateOption.Visible = false;
                                }

                                // Shown for manufacturers with the search right when the remote
                                // data access check returns true.
                                mnuManufacturingDetails.Visible = m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("AllowManufacturingDetailsSearch") && m_oAppObject.RemoteDataAccessSQL.IsCalnovioEnvironment();
                                mnuItemRemoveFromProjectTree.Visible = m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("InternalUserKeepsRecentQuotes");
                                mnuItmContractAdjustment.Visible = m_oAppObject.User.Manufacturer && m_oAppObject.AppConfig.ContractAdjustmentsEnabled && m_oAppObject.User.ValidateSecurity("ContractAdjustments");
                                mnuServiceOrder.Visible = quote.QuoteStatus == QuoteStatus.Ordered && QuoteServiceOrderHelper.AllowServiceOrders(m_oAppObject);
                                // Printing pending orders with errors is hidden unless
                                // configuration allows it.
                                if (!m_oAppObject.AppConfig.AllowPrintingOfPendingOrders && quote.QuoteStatus == QuoteStatus.PendingOrderWithErrors)
                                {
                                    menuItemPrint.Visible = false;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // With nothing selected or the application disabled, the selection-dependent
                    // items are disabled or hidden.
                    mnuRemoveFromVerificationQueue.Visible = false;
                    CopyMenuItem.Enabled = false;
                    menuItemCreateAlternate.Enabled = false;
                    UpdatePKMenuItem.Enabled = false;
                    menuItemDPRatings.Enabled = false;
                    NewQuoteMenuItem.Enabled = false;
                    NewQuoteFromQuoteMenuItem.Enabled = false;
                    menuItemNewPO.Enabled = NewQuoteMenuItem.Enabled;
                    mnuItmRevertToActive.Visible = false;
                    mnuItmUpdatePrice.Visible = false;
                    mnuServiceOrder.Visible = false;
                }
                // The per-quote result only counts when the matching "ever" flag from Initialize
                // is true: delete found available for a quote still stays hidden if
                // m_bDeleteIsEverAvailable is false.
                menuItemEditReturn.Visible = bEditReturnAvailable && m_bReturnIsEverAvailable;
                menuItemDelete.Visible = bDeleteAvailable && m_bDeleteIsEverAvailable;
                // The cancel item appears for any non-group row when cancelling can ever be
                // offered, but is only enabled when the open-quote check allowed cancel or
                // uncancel.
                menuItemCancelOrder.Visible = m_bCancelIsEverAvailable && !bGroupIsSelected;
                menuItemCancelOrder.Enabled = (bCancelOrderAvailable || bUnCancelOrderAvailable);
                mnuItemProjectInfo.Enabled = iGridProjects.SelectedRows.Count == 1;
                mnuShipOrder.Visible = bShipOrderAvailable && m_bShipOrderEverAvailable;

                // In an impersonated support session with this option every item is disabled,
                // though items stay visible.
                if (m_oAppObject.User.ImpersonatedSession && m_oAppObject.AppConfig.DisableProjectContextMenuForSupportSession)
                {
                    foreach (ToolStripItem item in this.contextMenuGrid.Items)
                    {
                        item.Enabled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Vendor mode shows only a short list of items: view error, clear error, DP ratings,
        /// follow-up, clear flag, update price and clear tree; every other item keeps the hidden
        /// state set by the caller.
        /// </summary>
        private void SetMenuForVendorMode()
        {
            mnuItmUpdatePrice.Text = m_oAppObject.AppConfig.UpdateQuotePriceText;
            mnuItemProjectInfo.Enabled = iGridProjects.SelectedRows.Count == 1;
            menuItemClearTree.Visible = m_oAppObject.User.Manufacturer;
            if (iGridProjects.SelectedRows.Count > 0)
            {
                if (m_oAppObject.ApplicationDisabled)
                {
                    //do nothing...
                }
                else
                {
                    iGRow gridRow = iGridProjects.SelectedRows[0];

                    if (gridRow.Key == null)
                    {

                        if (gridRow.Tag != null)
                        {
                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                            if (!m_oAppObject.AppConfig.AllowPrintingOfPendingOrders && quote.QuoteStatus == QuoteStatus.PendingOrderWithErrors)
                            {
                                menuItemPrint.Enabled = false;
                            }
                            else
                            {
                                menuItemPrint.Enabled = true;
                            }
                            if (quote.QuoteError != QuoteErrors.None)
                            {
                                ViewErrorMenuItem.Visible = true;
                            }
                            // Editing items need the quote to be editable or the override right;
                            // the update-PK rules mirror the full menu in a single chain.
                            if (!quote.ReadOnly || m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                            {
                                menuItemDPRatings.Enabled = true;
                                menuItemDPRatings.Visible = m_oAppObject.AppConfig.CalculateDPRatings && m_oAppObject.User.ValidateSecurity("CalculateDPRatings");
                                if (quote.QuoteError != QuoteErrors.None)
                                {
                                    ClearErrorMenuItem.Visible = true;
                                }
                                if (quote.QuoteFlag == QuoteFlags.None && (quote.QuoteStatus != QuoteStatus.PendingOrderUploadError && quote.QuoteStatus != QuoteStatus.Ordered))
                                {
                                    FollowUpMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("CannotFollowUp");
                                }
                                else if (quote.QuoteFlag != QuoteFlags.None && (quote.QuoteStatus != QuoteStatus.PendingOrderUploadError && quote.QuoteStatus != QuoteStatus.Ordered))
                                {
                                    FollowUpMenuItem.Visible = !m_oAppObject.User.ValidateSecurity("CannotFollowUp");
                                    ClearFlagMenuItem.Visible = true;
                                }
                                if (!m_oAppObject.AppConfig.AllowUpdatePKAfterBooking && (quote.QuoteStatus == QuoteStatus.ReadyToCreateWebOrderJD || m_oAppObject.DataAccess.GetQuoteBookDate(quote.QuoteID) > DateTime.MinValue))
                                {
                                    UpdatePKMenuItem.Enabled = false;
                                }
                                else if (m_oAppObject.AppConfig.EnableQuoteVerificationQueue && quote.QuoteStatus == QuoteStatus.PendingVerification)
                                {
                                    UpdatePKMenuItem.Enabled = false;
                                }
                                else if (((m_oAppObject.AppConfig.DisableResaveOrderedQuote && quote.QuoteStatus == QuoteStatus.Ordered) || (m_oAppObject.AppConfig.DisableReSaveOrderHeldQuote && quote.QuoteStatus == QuoteStatus.OrderHeld)) && !this.IsQuoteOpen(quote.QuoteID))
                                {
                                    UpdatePKMenuItem.Enabled = false;
                                }
                                else
                                {
                                    UpdatePKMenuItem.Enabled = true;
                                }
                                if (m_oAppObject.User.ValidateSecurity("CanUpdateQuotePrice"))
                                {
                                    if (quote.QuoteStatus == QuoteStatus.QuoteOnHold || quote.QuoteStatus == QuoteStatus.QuoteSpecialOrder)
                                    {
                                        mnuItmUpdatePrice.Visible = true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// The current column layout is saved first so the dialog starts from what is on screen. On
        /// OK the chosen view becomes the default and is stored, rows and remembered expansion are
        /// dropped, columns are rebuilt before rows because AddQuoteToGrid needs them, and
        /// everything starts collapsed.
        /// </summary>
        private void toolStripButtonDisplaySettings_Click(object sender, EventArgs e)
        {
            //save the current settings to the user
            m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.AddCenterpointView(GetViewFromGrid(false), false);
            FormProjectGridDisplaySettings form = new FormProjectGridDisplaySettings(this.ParentForm.Icon, m_oAppObject, m_oCurrentView);
            if (form.ShowDialog(this) == DialogResult.OK)
            {
                m_oCurrentView = form.View;
                m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.DefaultViewID = m_oCurrentView.ViewID;
                m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.AddCenterpointView(m_oCurrentView, false);
                iGridProjects.Rows.Clear();
                m_alExpandedGroups.Clear();
                m_alExpandedQuotes.Clear();
                DisplayView();
                BuildQuoteList();
                iGridProjects.Rows.CollapseAll();
            }
        }

        #region grid events

        /// <summary>
        /// Supplies the grouping value for the date columns set to CustomGrouping in DisplayView:
        /// the date is mapped to an Outlook-style range so rows fall into ranges instead of one
        /// group per date; a missing value is passed to the helper as null.
        /// </summary>
        private void iGridProjects_CustomGroupValue(object sender, iGCustomGroupValueEventArgs e)
        {
            iGCell gridCell = iGridProjects.Cells[e.RowIndex, e.ColIndex];
            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)iGridProjects.Rows[e.RowIndex].Tag;
            if (gridCell.ColKey == Convert.ToInt32(CenterpointProjectGridFields.LastModified).ToString())
            {
                DisplayValue displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.LastModified);
                if(displayValue != null)
                {
                    e.Value = ProjectControlGridHelpers.ConvertToOutlookStyleDate(displayValue.FieldData);
                }
                else
                {
                    e.Value = ProjectControlGridHelpers.ConvertToOutlookStyleDate(null);
                }
            }
            else if (gridCell.ColKey == Convert.ToInt32(CenterpointProjectGridFields.BookDate).ToString())
            {
                DisplayValue displayValue = quote.OtherDisplayValues.GetField(ProjectTreeFieldType.BookDate);
                if (displayValue != null)
                {
                    e.Value = ProjectControlGridHelpers.ConvertToOutlookStyleDate(displayValue.FieldData);
                }
                else
                {
                    e.Value = ProjectControlGridHelpers.ConvertToOutlookStyleDate(null);
                }
            }


        }

        /// <summary>
        /// Sets the text of each new group row and then its Key. Status groups turn the cell's icon
        /// index back into a status name, date groups get the range label of the grouped row's
        /// date, and others strip the leading "column caption:" text.
        /// </summary>
        private void iGridProjects_AfterAutoGroupRowCreated(object sender, iGAfterAutoGroupRowCreatedEventArgs e)
        {
            iGCell groupRowTextCell;
            CenterpointProjectGridFields fieldType = (CenterpointProjectGridFields)(int.Parse(iGridProjects.Cols[e.GroupedColIndex].Key));
            groupRowTextCell = iGridProjects.RowTextCol.Cells[e.AutoGroupRowIndex];
            switch (fieldType)
            {
                case CenterpointProjectGridFields.QuoteStatus:
                    groupRowTextCell.Value = ProjectControlGridHelpers.ConvertImageIndexToQuoteStatus(groupRowTextCell.ImageIndex, m_oProgrammingPoints);
                    break;
                case CenterpointProjectGridFields.LastModified:
                case CenterpointProjectGridFields.BookDate:
                    object cellValue = iGridProjects.Cells[e.GroupedRowIndex, e.GroupedColIndex].Value;
                    if (cellValue != null)
                    {
                        OutlookStyleDates outlookStyleDates = ProjectControlGridHelpers.ConvertToOutlookStyleDate(Convert.ToDateTime(cellValue));
                        groupRowTextCell.Value = ProjectControlGridHelpers.ConvertToOutlookStyleDateString(outlookStyleDates);
                    }
                    else
                    {
                        // If the text reads "Project: Alpha", the result is " Alpha" with a
                        // leading space, which is why code reading group text calls Trim.
                        groupRowTextCell.Value = groupRowTextCell.Text.Replace(iGridProjects.Cols[e.GroupedColIndex].Text + ":", String.Empty);
                    }
                    break;
                default:
                    groupRowTextCell.Value = groupRowTextCell.Text.Replace(iGridProjects.Cols[e.GroupedColIndex].Text + ":", String.Empty);
                    break;
            }
            iGRow autoGroupRow = iGridProjects.Rows[e.AutoGroupRowIndex];
            // Example: column key "1" with text "Alpha" gives "1^Alpha"; the expansion
            // dictionaries use the whole key and the menu code reads the part before the first
            // "^".
            autoGroupRow.Key = iGridProjects.Cols[e.GroupedColIndex].Key + "^" + autoGroupRow.RowTextCell.Text;
            autoGroupRow.CellStyle = iGridProjects.GroupRowLevelStyles[0];
        }

        /// <summary>
        /// Records every expand or collapse so later rebuilds can restore it: keyed rows go to the
        /// group dictionary, and parent quote rows whose tree button is exactly Visible | Collapsed
        /// go to the quote dictionary by ID.
        /// </summary>
        private void iGridProjects_AfterRowStateChanged(object sender, iGAfterRowStateChangedEventArgs e)
        {
            iGRow row = iGridProjects.Rows[e.RowIndex];
            if (row != null && row.Key != null)
            {
                if (m_alExpandedGroups.ContainsKey(row.Key))
                {
                    m_alExpandedGroups[row.Key] = e.Expanded;
                }
                else
                {
                    m_alExpandedGroups.Add(row.Key, e.Expanded);
                }
            }
            else if(row != null && row.Tag != null && row.TreeButton == (iGTreeButtonState.Visible | iGTreeButtonState.Collapsed))
            {
                ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                if (m_alExpandedQuotes.ContainsKey(quote.QuoteID))
                {
                    m_alExpandedQuotes[quote.QuoteID] = e.Expanded;
                }
                else
                {
                    m_alExpandedQuotes.Add(quote.QuoteID, e.Expanded);
                }
                if (m_oAppObject.AppConfig.AutoWidthWhenExpandingChildrenInGridBasedProjectTree && e.Expanded)
                {
                    //the child rows are causing the expanding rows to not fit within the column
                    //manually adjust the AutoWidth just for the child rows that are becoming visisble
                    if (row.Level >= iGridProjects.GroupObject.Count)
                    {
                        // Optionally widens the first visible non-group column to fit the rows
                        // just revealed, measured from the expanded row over its child row count;
                        // only rows at or below the group depth, that is quote rows, qualify.
                        iGCol firstCol = GetFirstNonGroupColumn();
                        if (firstCol != null)
                        {
                            firstCol.AutoWidth(e.RowIndex, GetChildRowCount(row), false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Vendor mode ignores double-clicks. With a SelectedQuote subscriber, returns go to the
        /// return editor, credits to the credit handler, template options with an error show the
        /// error text, and any other quote is highlighted and raised through SelectedQuote.
        /// </summary>
        private void iGridProjects_DoubleClick(object sender, EventArgs e)
        {
            if (m_oAppObject.VendorMode)
            {
                return;
            }
            iGRow row = iGridProjects.Rows.FromY(((MouseEventArgs)e).Y);
            if (row != null)
            {
                ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                if (quote != null)
                {
                    if (SelectedQuote != null && quote.ChildType == ChildQuoteTypes.Return)
                    {
                        menuItemEditReturn_Click(null, null);
                        return;
                    }
                    else if (SelectedQuote != null && quote.ChildType == ChildQuoteTypes.Credit)
                    {
                        if (CreateCreditClicked != null)
                        {
                            mnuCreateCredit_Click(null, null);
                        }
                        return;
                    }
                    else if (SelectedQuote != null && (quote.ChildType == ChildQuoteTypes.TemplateOption && quote.QuoteError != QuoteErrors.None))
                    {
                        FormViewMessage formViewMessage = new FormViewMessage(m_oAppObject.DataAccess.GetQuoteErrorMessage(quote.QuoteID));
                        formViewMessage.ShowDialog();
                        return;
                    }
                    else if (SelectedQuote != null)
                    {
                        // UnSelectQuote clears at most one earlier highlight before this quote is
                        // highlighted.
                        UnSelectQuote();
                        if (!m_lSelectedQuotes.Contains(quote.QuoteID))
                        {
                            m_lSelectedQuotes.Add(quote.QuoteID);
                        }
                        row.CellStyle = m_cDefaultSelectedColorStyle;
                        ExpandRowParents(row);
                        row.EnsureVisible();
                        SelectedQuote(quote.QuoteID);
                        // If the host did not open the quote while handling SelectedQuote, the
                        // highlight and the recorded selection are taken back.
                        if (m_lSelectedQuotes.Contains(quote.QuoteID) && !(IsQuoteOpen(quote.QuoteID)))
                        {
                            row.CellStyle = m_cDefaultColorStyle;
                            m_lSelectedQuotes.Remove(quote.QuoteID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clearing the dictionaries means later sorts and regroups restore nothing, so rows stay
        /// collapsed.
        /// </summary>
        private void toolStripButtonCollapseAll_Click(object sender, EventArgs e)
        {
            iGridProjects.Rows.CollapseAll();
            m_alExpandedGroups.Clear();
            m_alExpandedQuotes.Clear();
        }

        private void toolStripButtonExpandAll_Click(object sender, EventArgs e)
        {
            ExpandGridAll();
        }

        /// <summary>
        /// After expanding, the state of every group and quote row is recorded so the next sort or
        /// regroup keeps them open.
        /// </summary>
        private void ExpandGridAll()
        {
            iGridProjects.Rows.ExpandAll();

            foreach (iGRow row in iGridProjects.Rows)
            {
                if (row.Type == iGRowType.AutoGroup)
                {
                    if (m_alExpandedGroups.ContainsKey(row.Key))
                    {
                        m_alExpandedGroups[row.Key] = row.Expanded;
                    }
                    else
                    {
                        m_alExpandedGroups.Add(row.Key, row.Expanded);
                    }
                }
                else if (row.Type == iGRowType.Normal && row.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                    if (m_alExpandedQuotes.ContainsKey(quote.QuoteID))
                    {
                        m_alExpandedQuotes[quote.QuoteID] = row.Expanded;
                    }
                    else
                    {
                        m_alExpandedQuotes.Add(quote.QuoteID, row.Expanded);
                    }
                }
            }
        }

        private void iGridProjects_CustomSort(object sender, iGCustomSortEventArgs e)
        {
        }

        /// <summary>
        /// The grid cannot group child rows in place, so rows with GridLevel above zero,
        /// grandchildren included, are held in m_alQuotesThatCannotBeSorted and taken out before
        /// grouping starts.
        /// </summary>
        private void iGridProjects_BeforeContentsGrouped(object sender, EventArgs e)
        {
            List<iGRow> childRowsToRemove = new List<iGRow>();
            m_alQuotesThatCannotBeSorted.Clear();
            foreach (iGRow row in iGridProjects.Rows)
            {
                if (row.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                    if (quote.GridLevel > 0)
                    {
                        m_alQuotesThatCannotBeSorted.Add(quote);
                        childRowsToRemove.Add(row);
                    }
                }
            }
            // A row's index follows the removals before it, so each row is removed at its own index.
            foreach (iGRow row in childRowsToRemove)
            {
                iGridProjects.Rows.RemoveAt(row.Index);
            }
        }

        private void iGridProjects_AfterContentsGrouped(object sender, EventArgs e)
        {
            //add all the child quotes back in.
            AddQuotesToGrid(m_alQuotesThatCannotBeSorted, false, true);
            // reGroup is false when the children go back in, because GroupGrid would start another
            // group and sort and fire these handlers again. Tree buttons are set again on the
            // parents, then group and parent states are restored.
            m_alQuotesThatCannotBeSorted.Clear();
            RestoreGroupState();
            if (m_oCurrentView.GroupChildren)
            {
                RestoreChildQuoteState();
            }
        }

        /// <summary>
        /// Same reinsertion as after grouping. GroupGrid groups and then sorts, so one call lifts
        /// the children out and puts them back twice.
        /// </summary>
        private void iGridProjects_AfterContentsSorted(object sender, EventArgs e)
        {
            //add all the child quotes back in.
            AddQuotesToGrid(m_alQuotesThatCannotBeSorted, false, true);
            m_alQuotesThatCannotBeSorted.Clear();
            RestoreGroupState();
            if (m_oCurrentView.GroupChildren)
            {
                RestoreChildQuoteState();
            }
        }

        /// <summary>
        /// Mirror of BeforeContentsGrouped for sorting: child rows are lifted out so the sort only
        /// reorders top-level rows.
        /// </summary>
        private void iGridProjects_BeforeContentsSorted(object sender, EventArgs e)
        {
            List<iGRow> childRowsToRemove = new List<iGRow>();
            m_alQuotesThatCannotBeSorted.Clear();
            foreach (iGRow row in iGridProjects.Rows)
            {
                if (row.Tag != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                    if (quote.GridLevel > 0)
                    {
                        m_alQuotesThatCannotBeSorted.Add(quote);
                        childRowsToRemove.Add(row);
                    }
                }
            }
            // As in BeforeContentsGrouped, each row is removed at its own index.
            foreach (iGRow row in childRowsToRemove)
            {
                this.iGridProjects.Rows.RemoveAt(row.Index);
            }
        }

        /// <summary>
        /// For external users whose local copy is incomplete: asks whether to download, raises
        /// DownloadQuote with all three flags true on Yes and returns true so the caller continues,
        /// and returns false on No. A complete quote returns true without asking.
        /// </summary>
        private bool VerifyCompleteQuote(ProjectGridDisplayQuoteInfo ANS)
        {
            bool returnValue = true;
            if (m_oAppObject.LocalDataAccess.QuoteHasMissingData(ANS.QuoteID))
            {
                string message = string.Empty;
                // A translated message takes the quote number as argument 0; the built-in one
                // takes the singular quote name and then the number.
                if (!String.IsNullOrEmpty(m_oAppObject.TranslationConfig.QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue))
                {
                    message = String.Format(m_oAppObject.TranslationConfig.QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue, ANS.QuoteNumber);
                }
                else
                {
                    message = String.Format(Strings.NeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps, ANS.QuoteNumber);
                }
                if (ZALDETIABox.Show(message, Strings.PartialDataOnly, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    DownloadQuote(ANS.QuoteID, true, true, true);
                }
                else
                {
                    returnValue = false;
                }
            }
            return returnValue;
        }

        #endregion

        #region RightClick Menu Event Handlers

        /// <summary>
        /// Like most handlers below, this acts only on the first selected row, whatever the
        /// selection size.
        /// </summary>
        private void ClearErrorMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (DeleteQuoteError != null)
                        DeleteQuoteError(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID);
                }
            }
        }

        private void ViewErrorMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    FormViewMessage formViewMessage = new FormViewMessage(m_oAppObject.DataAccess.GetQuoteErrorMessage(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID));
                    formViewMessage.ShowDialog(this);
                }
            }
        }

        private void ClearFlagMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (ClearQuoteFlag != null)
                        ClearQuoteFlag(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID);
                }
            }
        }

        /// <summary>
        /// Manufacturers act directly; other users must have the full quote locally first, through
        /// VerifyCompleteQuote. Most handlers below follow this split.
        /// </summary>
        private void CopyMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CopyQuote != null)
                    {
                        if (!m_oAppObject.User.Manufacturer)
                        {
                            if (VerifyCompleteQuote((ProjectGridDisplayQuoteInfo)gridRow.Tag))
                            {
                                CopyQuote(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID);
                            }
                        }
                        else
                        {
                            CopyQuote(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the delete list in two stages. First, for each selected quote row the rows
        /// directly below it that are deeper are its child quotes; for manufacturers one child that
        /// may not be deleted blocks that selected quote and shows a message. Then external users
        /// remove quotes from their tree through DeleteQuotesFromTree, while manufacturers delete
        /// each quote through DeleteQuote.
        /// </summary>
        private void menuItemDelete_Click(object sender, EventArgs e)
        {
            System.Windows.Forms.DialogResult result = DialogResult.No;
            int level, index;
            List<Guid> childQuotes = new List<Guid>();
            List<Guid> selectedQuotes = new List<Guid>();
            List<Guid> quotesNotToDelete = new List<Guid>();
            foreach (iGRow selectedRow in iGridProjects.SelectedRows)
            {
                level = selectedRow.Level;
                index = selectedRow.Index;
                ProjectGridDisplayQuoteInfo selectedQuote = (ProjectGridDisplayQuoteInfo)selectedRow.Tag;
                bool showDeleteMessage = true;
                if (selectedQuote != null)
                {
                    // Child rows follow their parent directly and sit deeper, so the walk stops at
                    // the first row at the same or a shallower level.
                    while (iGridProjects.Rows.Count > index + 1 && iGridProjects.Rows[index + 1].Level > level)
                    {
                        ++index;
                        ProjectGridDisplayQuoteInfo childQuote = (ProjectGridDisplayQuoteInfo)iGridProjects.Rows[index].Tag;
                        childQuotes.Add(childQuote.QuoteID);
                        if (m_oAppObject.User.Manufacturer)
                        {
                            bool readOnly = (childQuote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (childQuote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                            if (!ProjectControlTreeShared.DeleteIsAvailableForQuote(childQuote.QuoteStatus, m_oAppObject.User, readOnly))
                            {
                                showDeleteMessage = false;
                                quotesNotToDelete.Add(selectedQuote.QuoteID);
                                break;
                            }
                        }
                    }
                    if (showDeleteMessage)
                    {
                        selectedQuotes.AddRange(childQuotes);
                    }
                    else
                    {
                        ZALDETIABox.Show(Strings.YouDoNotHavePermissionToDeleteOneOrMoreChildQuotes + selectedQuote.QuoteNumber, Strings.Delete);
                    }
                }
            }
            // The confirmation wording depends on whether groups or several rows are selected and
            // whether children were found.
            if (!m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    if (iGridProjects.SelectedRows.Count > 1 || (iGridProjects.SelectedRows.Count == 1 && iGridProjects.SelectedRows[0].Key != null))
                    {
                        if (selectedQuotes.Count > 0)
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveAllOfTheSelectedQuotesFromYourProjectTreeChildren, Strings.RemoveQuotesFromProjectTree, MessageBoxButtons.YesNo);
                        }
                        else
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveAllOfTheSelectedQuotesFromYourProjectTree, Strings.RemoveQuotesFromProjectTree, MessageBoxButtons.YesNo);
                        }
                    }
                    else if (iGridProjects.SelectedRows.Count == 1 && iGridProjects.SelectedRows[0].Tag != null)
                    {
                        if (selectedQuotes.Count > 0)
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveThisQuoteFromYourProjectTreeChildren, Strings.RemoveQuoteFromProjectTree, MessageBoxButtons.YesNo);
                        }
                        else
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveThisQuoteFromYourProjectTree, Strings.RemoveQuoteFromProjectTree, MessageBoxButtons.YesNo);
                        }
                    }
                    if (result == DialogResult.Yes)
                    {
                        bool quotesNotLoaded = false;
                        DialogResult noDownload = System.Windows.Forms.DialogResult.No;
                        List<Guid> unloadedQuotes = new List<Guid>();
                        List<Guid> loadedQuotes = new List<Guid>();
                        List<Guid> undeletedQuotes = new List<Guid>();
                        // Project group rows expand to every quote in that project. Quotes with
                        // Dirty == 1 go to loadedQuotes and need a second confirmation; the rest
                        // go straight into unloadedQuotes, and either list only takes quotes the
                        // user may delete.
                        foreach (iGRow gridRow in iGridProjects.SelectedRows)
                        {
                            if (gridRow.Key != null)
                            {
                                if (int.Parse(gridRow.Key.Split('^')[0]) == 1)
                                {
                                    string projectName = gridRow.RowTextCell.Text.Trim();
                                    foreach (iGRow row in this.iGridProjects.Rows)
                                    {
                                        if (row.Tag != null && ((ProjectGridDisplayQuoteInfo)row.Tag).ProjectName == projectName)
                                        {
                                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                                            if (quote.Dirty == 1)
                                            {
                                                bool readOnly = (quote.ReadOnly && !this.m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                                if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, this.m_oAppObject.User, readOnly))
                                                {
                                                    quotesNotLoaded = true;
                                                    loadedQuotes.Add(quote.QuoteID);
                                                }
                                            }
                                            else
                                            {
                                                bool readOnly = (quote.ReadOnly && !this.m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                                if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly))
                                                {
                                                    unloadedQuotes.Add(quote.QuoteID);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            else if (gridRow.Tag != null)
                            {
                                ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                                if (quote.Dirty == 1)
                                {
                                    bool readOnly = (quote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                    if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly))
                                    {
                                        quotesNotLoaded = true;
                                        loadedQuotes.Add(quote.QuoteID);
                                    }
                                }
                                else
                                {
                                    bool readOnly = (quote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                    if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly))
                                    {
                                        unloadedQuotes.Add(quote.QuoteID);
                                    }
                                }
                            }
                        }
                        // Answering Yes adds the dirty quotes to the list sent for removal;
                        // answering No leaves them out, and they are later counted as not deleted.
                        if (quotesNotLoaded)
                        {
                            noDownload = ZALDETIABox.Show(Strings.OneOrMoreOfTheSelectedQuoteSAboutToBeDeletedHaveNotBeenUploadedToTheServerDoYouStillWantToDeleteTheUnsavedQuoteS, Strings.WarningUnsavedQuote, MessageBoxButtons.YesNo);
                            if (noDownload == System.Windows.Forms.DialogResult.Yes)
                            {
                                foreach (Guid qID in loadedQuotes)
                                {
                                    unloadedQuotes.Add(qID);
                                }
                            }
                        }
                        foreach (Guid quoteID in selectedQuotes)
                        {
                            if (!unloadedQuotes.Contains(quoteID))
                            {
                                unloadedQuotes.Add(quoteID);
                            }
                        }
                        DeleteQuotesFromTree(unloadedQuotes, out undeletedQuotes);
                        if (quotesNotLoaded && noDownload == DialogResult.No)
                        {
                            foreach (Guid notDeleted in loadedQuotes)
                            {
                                undeletedQuotes.Add(notDeleted);
                            }
                        }
                        // A rebuild only happens when something went away: 3 asked with 1 kept
                        // gives 3 > 1 and reloads; 3 asked with 3 kept does not.
                        if (unloadedQuotes.Count > undeletedQuotes.Count)
                        {
                            ProjectManagerUpdate();
                        }
                    }
                }
            }
            else
            {
                // Proceeds only while more rows are selected than were blocked by child checks: 2
                // selected with 1 blocked continues, 1 selected with 1 blocked stops after the
                // earlier message.
                if (iGridProjects.SelectedRows.Count > 0 && iGridProjects.SelectedRows.Count > quotesNotToDelete.Count)
                {
                    if (iGridProjects.SelectedRows.Count > 1 || (iGridProjects.SelectedRows.Count == 1 && iGridProjects.SelectedRows[0].Key != null))
                    {
                        if (selectedQuotes.Count > 0)
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteAllOfTheSelectedQuotesChildren, Strings.Delete, MessageBoxButtons.YesNo);
                        }
                        else
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteAllOfTheSelectedQuotes, Strings.Delete, MessageBoxButtons.YesNo);
                        }
                    }
                    else if (iGridProjects.SelectedRows.Count == 1 && iGridProjects.SelectedRows[0].Tag != null)
                    {
                        if (selectedQuotes.Count > 0)
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteThisQuoteChildren, Strings.Delete, MessageBoxButtons.YesNo);
                        }
                        else
                        {
                            result = ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteThisQuote, Strings.Delete, MessageBoxButtons.YesNo);
                        }
                    }
                    if (result == DialogResult.Yes)
                    {
                        List<Guid> quotesToDelete = new List<Guid>();
                        // Project group rows expand to that project's quotes the user may delete,
                        // leaving out archived ones; quote rows are checked on their own.
                        foreach (iGRow selectedRow in iGridProjects.SelectedRows)
                        {
                            if (selectedRow.Key != null)
                            {
                                if (int.Parse(selectedRow.Key.Split('^')[0]) == 1)
                                {
                                    string projectName = selectedRow.RowTextCell.Text.Trim();
                                    foreach (iGRow row in this.iGridProjects.Rows)
                                    {
                                        if (row.Tag != null)
                                        {
                                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)row.Tag;
                                            if (quote.ProjectName == projectName)
                                            {
                                                bool readOnly = (quote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                                if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly) && quote.QuoteStatus != QuoteStatus.QuoteArchived)
                                                {
                                                    quotesToDelete.Add(quote.QuoteID);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            else if (selectedRow.Tag != null)
                            {
                                ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)selectedRow.Tag;
                                bool readOnly = (quote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || (quote.QuoteStatus == QuoteStatus.RubberStampNotYetProcessed));
                                if (ProjectControlTreeShared.DeleteIsAvailableForQuote(quote.QuoteStatus, m_oAppObject.User, readOnly))
                                {
                                    quotesToDelete.Add(quote.QuoteID);
                                }
                            }
                        }
                        foreach (Guid quoteID in selectedQuotes)
                        {
                            if (!quotesToDelete.Contains(quoteID))
                            {
                                quotesToDelete.Add(quoteID);
                            }
                        }
                        // Quotes blocked by a child the user may not delete are taken back out,
                        // even if a group selection added them.
                        foreach (Guid notToDelete in quotesNotToDelete)
                        {
                            if (quotesToDelete.Contains(notToDelete))
                            {
                                quotesToDelete.Remove(notToDelete);
                            }
                        }
                        foreach (Guid quoteID in quotesToDelete)
                        {
                            DeleteQuote(quoteID, true);
                        }
                        ProjectManagerUpdate();
                    }
                }
            }

        }

        private void FollowUpMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (SetQuoteFlag != null)
                        SetQuoteFlag(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID, ((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteNumber);
                }
            }
        }

        /// <summary>
        /// Toggles: a canceled quote is sent CanceledStatus.False to uncancel it, any other is sent
        /// True. Only manufacturers get a grid refresh afterwards.
        /// </summary>
        private void menuItemCancelOrder_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (SetQuoteCancelledStatus != null)
                    {
                        CanceledStatus CS = CanceledStatus.False;
                        if (((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteStatus != QuoteStatus.Canceled)
                        {
                            CS = CanceledStatus.True;
                        }
                        SetQuoteCancelledStatus(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID, CS);
                        if (m_oAppObject.User.Manufacturer)
                        {
                            ProjectManagerUpdate();
                        }
                    }
                }
            }
        }

        private void menuItemCancelUpdateFromServer_Click(object sender, EventArgs e)
        {
        }

        private void menuItemCreateAlternate_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CreateAlternate != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            CreateAlternate(quote.QuoteID);
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                CreateAlternate(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clicking the parent download item runs the regular download.
        /// </summary>
        private void menuItemDownloadQuote_Click(object sender, EventArgs e)
        {
            mnuRegularDownload_Click(sender, e);
        }

        private void menuItemDPRatings_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (UpdateDPRatings != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            UpdateDPRatings(quote.QuoteID);
                            ProjectManagerUpdate();
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                UpdateDPRatings(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        private void menuItemNewPO_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CreatePurchaseOrder != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        CreatePurchaseOrder(quote.ProjectName);
                    }
                }
            }
        }

        private void menuItemPrint_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (PrintQuote != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            PrintQuote(quote.QuoteID);
                            ProjectManagerUpdate();
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                PrintQuote(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        private void menuItemRemoveCertify_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (RemoveCertify != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        RemoveCertify(quote.QuoteID);
                    }
                }
            }
        }

        private void menuItemUpdateFromServer_Click(object sender, EventArgs e)
        {
        }

        private void menuItemViewXML_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (ViewQuoteXML != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        ViewQuoteXML(quote.QuoteID);
                    }
                }
            }
        }

        private void mnuCreateCredit_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (m_oAppObject.User.Manufacturer && gridRow.Tag != null)
                {
                    clsQuotation oParentQuote, oCreditQuote;
                    if ((CreateCreditClicked != null) && GetSelectedParentChildQuote(out oParentQuote, out oCreditQuote))
                    {
                        CreateCreditClicked(oParentQuote, oCreditQuote);
                    }
                }
            }
        }

        private void mnuCustomProcess_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CustomProcessClicked != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            CustomProcessClicked(quote.QuoteID);
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                CustomProcessClicked(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// SuppressMessage follows the missing-data check, while LoadAllLines is always true and
        /// the cache is not used.
        /// </summary>
        private void mnuFullDownload_Click(object sender, EventArgs e)
        {
            if (!m_oAppObject.User.Manufacturer && iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null && DownloadQuote != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    bool missingData = m_oAppObject.LocalDataAccess.QuoteHasMissingData(quote.QuoteID);
                    DownloadQuote(quote.QuoteID, missingData, true, false); //always load full quote on a full download
                }
            }
        }

        private void mnuItemForecast_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (ForecastClicked != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            ForecastClicked(quote.QuoteID);
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                ForecastClicked(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        private void mnuItemProjectInfo_Click(object sender, EventArgs e)
        {
        }

        private void mnuItmRevertToActive_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (RevertToActiveClicked != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            RevertToActiveClicked(quote.QuoteID);
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                RevertToActiveClicked(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        private void mnuItmUpdatePrice_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (UpdatePrice != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            UpdatePrice(quote.QuoteID);
                            ProjectManagerUpdate();
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                UpdatePrice(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        private void mnuOpportunity_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0 && !m_oAppObject.User.Manufacturer)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (OpportunityClicked != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        OpportunityClicked(quote.ProjectName);
                    }
                }
            }
        }

        /// <summary>
        /// Missing data loads all lines and suppresses the message: (id, true, true, false); a
        /// complete local copy gives (id, false, false, false).
        /// </summary>
        private void mnuRegularDownload_Click(object sender, EventArgs e)
        {
            if (!m_oAppObject.User.Manufacturer && iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null && DownloadQuote != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    bool missingData = m_oAppObject.LocalDataAccess.QuoteHasMissingData(quote.QuoteID);
                    DownloadQuote(quote.QuoteID, missingData, missingData, false);
                }
            }
        }

        /// <summary>
        /// Only a quote whose child type is None becomes a service order, so selecting a credit or
        /// return does nothing. Manufacturers unlock both loaded quotes remotely afterwards; other
        /// users need a user context other than NotApplicable or a licence ID above zero for the
        /// client.
        /// </summary>
        private void mnuServiceOrder_Click(object sender, EventArgs e)
        {
            clsQuotation parent, child;
            clsQuotation theQuote = null;

            if (m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    if (GetSelectedParentChildQuote(out parent, out child))
                    {
                        if (child != null)
                        {
                            theQuote = child;
                        }
                        else if (parent != null)
                        {
                            theQuote = parent;
                        }
                        if (theQuote != null && theQuote.ChildType == ChildQuoteTypes.None)
                        {
                            CreateServiceOrderClicked(theQuote);
                        }
                    }
                    if (parent != null)
                    {
                        m_oAppObject.RemoteDataAccessSQL.UnlockQuote(parent.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                    }
                    if (child != null)
                    {
                        m_oAppObject.RemoteDataAccessSQL.UnlockQuote(child.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                    }
                }
            }
            else
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    if (GetSelectedParentChildQuote(out parent, out child))
                    {
                        if (child != null)
                        {
                            theQuote = child;
                        }
                        else if (parent != null)
                        {
                            theQuote = parent;
                        }
                        if (theQuote != null)
                        {
                            int licensed = m_oAppObject.DataAccess.GetLicenseIDForClient(theQuote.ClientID, LicensedModules.ServiceOrder.ToString());
                            if (theQuote.ChildType == ChildQuoteTypes.None)
                            {
                                if (m_oAppObject.User.UserContext != UserContexts.NotApplicable || licensed > 0)
                                {
                                    CreateServiceOrderClicked(theQuote);
                                }
                                else
                                {
                                    ZALDETIABox.Show(Strings.YouAreNotLicensedToCreateAServiceQuoteForThisQuoteSClient, Strings.CreateServiceOrder);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The cache path always loads all lines; SuppressMessage follows the missing-data check.
        /// </summary>
        private void mnuUpdateFromCache_Click(object sender, EventArgs e)
        {
            if (!m_oAppObject.User.Manufacturer && iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null && DownloadQuote != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    bool loadAllLines = m_oAppObject.LocalDataAccess.QuoteHasMissingData(quote.QuoteID);
                    DownloadQuote(quote.QuoteID, loadAllLines, true, true);
                }
            }
        }

        private void NewQuoteFromQuoteMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CreateNewQuoteFromQuote != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            CreateNewQuoteFromQuote(quote.QuoteID);
                        }
                        else
                        {
                            if (VerifyCompleteQuote(quote))
                            {
                                CreateNewQuoteFromQuote(quote.QuoteID);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Every recent ID is deleted from the local store, the list is emptied and the grid is
        /// rebuilt.
        /// </summary>
        private void menuItemClearTree_Click(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                foreach (Guid quoteID in m_alRecentQuotes)
                {
                    RemoveFromRecentLocalDB(quoteID);
                }
                m_alRecentQuotes.Clear();
                ProjectManagerUpdate();
            }
        }

        private void menuItemReadOnly_Click(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    iGRow gridRow = iGridProjects.SelectedRows[0];
                    if (gridRow.Tag != null)
                    {
                        if (SetQuoteReadOnly != null)
                        {
                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                            SetQuoteReadOnly(quote.QuoteID, !quote.ReadOnly);
                            // The row is refreshed with the flag just flipped and regrouped, so a
                            // status grouping reflects the change.
                            UpdateQuote(quote.QuoteID, true, true, true);
                        }
                    }
                }
            }
        }

        private void menuItemResetLastUpdate_Click(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    iGRow gridRow = iGridProjects.SelectedRows[0];
                    if (gridRow.Tag != null)
                    {

                        if (ResetQuoteLastUpdate != null)
                        {
                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                            ResetQuoteLastUpdate(quote.QuoteID);
                        }
                    }
                }
            }
        }

        private void menuItemResetLock_Click(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    iGRow gridRow = iGridProjects.SelectedRows[0];
                    if (gridRow.Tag != null)
                    {
                        if (ResetQuoteLock != null)
                        {
                            ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                            ResetQuoteLock(quote.QuoteID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Contract adjustments need a quote that is not a child and a client with adjustments
        /// enabled on the server; child quotes get a message naming their type. When loading
        /// succeeded, both loaded quotes are unlocked at the end.
        /// </summary>
        private void mnuItmContractAdjustment_Click(object sender, EventArgs e)
        {
            clsQuotation parent, child;
            clsQuotation theQuote = null;

            if (m_oAppObject.User.Manufacturer)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    if (GetSelectedParentChildQuote(out parent, out child))
                    {
                        if (child != null)
                        {
                            theQuote = child;
                        }
                        else if (parent != null)
                        {
                            theQuote = parent;
                        }

                        if (theQuote != null)
                        {
                            if (theQuote.ChildType == ChildQuoteTypes.None)
                            {
                                if (!m_oAppObject.RemoteDataAccessSQL.GetClientContractAdjustments(theQuote.ClientID))
                                {
                                    //Contract Adjustments are not enabled for the client selected. Please contact your System Administrator.
                                    ZALDETIABox.Show(Strings.ContractAdjustmentsAreNotEnabledForThisClient, Strings.Error);
                                }
                                else
                                {
                                    CreateContractAdjustmentClicked(theQuote);
                                }
                            }
                            else
                            {
                                // English words for the common child types are appended to the
                                // resource prefix; other types use the enum name.
                                string ChildType = string.Empty;
                                switch (theQuote.ChildType)
                                {
                                    case ChildQuoteTypes.ContractAdjustment:
                                        ChildType = "contract adjustment";
                                        break;
                                    case ChildQuoteTypes.Credit:
                                        ChildType = "credit";
                                        break;
                                    case ChildQuoteTypes.Return:
                                        ChildType = "return";
                                        break;
                                    case ChildQuoteTypes.ServiceOrder:
                                        ChildType = "service order";
                                        break;
                                    default:
                                        ChildType = theQuote.ChildType.ToString();
                                        break;
                                }
                                string message = Strings.CannotCreateAContractAdjustmentForA + ChildType;
                                ZALDETIABox.Show(message, Strings.Error);
                            }
                        }
                        if (parent != null)
                        {
                            m_oAppObject.RemoteDataAccessSQL.UnlockQuote(parent.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                        }
                        if (child != null)
                        {
                            m_oAppObject.RemoteDataAccessSQL.UnlockQuote(child.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Drag-drop notifications go back out through this control: a copy raises
        /// Form_UpdateAfterCopy and a move triggers a grid refresh.
        /// </summary>
        void m_oDragAndDropManager_Form_UpdateAfterCopy(clsQuotation oQuote)
        {
            Form_UpdateAfterCopy(oQuote);
        }

        void m_oDragAndDropManager_ProjectManagerUpdate()
        {
            ProjectManagerUpdate();
        }

        /// <summary>
        /// Needs a network connection and a PendingScratchError quote; the child loaded by
        /// GetSelectedParentChildQuote is preferred over the parent. Both loaded quotes are
        /// unlocked through the remote store for manufacturers and the local store for others.
        /// </summary>
        private void mnuItmTemplateOption_Click(object sender, EventArgs e)
        {
            clsQuotation oParentQuote;
            clsQuotation oCreditQuote;
            clsQuotation theQuote = null;

            if (m_oAppObject.NetworkIsAvailable)
            {
                if (iGridProjects.SelectedRows.Count > 0)
                {
                    if (GetSelectedParentChildQuote(out oParentQuote, out oCreditQuote))
                    {
                        if (oCreditQuote != null)
                        {
                            theQuote = oCreditQuote;
                        }
                        else if (oParentQuote != null)
                        {
                            theQuote = oParentQuote;
                        }

                        if (theQuote != null && theQuote.Status == QuoteStatus.PendingScratchError)
                        {
                            AddTemplateOptionClicked(theQuote);
                        }
                    }

                    if (m_oAppObject.User.Manufacturer)
                    {
                        if (oParentQuote != null)
                        {
                            m_oAppObject.RemoteDataAccessSQL.UnlockQuote(oParentQuote.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                        }

                        if (oCreditQuote != null)
                        {
                            m_oAppObject.RemoteDataAccessSQL.UnlockQuote(oCreditQuote.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);
                        }
                    }
                    else
                    {
                        if (oParentQuote != null)
                        {
                            m_oAppObject.LocalDataAccess.UnlockQuote(oParentQuote.QuotationID, m_oAppObject.LocalDataAccess.UserID);
                        }

                        if (oCreditQuote != null)
                        {
                            m_oAppObject.LocalDataAccess.UnlockQuote(oCreditQuote.QuotationID, m_oAppObject.LocalDataAccess.UserID);
                        }
                    }
                }
            }
        }

        private void mnuManufacturingDetails_Click(object sender, EventArgs e)
        {
            if (m_oAppObject.User.Manufacturer && iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (ViewManufacturingDetails != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    ViewManufacturingDetails(quote.QuoteNumber);
                }
            }
        }

        /// <summary>
        /// A quote row passes its project name; a project group row, field-type number 1, passes
        /// its trimmed group text.
        /// </summary>
        private void NewQuoteMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null && CreateQuote != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    CreateQuote(quote.ProjectName);
                }
                else if (gridRow.Key != null && CreateQuote != null)
                {
                    if (int.Parse(gridRow.Key.Split('^')[0]) == 1)
                    {
                        string projectName = gridRow.RowTextCell.Text.Trim();
                        CreateQuote(projectName);
                    }
                }
            }
        }

        private void UpdatePKMenuItem_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null && this.UpdatePK != null)
                {
                    ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    if (m_oAppObject.User.Manufacturer)
                    {
                        // The second argument asks the host to show its UI while saving.
                        this.UpdatePK(quote.QuoteID, true);
                        ProjectManagerUpdate();
                    }
                    else
                    {
                        if (VerifyCompleteQuote(quote))
                        {
                            this.UpdatePK(quote.QuoteID, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes the selection from the tree and the recent lists together with its whole family.
        /// Ancestors of selected rows are selected first, and descendants are gathered next;
        /// whichever of the two confirmations is needed is asked once, and if the user declines,
        /// the rows this method selected are deselected again.
        /// </summary>
        private void mnuItemRemoveFromProjectTree_Click(object sender, EventArgs e)
        {
            List<Guid> selectedQuotes = new List<Guid>();
            List<iGRow> selectedRows = new List<iGRow>();
            bool toggleSelected = false;
            bool showToggleMessage = true;

            //select the parent quotes for the selected children so that we can recursively remove the full quote structure
            // (over a copy of the selection, which selecting the parents changes)
            foreach (iGRow gridRow in iGridProjects.SelectedRows.ToList())
            {
                // Climbs the parent chain one row at a time, selecting each ancestor found; when
                // an ancestor is not in the grid the starting row is recorded instead and the
                // climb ends.
                Guid parent = ((ProjectGridDisplayQuoteInfo)gridRow.Tag).ParentQuoteID;
                while (parent != Guid.Empty)
                {
                    bool parentFound = false;
                    foreach (iGRow row in iGridProjects.Rows)
                    {
                        ProjectGridDisplayQuoteInfo currentQuote = (ProjectGridDisplayQuoteInfo)row.Tag;
                        if (currentQuote != null && currentQuote.QuoteID == parent)
                        {
                            if (row.Selected == false)
                            { 
                                selectedRows.Add(row);
                            }
                            row.Selected = true;
                            parent = currentQuote.ParentQuoteID;
                            toggleSelected = true;
                            parentFound = true;
                            break;
                        }
                    }
                    if (parentFound == false)
                    {
                        selectedRows.Add(gridRow);
                        parent = Guid.Empty;
                    }
                }
            }

            // Example: selecting grandchild G of C of P selects C and P as well and asks once
            // here; the later children prompt is then skipped.
            if (toggleSelected)
            {
                //asking if the user is sure they want to remove the child quote also? (only asking once instead of for every child because I was worried people would get sick of the double prompts)
                System.Windows.Forms.DialogResult agree = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveThisQuoteFromYourProjectTreeRelated, Strings.RemoveQuotesFromProjectTree, MessageBoxButtons.YesNo);
                showToggleMessage = agree.Equals(System.Windows.Forms.DialogResult.Yes);
            }

            if (showToggleMessage)
            {
                int level, index;
                //selecting all of the children if a quote's parent is removed because we're going to be recursive when removing.
                List<Guid> retrievedChildren = new List<Guid>();
                // Children are the rows directly below each selected row that are deeper than it.
                foreach (iGRow gridRow in this.iGridProjects.SelectedRows)
                {
                    level = gridRow.Level;
                    index = gridRow.Index;
                    ProjectGridDisplayQuoteInfo selectedQuote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                    while (iGridProjects.Rows.Count > index + 1 && iGridProjects.Rows[index + 1].Level > level)
                    {
                        ++index;
                        ProjectGridDisplayQuoteInfo childQuote = (ProjectGridDisplayQuoteInfo)iGridProjects.Rows[index].Tag;
                        retrievedChildren.Add(childQuote.QuoteID);
                    }
                }
                // Project group rows expand to every quote in that project; quote rows add their
                // own ID.
                foreach (iGRow gridRow in this.iGridProjects.SelectedRows)
                {
                    if (gridRow.Key != null)
                    {
                        if (int.Parse(gridRow.Key.Split('^')[0]) == 1)
                        {
                            string projectName = gridRow.RowTextCell.Text.Trim();
                            foreach (iGRow row in this.iGridProjects.Rows)
                            {
                                if (row.Tag != null && ((ProjectGridDisplayQuoteInfo)row.Tag).ProjectName == projectName)
                                {
                                    selectedQuotes.Add(((ProjectGridDisplayQuoteInfo)row.Tag).QuoteID);
                                }
                            }
                        }
                    }
                    else if (gridRow.Tag != null)
                    {
                        selectedQuotes.Add(((ProjectGridDisplayQuoteInfo)gridRow.Tag).QuoteID);
                    }
                }

                //asking the user if they want to remove the children as well.
                toggleSelected = !toggleSelected && retrievedChildren.Count > 0;    //don't show if we did a previous message
                if (toggleSelected)
                {
                    showToggleMessage = ZALDETIABox.Show(Strings.AreYouSureYouWantToRemoveAllOfTheSelectedQuotesFromYourProjectTreeChildren, Strings.RemoveQuotesFromProjectTree, MessageBoxButtons.YesNo).Equals(System.Windows.Forms.DialogResult.Yes);
                }

                //finally removing all the applicable quotes.
                if (showToggleMessage)
                {
                    //add the retrieved children
                    foreach (Guid childID in retrievedChildren)
                    {
                        if (!selectedQuotes.Contains(childID))
                        {
                            selectedQuotes.Add(childID);
                        }
                    }
                    //delete all the quotes 
                    foreach (Guid quoteID in selectedQuotes)
                    {
                        RemoveQuoteFromProjectTreeAndRecentList(quoteID);
                    }
                    ProjectManagerUpdate();
                }
            }
            // On a declined prompt the rows this method selected, and any starting rows recorded
            // during the climb, are deselected.
            if (!showToggleMessage)
            {
                foreach (iGRow gridRow in selectedRows)
                {
                    gridRow.Selected = false;
                }
            }
        }

        void m_oDragAndDropManager_RenameProject(Guid quoteID, string newName)
        {
        }

        private void menuItemEditReturn_Click(object sender, EventArgs e)
        {
            clsQuotation oParentQuote, oReturnQuote;
            if (m_oAppObject.User.Manufacturer && OpenForReturnClicked != null && GetSelectedParentChildQuote(out oParentQuote, out oReturnQuote))
            {
                OpenForReturnClicked(oParentQuote, oReturnQuote);
            }
        }

        #endregion

        /// <summary>
        /// Makes sure a right-clicked row is part of the selection before the menu opens. With none
        /// or several selected the row is added: A and B selected, right-click C gives A, B and C.
        /// With a single other row selected it is replaced: A selected, right-click C gives only C.
        /// </summary>
        private void iGridProjects_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right) {
                iGRow rightClickedRow = iGridProjects.Rows.FromY(e.Y);

                if (rightClickedRow != null)
                {
                    if ((iGridProjects.SelectedRows.Count > 1) || (iGridProjects.SelectedRows.Count == 0))
                    {
                        if (!iGridProjects.SelectedRows.Contains(rightClickedRow))
                        {
                            rightClickedRow.Selected = true;
                        }
                    }
                    else if (iGridProjects.SelectedRows.Count == 1 && !iGridProjects.SelectedRows.Contains(rightClickedRow))
                    {
                        iGridProjects.SelectedRows[0].Selected = false;
                        rightClickedRow.Selected = true;
                    }
                }           
            }
        }

        /// <summary>
        /// Shows the success or failure message, then refreshes the grid either way.
        /// </summary>
        private void mnuShipOrder_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (ShipOrderClicked != null)
                    {
                        ProjectGridDisplayQuoteInfo oQuote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        bool bSuccess = this.ShipOrderClicked(oQuote.QuoteID);
                        string strMessage = string.Empty;
                        if (bSuccess)
                        {
                            //If the translation config is populated then use it otherwise load the default value
                            if (!string.IsNullOrEmpty(this.m_oAppObject.TranslationConfig.QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly))
                            {
                                strMessage = String.Format(this.m_oAppObject.TranslationConfig.QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly, oQuote.QuoteNumber);
                            }
                            else
                            {
                                strMessage = String.Format(Strings.HasBeenSentToTheCompletionQueue, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber);
                            }
                        }
                        else
                        {
                            strMessage = String.Format(Strings.FailedToSendQuoteToCompletionQueue, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber);
                        }
                        ZALDETIABox.Show(strMessage, this.mnuShipOrder.Text);
                        this.ProjectManagerUpdate();
                    }
                }
            }
        }

        /// <summary>
        /// An open quote must be closed first: OK tries CloseQuote and continues only if it reports
        /// success, while Cancel stops. Then the server hold is removed, a download message is
        /// posted for the quote and the grid reloads.
        /// </summary>
        private void mnuRemoveFromVerificationQueue_Click(object sender, EventArgs e)
        {
            bool toContinue = true, quoteClosed = true;
            ProjectGridDisplayQuoteInfo quote = null;
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CloseQuote != null)
                    {
                        quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (IsQuoteOpen(quote.QuoteID))
                        {
                            if (ZALDETIABox.Show(string.Format(Strings.WouldYouLikeToCloseOpenQuoteToRemoveItFromVerificationQueue, m_oAppObject.AppConfig.SystemNameQuoteName.ToLower(), m_oAppObject.AppConfig.OrderHoldQueueName), m_oAppObject.AppConfig.OrderHoldQueueName, MessageBoxButtons.OKCancel) == DialogResult.OK)
                            {
                                quoteClosed = CloseQuote(quote.QuoteID);
                            }
                            else
                            {
                                toContinue = false;
                            }
                        }
                    }
                }
                if (toContinue && quoteClosed)
                {
                    m_oAppObject.RemoteDataAccessSQL.RemoveQuoteVerificationHold(quote.QuoteID, m_oAppObject.User.UserID);
                    m_oAppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(quote.QuoteID);
                    ProjectManagerUpdate();
                }
            }
        }

        /// <summary>
        /// Unlike most handlers this uses every selected quote row; non-manufacturers must have
        /// each quote complete locally. A row is only added while CreateNewQuoteFromQuote has a
        /// subscriber, and the list is raised even when empty.
        /// </summary>
        private void mnuCustomItem1_Click(object sender, EventArgs e)
        {
            List<Guid> sourceQuoteIDList = new List<Guid>();
            foreach (iGRow gridRow in iGridProjects.SelectedRows)
            {
                if (gridRow.Tag != null)
                {
                    if ((CreateNewQuoteFromQuote) != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        if (m_oAppObject.User.Manufacturer)
                        {
                            sourceQuoteIDList.Add(quote.QuoteID);
                        }
                        else if (VerifyCompleteQuote(quote))
                        {
                            sourceQuoteIDList.Add(quote.QuoteID);
                        }
                    }
                }
            }
            CustomMenuItemClicked(sourceQuoteIDList);
        }

        private void toolStripMenuItemCreateTemplate_Click(object sender, EventArgs e)
        {
            if (iGridProjects.SelectedRows.Count > 0)
            {
                iGRow gridRow = iGridProjects.SelectedRows[0];
                if (gridRow.Tag != null)
                {
                    if (CreateQuoteFromTemplate != null)
                    {
                        ProjectGridDisplayQuoteInfo quote = (ProjectGridDisplayQuoteInfo)gridRow.Tag;
                        CreateQuoteFromTemplate(quote.QuoteID);
                    }
                }
            }
        }

        /// <summary>
        /// The tooltip is detached from the grid before the designer components are disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                ToolTipManager.RemoveToolTip(iGridProjects);
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The grid is read-only, selects whole rows, allows extended multi-selection and creates
        /// group rows collapsed, which RestoreGroupState relies on; the image list is loaded here
        /// and resized and refilled in Initialize.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectControlGrid));
            this.panelToolbar = new System.Windows.Forms.Panel();
            this.toolStripActions = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonDisplaySettings = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonExpandAll = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonCollapseAll = new System.Windows.Forms.ToolStripButton();
            this.panelMain = new System.Windows.Forms.Panel();
            this.iGridProjects = new TenTec.Windows.iGridLib.iGrid();
            this.contextMenuGrid = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.NewQuoteMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemNewPO = new System.Windows.Forms.ToolStripMenuItem();
            this.CopyMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCreateAlternate = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItemForecast = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.UpdatePKMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItmUpdatePrice = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemDPRatings = new System.Windows.Forms.ToolStripMenuItem();
            this.ViewErrorMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ClearErrorMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemViewXML = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemResetLock = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemResetLastUpdate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemPrint = new System.Windows.Forms.ToolStripMenuItem();
            this.FollowUpMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ClearFlagMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCancelOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemClearTree = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemReadOnly = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemCreateTemplate = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItmRevertToActive = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemoveCertify = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuUpdateFromCache = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemDownloadQuote = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRegularDownload = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFullDownload = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCustomProcess = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuOpportunity = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCreateCredit = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemUpdateFromServer = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCancelUpdateFromServer = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemEditReturn = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItmContractAdjustment = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuManufacturingDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItemRemoveFromProjectTree = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuServiceOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItmTemplateOption = new System.Windows.Forms.ToolStripMenuItem();
            this.NewQuoteFromQuoteMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuItemProjectInfo = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShipOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRemoveFromVerificationQueue = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCustomItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGCellStyleDesign1 = new TenTec.Windows.iGridLib.iGCellStyleDesign();
            this.imageListStatusIcons = new System.Windows.Forms.ImageList(this.components);
            this.panelToolbar.SuspendLayout();
            this.toolStripActions.SuspendLayout();
            this.panelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridProjects)).BeginInit();
            this.contextMenuGrid.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelToolbar
            // 
            this.panelToolbar.Controls.Add(this.toolStripActions);
            resources.ApplyResources(this.panelToolbar, "panelToolbar");
            this.panelToolbar.Name = "panelToolbar";
            // 
            // toolStripActions
            // 
            resources.ApplyResources(this.toolStripActions, "toolStripActions");
            this.toolStripActions.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.toolStripActions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonDisplaySettings,
            this.toolStripButtonExpandAll,
            this.toolStripButtonCollapseAll});
            this.toolStripActions.Name = "toolStripActions";
            // 
            // toolStripButtonDisplaySettings
            // 
            resources.ApplyResources(this.toolStripButtonDisplaySettings, "toolStripButtonDisplaySettings");
            this.toolStripButtonDisplaySettings.Name = "toolStripButtonDisplaySettings";
            this.toolStripButtonDisplaySettings.Click += new System.EventHandler(this.toolStripButtonDisplaySettings_Click);
            // 
            // toolStripButtonExpandAll
            // 
            resources.ApplyResources(this.toolStripButtonExpandAll, "toolStripButtonExpandAll");
            this.toolStripButtonExpandAll.Name = "toolStripButtonExpandAll";
            this.toolStripButtonExpandAll.Click += new System.EventHandler(this.toolStripButtonExpandAll_Click);
            // 
            // toolStripButtonCollapseAll
            // 
            resources.ApplyResources(this.toolStripButtonCollapseAll, "toolStripButtonCollapseAll");
            this.toolStripButtonCollapseAll.Name = "toolStripButtonCollapseAll";
            this.toolStripButtonCollapseAll.Click += new System.EventHandler(this.toolStripButtonCollapseAll_Click);
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.iGridProjects);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // iGridProjects
            // 
            this.iGridProjects.AutoResizeCols = true;
            this.iGridProjects.ContextMenuStrip = this.contextMenuGrid;
            this.iGridProjects.DefaultAutoGroupRow.Expanded = false;
            this.iGridProjects.DefaultAutoGroupRow.Height = 21;
            this.iGridProjects.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridProjects.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            this.iGridProjects.DefaultRow.CellStyle = this.iGrid1RowTextColCellStyle;
            this.iGridProjects.DefaultRow.Height = ((int)(resources.GetObject("resource.Height")));
            this.iGridProjects.DefaultRow.NormalCellHeight = ((int)(resources.GetObject("resource.NormalCellHeight")));
            resources.ApplyResources(this.iGridProjects, "iGridProjects");
            this.iGridProjects.GroupRowLevelStyles = new TenTec.Windows.iGridLib.iGCellStyle[] {
            this.iGCellStyleDesign1};
            this.iGridProjects.ImageList = this.imageListStatusIcons;
            this.iGridProjects.Name = "iGridProjects";
            this.iGridProjects.ReadOnly = true;
            this.iGridProjects.RowMode = true;
            this.iGridProjects.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.iGridProjects.CustomGroupValue += new TenTec.Windows.iGridLib.iGCustomGroupValueEventHandler(this.iGridProjects_CustomGroupValue);
            this.iGridProjects.CustomSort += new TenTec.Windows.iGridLib.iGCustomSortEventHandler(this.iGridProjects_CustomSort);
            this.iGridProjects.BeforeContentsGrouped += new System.EventHandler(this.iGridProjects_BeforeContentsGrouped);
            this.iGridProjects.AfterContentsGrouped += new System.EventHandler(this.iGridProjects_AfterContentsGrouped);
            this.iGridProjects.BeforeContentsSorted += new System.EventHandler(this.iGridProjects_BeforeContentsSorted);
            this.iGridProjects.AfterContentsSorted += new System.EventHandler(this.iGridProjects_AfterContentsSorted);
            this.iGridProjects.AfterRowStateChanged += new TenTec.Windows.iGridLib.iGAfterRowStateChangedEventHandler(this.iGridProjects_AfterRowStateChanged);
            this.iGridProjects.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridProjects_AfterAutoGroupRowCreated);
            this.iGridProjects.DoubleClick += new System.EventHandler(this.iGridProjects_DoubleClick);
            this.iGridProjects.MouseDown += new System.Windows.Forms.MouseEventHandler(this.iGridProjects_MouseDown);
            // 
            // contextMenuGrid
            // 
            this.contextMenuGrid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.NewQuoteMenuItem,
            this.menuItemNewPO,
            this.CopyMenuItem,
            this.menuItemCreateAlternate,
            this.mnuItemForecast,
            this.menuItemDelete,
            this.UpdatePKMenuItem,
            this.mnuItmUpdatePrice,
            this.menuItemDPRatings,
            this.ViewErrorMenuItem,
            this.ClearErrorMenuItem,
            this.menuItemViewXML,
            this.menuItem1,
            this.menuItemPrint,
            this.FollowUpMenuItem,
            this.ClearFlagMenuItem,
            this.menuItemCancelOrder,
            this.menuItemClearTree,
            this.menuItemReadOnly,
            this.toolStripMenuItemCreateTemplate,
            this.mnuItmRevertToActive,
            this.menuItemRemoveCertify,
            this.mnuUpdateFromCache,
            this.menuItemDownloadQuote,
            this.mnuCustomProcess,
            this.mnuOpportunity,
            this.mnuCreateCredit,
            this.menuItemUpdateFromServer,
            this.menuItemCancelUpdateFromServer,
            this.menuItemEditReturn,
            this.mnuItmContractAdjustment,
            this.mnuManufacturingDetails,
            this.mnuItemRemoveFromProjectTree,
            this.mnuServiceOrder,
            this.mnuItmTemplateOption,
            this.NewQuoteFromQuoteMenuItem,
            this.mnuItemProjectInfo,
            this.mnuShipOrder,
            this.mnuRemoveFromVerificationQueue,
            this.mnuCustomItem1});
            this.contextMenuGrid.Name = "contextMenu1";
            resources.ApplyResources(this.contextMenuGrid, "contextMenuGrid");
            this.contextMenuGrid.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuGrid_Opening);
            // 
            // NewQuoteMenuItem
            // 
            this.NewQuoteMenuItem.Name = "NewQuoteMenuItem";
            resources.ApplyResources(this.NewQuoteMenuItem, "NewQuoteMenuItem");
            this.NewQuoteMenuItem.Click += new System.EventHandler(this.NewQuoteMenuItem_Click);
            // 
            // menuItemNewPO
            // 
            this.menuItemNewPO.Name = "menuItemNewPO";
            resources.ApplyResources(this.menuItemNewPO, "menuItemNewPO");
            this.menuItemNewPO.Click += new System.EventHandler(this.menuItemNewPO_Click);
            // 
            // CopyMenuItem
            // 
            this.CopyMenuItem.Name = "CopyMenuItem";
            resources.ApplyResources(this.CopyMenuItem, "CopyMenuItem");
            this.CopyMenuItem.Click += new System.EventHandler(this.CopyMenuItem_Click);
            // 
            // menuItemCreateAlternate
            // 
            this.menuItemCreateAlternate.Name = "menuItemCreateAlternate";
            resources.ApplyResources(this.menuItemCreateAlternate, "menuItemCreateAlternate");
            this.menuItemCreateAlternate.Click += new System.EventHandler(this.menuItemCreateAlternate_Click);
            // 
            // mnuItemForecast
            // 
            this.mnuItemForecast.Name = "mnuItemForecast";
            resources.ApplyResources(this.mnuItemForecast, "mnuItemForecast");
            this.mnuItemForecast.Click += new System.EventHandler(this.mnuItemForecast_Click);
            // 
            // menuItemDelete
            // 
            this.menuItemDelete.Name = "menuItemDelete";
            resources.ApplyResources(this.menuItemDelete, "menuItemDelete");
            this.menuItemDelete.Click += new System.EventHandler(this.menuItemDelete_Click);
            // 
            // UpdatePKMenuItem
            // 
            this.UpdatePKMenuItem.Name = "UpdatePKMenuItem";
            resources.ApplyResources(this.UpdatePKMenuItem, "UpdatePKMenuItem");
            this.UpdatePKMenuItem.Click += new System.EventHandler(this.UpdatePKMenuItem_Click);
            // 
            // mnuItmUpdatePrice
            // 
            this.mnuItmUpdatePrice.Name = "mnuItmUpdatePrice";
            resources.ApplyResources(this.mnuItmUpdatePrice, "mnuItmUpdatePrice");
            this.mnuItmUpdatePrice.Click += new System.EventHandler(this.mnuItmUpdatePrice_Click);
            // 
            // menuItemDPRatings
            // 
            this.menuItemDPRatings.Name = "menuItemDPRatings";
            resources.ApplyResources(this.menuItemDPRatings, "menuItemDPRatings");
            this.menuItemDPRatings.Click += new System.EventHandler(this.menuItemDPRatings_Click);
            // 
            // ViewErrorMenuItem
            // 
            this.ViewErrorMenuItem.Name = "ViewErrorMenuItem";
            resources.ApplyResources(this.ViewErrorMenuItem, "ViewErrorMenuItem");
            this.ViewErrorMenuItem.Click += new System.EventHandler(this.ViewErrorMenuItem_Click);
            // 
            // ClearErrorMenuItem
            // 
            this.ClearErrorMenuItem.Name = "ClearErrorMenuItem";
            resources.ApplyResources(this.ClearErrorMenuItem, "ClearErrorMenuItem");
            this.ClearErrorMenuItem.Click += new System.EventHandler(this.ClearErrorMenuItem_Click);
            // 
            // menuItemViewXML
            // 
            this.menuItemViewXML.Name = "menuItemViewXML";
            resources.ApplyResources(this.menuItemViewXML, "menuItemViewXML");
            this.menuItemViewXML.Click += new System.EventHandler(this.menuItemViewXML_Click);
            // 
            // menuItem1
            // 
            this.menuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemResetLock,
            this.menuItemResetLastUpdate});
            this.menuItem1.Name = "menuItem1";
            resources.ApplyResources(this.menuItem1, "menuItem1");
            // 
            // menuItemResetLock
            // 
            this.menuItemResetLock.Name = "menuItemResetLock";
            resources.ApplyResources(this.menuItemResetLock, "menuItemResetLock");
            this.menuItemResetLock.Click += new System.EventHandler(this.menuItemResetLock_Click);
            // 
            // menuItemResetLastUpdate
            // 
            this.menuItemResetLastUpdate.Name = "menuItemResetLastUpdate";
            resources.ApplyResources(this.menuItemResetLastUpdate, "menuItemResetLastUpdate");
            this.menuItemResetLastUpdate.Click += new System.EventHandler(this.menuItemResetLastUpdate_Click);
            // 
            // menuItemPrint
            // 
            this.menuItemPrint.Name = "menuItemPrint";
            resources.ApplyResources(this.menuItemPrint, "menuItemPrint");
            this.menuItemPrint.Click += new System.EventHandler(this.menuItemPrint_Click);
            // 
            // FollowUpMenuItem
            // 
            this.FollowUpMenuItem.Name = "FollowUpMenuItem";
            resources.ApplyResources(this.FollowUpMenuItem, "FollowUpMenuItem");
            this.FollowUpMenuItem.Click += new System.EventHandler(this.FollowUpMenuItem_Click);
            // 
            // ClearFlagMenuItem
            // 
            this.ClearFlagMenuItem.Name = "ClearFlagMenuItem";
            resources.ApplyResources(this.ClearFlagMenuItem, "ClearFlagMenuItem");
            this.ClearFlagMenuItem.Click += new System.EventHandler(this.ClearFlagMenuItem_Click);
            // 
            // menuItemCancelOrder
            // 
            this.menuItemCancelOrder.Name = "menuItemCancelOrder";
            resources.ApplyResources(this.menuItemCancelOrder, "menuItemCancelOrder");
            this.menuItemCancelOrder.Click += new System.EventHandler(this.menuItemCancelOrder_Click);
            // 
            // menuItemClearTree
            // 
            this.menuItemClearTree.Name = "menuItemClearTree";
            resources.ApplyResources(this.menuItemClearTree, "menuItemClearTree");
            this.menuItemClearTree.Click += new System.EventHandler(this.menuItemClearTree_Click);
            // 
            // menuItemReadOnly
            // 
            this.menuItemReadOnly.Name = "menuItemReadOnly";
            resources.ApplyResources(this.menuItemReadOnly, "menuItemReadOnly");
            this.menuItemReadOnly.Click += new System.EventHandler(this.menuItemReadOnly_Click);
            // 
            // toolStripMenuItemCreateTemplate
            // 
            this.toolStripMenuItemCreateTemplate.Name = "toolStripMenuItemCreateTemplate";
            resources.ApplyResources(this.toolStripMenuItemCreateTemplate, "toolStripMenuItemCreateTemplate");
            this.toolStripMenuItemCreateTemplate.Click += new System.EventHandler(this.toolStripMenuItemCreateTemplate_Click);
            // 
            // mnuItmRevertToActive
            // 
            this.mnuItmRevertToActive.Name = "mnuItmRevertToActive";
            resources.ApplyResources(this.mnuItmRevertToActive, "mnuItmRevertToActive");
            this.mnuItmRevertToActive.Click += new System.EventHandler(this.mnuItmRevertToActive_Click);
            // 
            // menuItemRemoveCertify
            // 
            this.menuItemRemoveCertify.Name = "menuItemRemoveCertify";
            resources.ApplyResources(this.menuItemRemoveCertify, "menuItemRemoveCertify");
            this.menuItemRemoveCertify.Click += new System.EventHandler(this.menuItemRemoveCertify_Click);
            // 
            // mnuUpdateFromCache
            // 
            this.mnuUpdateFromCache.Name = "mnuUpdateFromCache";
            resources.ApplyResources(this.mnuUpdateFromCache, "mnuUpdateFromCache");
            this.mnuUpdateFromCache.Click += new System.EventHandler(this.mnuUpdateFromCache_Click);
            // 
            // menuItemDownloadQuote
            // 
            this.menuItemDownloadQuote.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRegularDownload,
            this.mnuFullDownload});
            this.menuItemDownloadQuote.Name = "menuItemDownloadQuote";
            resources.ApplyResources(this.menuItemDownloadQuote, "menuItemDownloadQuote");
            this.menuItemDownloadQuote.Click += new System.EventHandler(this.menuItemDownloadQuote_Click);
            // 
            // mnuRegularDownload
            // 
            this.mnuRegularDownload.Name = "mnuRegularDownload";
            resources.ApplyResources(this.mnuRegularDownload, "mnuRegularDownload");
            this.mnuRegularDownload.Click += new System.EventHandler(this.mnuRegularDownload_Click);
            // 
            // mnuFullDownload
            // 
            this.mnuFullDownload.Name = "mnuFullDownload";
            resources.ApplyResources(this.mnuFullDownload, "mnuFullDownload");
            this.mnuFullDownload.Click += new System.EventHandler(this.mnuFullDownload_Click);
            // 
            // mnuCustomProcess
            // 
            this.mnuCustomProcess.Name = "mnuCustomProcess";
            resources.ApplyResources(this.mnuCustomProcess, "mnuCustomProcess");
            this.mnuCustomProcess.Click += new System.EventHandler(this.mnuCustomProcess_Click);
            // 
            // mnuOpportunity
            // 
            this.mnuOpportunity.Name = "mnuOpportunity";
            resources.ApplyResources(this.mnuOpportunity, "mnuOpportunity");
            this.mnuOpportunity.Click += new System.EventHandler(this.mnuOpportunity_Click);
            // 
            // mnuCreateCredit
            // 
            this.mnuCreateCredit.Name = "mnuCreateCredit";
            resources.ApplyResources(this.mnuCreateCredit, "mnuCreateCredit");
            this.mnuCreateCredit.Click += new System.EventHandler(this.mnuCreateCredit_Click);
            // 
            // menuItemUpdateFromServer
            // 
            this.menuItemUpdateFromServer.Name = "menuItemUpdateFromServer";
            resources.ApplyResources(this.menuItemUpdateFromServer, "menuItemUpdateFromServer");
            this.menuItemUpdateFromServer.Click += new System.EventHandler(this.menuItemUpdateFromServer_Click);
            // 
            // menuItemCancelUpdateFromServer
            // 
            this.menuItemCancelUpdateFromServer.Name = "menuItemCancelUpdateFromServer";
            resources.ApplyResources(this.menuItemCancelUpdateFromServer, "menuItemCancelUpdateFromServer");
            this.menuItemCancelUpdateFromServer.Click += new System.EventHandler(this.menuItemCancelUpdateFromServer_Click);
            // 
            // menuItemEditReturn
            // 
            this.menuItemEditReturn.Name = "menuItemEditReturn";
            resources.ApplyResources(this.menuItemEditReturn, "menuItemEditReturn");
            this.menuItemEditReturn.Click += new System.EventHandler(this.menuItemEditReturn_Click);
            // 
            // mnuItmContractAdjustment
            // 
            this.mnuItmContractAdjustment.Name = "mnuItmContractAdjustment";
            resources.ApplyResources(this.mnuItmContractAdjustment, "mnuItmContractAdjustment");
            this.mnuItmContractAdjustment.Click += new System.EventHandler(this.mnuItmContractAdjustment_Click);
            // 
            // mnuManufacturingDetails
            // 
            this.mnuManufacturingDetails.Name = "mnuManufacturingDetails";
            resources.ApplyResources(this.mnuManufacturingDetails, "mnuManufacturingDetails");
            this.mnuManufacturingDetails.Click += new System.EventHandler(this.mnuManufacturingDetails_Click);
            // 
            // mnuItemRemoveFromProjectTree
            // 
            this.mnuItemRemoveFromProjectTree.Name = "mnuItemRemoveFromProjectTree";
            resources.ApplyResources(this.mnuItemRemoveFromProjectTree, "mnuItemRemoveFromProjectTree");
            this.mnuItemRemoveFromProjectTree.Click += new System.EventHandler(this.mnuItemRemoveFromProjectTree_Click);
            // 
            // mnuServiceOrder
            // 
            this.mnuServiceOrder.Name = "mnuServiceOrder";
            resources.ApplyResources(this.mnuServiceOrder, "mnuServiceOrder");
            this.mnuServiceOrder.Click += new System.EventHandler(this.mnuServiceOrder_Click);
            // 
            // mnuItmTemplateOption
            // 
            this.mnuItmTemplateOption.Name = "mnuItmTemplateOption";
            resources.ApplyResources(this.mnuItmTemplateOption, "mnuItmTemplateOption");
            this.mnuItmTemplateOption.Click += new System.EventHandler(this.mnuItmTemplateOption_Click);
            // 
            // NewQuoteFromQuoteMenuItem
            // 
            this.NewQuoteFromQuoteMenuItem.Name = "NewQuoteFromQuoteMenuItem";
            resources.ApplyResources(this.NewQuoteFromQuoteMenuItem, "NewQuoteFromQuoteMenuItem");
            this.NewQuoteFromQuoteMenuItem.Click += new System.EventHandler(this.NewQuoteFromQuoteMenuItem_Click);
            // 
            // mnuItemProjectInfo
            // 
            this.mnuItemProjectInfo.Name = "mnuItemProjectInfo";
            resources.ApplyResources(this.mnuItemProjectInfo, "mnuItemProjectInfo");
            this.mnuItemProjectInfo.Click += new System.EventHandler(this.mnuItemProjectInfo_Click);
            // 
            // mnuShipOrder
            // 
            this.mnuShipOrder.Name = "mnuShipOrder";
            resources.ApplyResources(this.mnuShipOrder, "mnuShipOrder");
            this.mnuShipOrder.Click += new System.EventHandler(this.mnuShipOrder_Click);
            // 
            // mnuRemoveFromVerificationQueue
            // 
            this.mnuRemoveFromVerificationQueue.Name = "mnuRemoveFromVerificationQueue";
            resources.ApplyResources(this.mnuRemoveFromVerificationQueue, "mnuRemoveFromVerificationQueue");
            this.mnuRemoveFromVerificationQueue.Click += new System.EventHandler(this.mnuRemoveFromVerificationQueue_Click);
            // 
            // mnuCustomItem1
            // 
            this.mnuCustomItem1.Name = "mnuCustomItem1";
            resources.ApplyResources(this.mnuCustomItem1, "mnuCustomItem1");
            this.mnuCustomItem1.Click += new System.EventHandler(this.mnuCustomItem1_Click);
            // 
            // iGrid1DefaultCellStyle
            // 
            this.iGrid1DefaultCellStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            // 
            // iGrid1DefaultColHdrStyle
            // 
            this.iGrid1DefaultColHdrStyle.Font = new System.Drawing.Font("Segoe UI", 9F);
            // 
            // iGrid1RowTextColCellStyle
            // 
            this.iGrid1RowTextColCellStyle.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // iGCellStyleDesign1
            // 
            this.iGCellStyleDesign1.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // imageListStatusIcons
            // 
            this.imageListStatusIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListStatusIcons.ImageStream")));
            this.imageListStatusIcons.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListStatusIcons.Images.SetKeyName(0, "");
            this.imageListStatusIcons.Images.SetKeyName(1, "");
            this.imageListStatusIcons.Images.SetKeyName(2, "");
            this.imageListStatusIcons.Images.SetKeyName(3, "");
            this.imageListStatusIcons.Images.SetKeyName(4, "");
            this.imageListStatusIcons.Images.SetKeyName(5, "");
            this.imageListStatusIcons.Images.SetKeyName(6, "");
            this.imageListStatusIcons.Images.SetKeyName(7, "");
            this.imageListStatusIcons.Images.SetKeyName(8, "");
            this.imageListStatusIcons.Images.SetKeyName(9, "");
            this.imageListStatusIcons.Images.SetKeyName(10, "");
            this.imageListStatusIcons.Images.SetKeyName(11, "XPCertifyPending.ico");
            this.imageListStatusIcons.Images.SetKeyName(12, "");
            this.imageListStatusIcons.Images.SetKeyName(13, "XPCertify.ico");
            this.imageListStatusIcons.Images.SetKeyName(14, "");
            this.imageListStatusIcons.Images.SetKeyName(15, "");
            this.imageListStatusIcons.Images.SetKeyName(16, "XPCertifyWarning.ico");
            this.imageListStatusIcons.Images.SetKeyName(17, "");
            this.imageListStatusIcons.Images.SetKeyName(18, "XPPendingBooking.ico");
            this.imageListStatusIcons.Images.SetKeyName(19, "");
            this.imageListStatusIcons.Images.SetKeyName(20, "");
            this.imageListStatusIcons.Images.SetKeyName(21, "");
            this.imageListStatusIcons.Images.SetKeyName(22, "");
            this.imageListStatusIcons.Images.SetKeyName(23, "");
            this.imageListStatusIcons.Images.SetKeyName(24, "");
            this.imageListStatusIcons.Images.SetKeyName(25, "");
            this.imageListStatusIcons.Images.SetKeyName(26, "");
            this.imageListStatusIcons.Images.SetKeyName(27, "");
            this.imageListStatusIcons.Images.SetKeyName(28, "");
            this.imageListStatusIcons.Images.SetKeyName(29, "XPReturnQuote.ico");
            this.imageListStatusIcons.Images.SetKeyName(30, "credit_icon.ico");
            this.imageListStatusIcons.Images.SetKeyName(31, "XPContractQuote.ico");
            this.imageListStatusIcons.Images.SetKeyName(32, "XPTemplateQuote.ico");
            this.imageListStatusIcons.Images.SetKeyName(33, "XPRubberStampPending.ico");
            this.imageListStatusIcons.Images.SetKeyName(34, "XPRubberStamp.ico");
            this.imageListStatusIcons.Images.SetKeyName(35, "XPServiceOrder.ico");
            this.imageListStatusIcons.Images.SetKeyName(36, "XPArchive.gif");
            this.imageListStatusIcons.Images.SetKeyName(37, "XPArchiveFile.gif");
            this.imageListStatusIcons.Images.SetKeyName(38, "ShippedQuote.ico");
            this.imageListStatusIcons.Images.SetKeyName(39, "InvoicedQuote.ico");
            this.imageListStatusIcons.Images.SetKeyName(40, "Ordered.ico");
            this.imageListStatusIcons.Images.SetKeyName(41, "XPLeadTime.png");
            this.imageListStatusIcons.Images.SetKeyName(42, "XPServiceOrderInvoiced.png");
            // 
            // ProjectControlGrid
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.panelToolbar);
            this.Name = "ProjectControlGrid";
            this.panelToolbar.ResumeLayout(false);
            this.panelToolbar.PerformLayout();
            this.toolStripActions.ResumeLayout(false);
            this.toolStripActions.PerformLayout();
            this.panelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridProjects)).EndInit();
            this.contextMenuGrid.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
