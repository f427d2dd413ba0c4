/*
 * Runs a per-line update or import of a quote's line item masters on a BackgroundWorker and shows
 * one UpdatePKLineControl row per line with its outcome, from which the user can accept, accept
 * and return, cancel, edit a line or save a text log. The four constructors choose the mode: a
 * targeted update that records the quote's masters so they can be handed back on close, a
 * message-only view comparing old and new masters, a view of stored results that marks them as
 * viewed, and an XML import. Window_Loaded builds the rows and starts the worker, and DoWork
 * drives UpdateLineItemsLogic. The logic reports back through the UpdateLineItemsUIProcessor
 * methods, which go through the dispatcher before touching controls. RunWorkerCompleted, the
 * button handlers and Window_Closing coordinate through shared flags, chiefly
 * m_bBackgroundThreadFinished, m_bFormHasBeenClosed and m_bAbortCancel.
 */
using System;
using System.Text;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using System.ComponentModel;

using System.Xml.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using PKConversionErrorLevels = WeltaRia.PKConversionErrorLevels;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using System.Windows.Shell;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using ZALDETIA.HelperClasses;
using ZALDETIA.GeneralUI;
using System.Windows.Interop;

namespace ZALDETIA.UpdatePK
{
    public partial class UpdatePKWPF : WPFWindowWrapper, UpdateLineItemsUIProcessor, IUpdatePKWPF
    {
        /// <summary>
        /// Only the stored-results constructor sets this; when it is true, Window_Closing marks the
        /// result of every line item master in the quote as viewed.
        /// </summary>
        private bool m_bMarkPKResults = false;
        /// <summary>
        /// The master objects that were in the quote when the targeted-update constructor ran. When
        /// the result is not accepted or not successful, Window_Closed passes each one back to
        /// EditLineItemMaster. It is empty in import mode, and the two display-only constructors
        /// never set it, which is why Window_Closed returns early in those modes.
        /// </summary>
        private LineItemMasterList m_lOriginalLineItemMasters { get; set; }
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/" +
                                                "Updating_PK_when_Opening_Ordering_and_Certifying_Quotes.htm";
        #region variables

        /// <summary>
        /// The quote being shown. In update mode the Tag of each row is an index into its
        /// LineItemMasters, and DoEditLine relies on that.
        /// </summary>
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Only the update and import constructors create this. DoEditLine uses it to open a line
        /// in the editor.
        /// </summary>
        private EditItemShared m_oEditItemShared;
        /// <summary>
        /// Zero-based index of the last lineitem element in the import XML, or -1 before counting.
        /// For example, three lineitem elements give 2, so Window_Loaded creates rows 0 to 2 and
        /// the status text reports "of 3".
        /// </summary>
        private int m_iLastIndexForImport = -1;
        /// <summary>
        /// Every constructor wires this worker for cancellation, and Window_Loaded starts it once.
        /// CancelAsync from the cancel paths makes IsCanceled return true.
        /// </summary>
        private BackgroundWorker m_oBackgroundWorker;
        private UpdatePKStyleDictionary m_dicStyles;
        /// <summary>
        /// The business logic driving the update or import. The message-only and stored-results
        /// constructors leave it null.
        /// </summary>
        private UpdateLineItemsLogic m_oLogic;
        /// <summary>
        /// When this is null, DoWork sets no culture on the worker thread at all, and
        /// m_oBackgroundThreadUICultureInfo is ignored as well.
        /// </summary>
        private CultureInfo m_oBackgroundThreadCultureInfo;
        /// <summary>
        /// A plain-text log of changes and errors, created on the first append. Each append also
        /// copies the whole text to m_oLogic.ResultLog. butSave is enabled at completion only when
        /// this log exists.
        /// </summary>
        private StringBuilder m_oResultLog { get; set; }
        private bool m_bUseUpdatePKConfiguratorFunction = false;
        private bool m_bKeepCustomDealerPricing = false;
        private bool m_bKeepCustomCustomerPricing = false;

        /// <summary>
        /// Every constructor sets this to true, and it is cleared as soon as any line reports
        /// changes or an error. If it is still true when the worker completes, the result is
        /// accepted and finished without a click. ChangesDetected returns its inverse.
        /// </summary>
        private bool m_bContinueWithoutUserClick = false;
        private bool m_bAllowTestPK = false;
        private bool m_bCalculateCosting = false;
        private int m_iAlternateCultureID = 0;
        /// <summary>
        /// A flag that indicates the user has decided to cancel and
        /// the background thread is not finished.
        /// </summary>
        private bool m_bAbortCancel = false;

        /// <summary>
        /// Non-null only in import mode. It selects ImportLineItems over ProcessLineItems and picks
        /// the import row layout and status texts. When the import is not accepted, Window_Closing
        /// clears the quote's line item masters.
        /// </summary>
        private XDocument m_oXML;
        /// <summary>
        /// Read once from the quote header and handed to the logic as CustomerDiscount.
        /// </summary>
        private float m_fCustomerDiscount;
        /// <summary>
        /// Passed to EditItem when a line is opened, so the editor gets the window's read-only
        /// state.
        /// </summary>
        private bool m_bReadOnly;
        private bool m_bHasBeenLoaded;
        private bool m_bHasBeenShown;
        private bool m_bFormHasBeenClosed;
        /// <summary>
        /// Set only in RunWorkerCompleted. Until it is true, closing the window cancels the worker
        /// instead of closing, and DoEditLine will not open the editor.
        /// </summary>
        private bool m_bBackgroundThreadFinished;
        /// <summary>
        /// Passed to SetDetail on every row update. Any mouse press or wheel turn over a row clears
        /// it for the rest of the window's life.
        /// </summary>
        private bool m_bZoomToFinishedLine;
        private bool m_bAcceptAndReturn;
        /// <summary>
        /// The designer height of the two-step message row, kept before a constructor collapses
        /// that row to zero so UpdatePKMessageByDelegateOnly can restore it.
        /// </summary>
        private GridLength m_glUpdatePKMessageForTwoStepHeight;
        /// <summary>
        /// True for the message-only and stored-results constructors. In those modes the worker
        /// does no processing and reports success, Window_Closed hands nothing back and
        /// double-clicks do not open the editor.
        /// </summary>
        private bool m_bSkipProcessingLineItems;
        private bool m_bForCopy;
        private CultureInfo m_oBackgroundThreadUICultureInfo;

        #endregion

        #region properties

        /// <summary>
        /// An indicator whether or not the lines were accepted by the user to be updated.
        /// </summary>
        public bool WasAccepted { get; private set; }

        /// <summary>
        /// Set by DoWork on the worker thread, either from the logic or true when there is nothing
        /// to process. Together with WasAccepted it decides the DialogResult and whether the
        /// masters are handed back on close.
        /// </summary>
        public bool Success { get; private set; }
        /// <summary>
        /// Latches to true when any row result reports fatal errors, or when the logic reports them
        /// at completion.
        /// </summary>
        public bool HasFatalErrors { get; set; }
        /// <summary>
        /// Indicates whether or not the user choose to accept all changes and return to quote.
        /// </summary>
        public bool AcceptAndReturn
        {
            get
            {
                return m_bAcceptAndReturn;
            }
        }
        /// <summary>
        /// True once any line has reported changes or an error, because those reports clear
        /// m_bContinueWithoutUserClick.
        /// </summary>
        public bool ChangesDetected
        {
            get
            {
                return !m_bContinueWithoutUserClick;
            }
        }
        #endregion

        #region construction

        /// <summary>
        /// Special constructor for performing context-sensitive update
        /// (only for certain lines).
        /// </summary>
        public UpdatePKWPF(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject,
                           AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK,
                           bool useCurrentPKVersion, bool changeLIIDs, bool useUpdatePKConfiguratorFunction,
                           bool calculateCosting, bool allowTestPK, int alternateCultureID, UpdateLocations location,
                           LineItemsOutOfDateReason reason, CultureInfo cultureInfo, bool showAcceptAndReturn, bool checkProgrammingPoint, bool forCopy, bool readOnlyQuote, CultureInfo uiCultureInfo)
        {
            // InitializeComponent must run first because the lines below set styles on named
            // controls that exist only after it has run.
            InitializeComponent();
          
            #region startup

            m_dicStyles = new UpdatePKStyleDictionary(appObject);
            this.Style = m_dicStyles["UpdatePK"];
            brdTopRow.Style = m_dicStyles["TopRow"];
            tbLineNumber.Style = m_dicStyles["LineNumberHeader"];
            tbLineInfo.Style = m_dicStyles["ResultsHeader"];
            brdSummaryRow.Style = m_dicStyles["SummaryRow"];
            tbCustomerPriceHeader.Style = m_dicStyles["PricingSummaryHeader"];
            tbOldValue.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference.Style = m_dicStyles["PricingSummaryValue"];
            tbOldValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference1.Style = m_dicStyles["PricingSummaryValue"];
            tbUpdatePKMessageForTwoStep.Style = m_dicStyles["UpdatePKMessageForTwoStep"];
            brdUpdatePKMessageForTwoStep.Style = m_dicStyles["UpdatePKMessageForTwoStepRow"];

            this.m_bForCopy = forCopy;
            brdBottomRow.Style = m_dicStyles["BottomRow"];
            tbCurrentProcessingStatus.Style = m_dicStyles["CurrentProcessingStatus"];
            // Only the first master is checked. If it has a MyFavoriteName, the header shows the
            // Name text and the column widens to 121, while Window_Loaded shows names on the rows
            // and widens their columns to 100.
            if (quote != null && quote.LineItemMasters.Count > 0 && !string.IsNullOrEmpty(quote.LineItemMasters[0].MyFavoriteName))
            {
                tbLineNumber.Text = ZALDETIA.UpdatePK.resources.Strings.Name;
                colLineNumber.Width = new GridLength(121);
            }
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            m_oQuote = quote;

            //clone from loadingquote
            m_lOriginalLineItemMasters = new LineItemMasterList(null);
            // The list is filled before the logic is created and before the worker starts, so it
            // holds the master objects present when the window opened.
            foreach (clsLineItemMaster lim in (ArrayList)m_oQuote.LineItemMasters)
            {
                m_lOriginalLineItemMasters.Add(lim);
            }

            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            m_bUseUpdatePKConfiguratorFunction = useUpdatePKConfiguratorFunction;
            m_bKeepCustomDealerPricing = keepCustomDealerPricing;
            m_bKeepCustomCustomerPricing = keepCustomCustomerPricing;
            m_oBackgroundThreadCultureInfo = cultureInfo;
            m_oBackgroundThreadUICultureInfo = uiCultureInfo;
            m_bCalculateCosting = calculateCosting;
            m_iAlternateCultureID = alternateCultureID;
            // Starts as true; any change or error reported later clears it.
            m_bContinueWithoutUserClick = true;
            m_bAllowTestPK = allowTestPK;
            m_bZoomToFinishedLine = true;

            this.HasFatalErrors = false;

            m_fCustomerDiscount = UpdateLineItemsShared.GetCustomerDiscountFromQuoteHeaderXML(m_oQuote, m_oAppObject, string.Empty);

            // Set the readonly to not readonly if the logged in user has Modify Readonly Quotes
            //security point or is a manufacturer user
            m_bReadOnly = (m_oQuote.ReadOnly &&
                          !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) || m_oQuote.Status == QuoteStatus.UpdateInProcess;

            // With this option butReturn is shown, and its handler finishes, accepts and sets
            // AcceptAndReturn. The OK button is relabelled to accept and continue.
            if (showAcceptAndReturn)
            {
                //Visible the butReturn
                butReturn.Visibility = System.Windows.Visibility.Visible;

                //Set the Butoon OK's Content to "Accept and Continue"
                this.butOK.Content = ZALDETIA.UpdatePK.resources.Strings.AcceptAndContinue;

                //Set the Butoon OK's tooltip to "Accept Changes and Continue"
                this.butOK.ToolTip = ZALDETIA.UpdatePK.resources.Strings.AcceptChangesAndContinue;
            }
            else
            {
                //in normal mode, the "Return" buttion won't show
                butReturn.Visibility = System.Windows.Visibility.Collapsed;
            }

            // The pricing summary row is hidden, not collapsed, so it keeps its layout space.
            if (!m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK)
            {
                this.brdSummaryRow.Visibility = System.Windows.Visibility.Hidden;
            }

            // The two-step message row is hidden and its height is saved before it is set to zero.
            // UpdatePKMessageByDelegateOnly restores that height after completion for two-step
            // users.
            this.brdUpdatePKMessageForTwoStep.Visibility = System.Windows.Visibility.Hidden;

            m_glUpdatePKMessageForTwoStepHeight = rowPKUpdateMessage.Height;

            rowPKUpdateMessage.Height = new GridLength(0);

            m_oEditItemShared = new EditItemShared(m_oAppObject, m_oProgrammingPoints, this.GetWindowHandle());
            // This window is passed as the UI processor, so the logic's progress calls arrive in
            // the SetLineUIObject methods and IsCanceled below.
            m_oLogic = new UpdateLineItemsLogic(m_oQuote, m_oAppObject, m_oAppObject.DataAccess, programmingPoints, keepCustomDealerPricing, screensRequired,
                keepCustomCustomerPricing, useLatestPK, useCurrentPKVersion, changeLIIDs, lineItemMasterIDs, this, location, reason, checkProgrammingPoint);
            m_oLogic.CustomerDiscount = m_fCustomerDiscount;
            m_oLogic.ReadOnlyOriginalQuote = readOnlyQuote;

            this.SetIconFromWinFormsIcon(m_oAppObject.AppConfig.ApplicationIconActual);

            // The worker is only wired here. Window_Loaded starts it after the rows exist, because
            // UpdateRowByDelegateOnly drops updates for row indexes beyond the created controls.
            m_oBackgroundWorker = new BackgroundWorker();
            m_oBackgroundWorker.WorkerSupportsCancellation = true;
            m_oBackgroundWorker.DoWork += new DoWorkEventHandler(backgroundWorker1_DoWork);
            m_oBackgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);
            #endregion
        }

        /// <summary>
        /// Special constructor for when the editor should only just be a message screen
        /// with zero changes (used to display messages when no changes are required to
        /// be processed on the server).
        /// </summary>
        public UpdatePKWPF(clsQuotation Quote, clsApplicationObject appObject, LineItemMasterList oldLineItemMasters, string CustomerPriceName, CultureInfo cultureInfo)
        {
            InitializeComponent();

            #region startup

            m_dicStyles = new UpdatePKStyleDictionary(appObject);
            this.Style = m_dicStyles["UpdatePK"];
            brdTopRow.Style = m_dicStyles["TopRow"];
            tbLineNumber.Style = m_dicStyles["LineNumberHeader"];
            tbLineInfo.Style = m_dicStyles["ResultsHeader"];
            brdSummaryRow.Style = m_dicStyles["SummaryRow"];
            tbCustomerPriceHeader.Style = m_dicStyles["PricingSummaryHeader"];
            tbOldValue.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference.Style = m_dicStyles["PricingSummaryValue"];
            tbOldValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference1.Style = m_dicStyles["PricingSummaryValue"];
            brdBottomRow.Style = m_dicStyles["BottomRow"];
            tbCurrentProcessingStatus.Style = m_dicStyles["CurrentProcessingStatus"];
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            //in normal mode, the "Return" buttion won't show
            butReturn.Visibility = System.Windows.Visibility.Collapsed;
            // In this message-only mode OK is hidden and Cancel is relabelled Close, which leaves
            // Close as the only way out.
            butOK.Visibility = System.Windows.Visibility.Collapsed;
            butCancel.Content = ZALDETIA.UpdatePK.resources.Strings.Close;
            butCancel.ToolTip = ZALDETIA.UpdatePK.resources.Strings.Close;
            m_bContinueWithoutUserClick = true;

            //no need to process line items
            m_bSkipProcessingLineItems = true;

            m_oAppObject = appObject;
            m_oQuote = Quote;

            m_oBackgroundThreadCultureInfo = cultureInfo;
            // Both the thread culture and the UI culture come from the single cultureInfo
            // argument.
            m_oBackgroundThreadUICultureInfo = cultureInfo;

            if (!m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK)
            {
                this.brdSummaryRow.Visibility = System.Windows.Visibility.Hidden;
            }

            this.SetIconFromWinFormsIcon(m_oAppObject.AppConfig.ApplicationIconActual);

            m_oBackgroundWorker = new BackgroundWorker();

            m_oBackgroundWorker.WorkerSupportsCancellation = true;
            m_oBackgroundWorker.DoWork += new DoWorkEventHandler(backgroundWorker1_DoWork);
            m_oBackgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);

            #endregion

            //This will be called to display every line a Error message

            Int32 LastLineIndex = Quote.LineItemMasterCount() - 1;
            Boolean DarkBackground = false;
            // lineIndex counts the rows created, not the masters, so it matches the index into
            // stackPanelLines that UpdateRowByDelegateOnly uses.
            int lineIndex = 0;

            double startLineNumber = 0;
            // The label is CustomerPriceName followed by the price suffix, unless the translation
            // config supplies a non-empty CustomerPriceNamePriceSuffix, which then replaces the
            // whole label.
            string staticMessage = CustomerPriceName + ZALDETIA.UpdatePK.resources.Strings.PriceSuffix;

            if (!string.IsNullOrEmpty(m_oAppObject.TranslationConfig.CustomerPriceNamePriceSuffix))
            {
                staticMessage = m_oAppObject.TranslationConfig.CustomerPriceNamePriceSuffix;
            }

            // A single summary object, starting at "0" for its values, is passed to every
            // GetCustomerPricingSummary call below and attached to every result.
            UpdatePKBusinessLogic.UpdatePKChange customerPricingSummary = new UpdatePKBusinessLogic.UpdatePKChange(staticMessage, startLineNumber.ToString(),
                                                                                startLineNumber.ToString(), startLineNumber.ToString(), PriceType.SummaryPrice);

            foreach (clsLineItemMaster masterNew in (ArrayList)Quote.LineItemMasters)
            {
                clsLineItemMaster originalLineItemMaster = null;
                //get the old master
                foreach (clsLineItemMaster masterOld in (ArrayList)oldLineItemMasters)
                {
                    if (masterOld.LineItemMasterID == masterNew.LineItemMasterID)
                    {
                        originalLineItemMaster = masterOld;
                        break;
                    }
                }
                UpdatePKResult result = new UpdatePKResult();
                // Pricing, promotion and summary comparisons run only when a matching old master
                // was found.
                if (originalLineItemMaster != null)
                {
                    result.PricingChanges = UpdateLineItemsShared.GetPricingChanges(appObject, Quote, originalLineItemMaster, masterNew, new List<int>(), m_oProgrammingPoints);
                    result.PromotionChanges = UpdateLineItemsShared.GetPromotionChanges(originalLineItemMaster, masterNew);
                    UpdateLineItemsShared.GetCustomerPricingSummary(originalLineItemMaster, masterNew, customerPricingSummary);
                }
                result.CustomerPricingSummary = customerPricingSummary;

                // Only lines with pricing or promotion changes get a row. Lines without changes
                // produce neither a row nor a log entry.
                if (result.PricingChanges.Count > 0 || result.PromotionChanges.Count > 0)
                {
                    UpdatePKLineControl oLineControl = new UpdatePKLineControl(
                        masterNew.NumberForDisplay.ToString(),
                        ZALDETIA.UpdatePK.resources.Strings.WaitingToProcess, this, m_dicStyles, false, m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK);
                    oLineControl.Tag = lineIndex;
                    oLineControl.IsFirstLine = (lineIndex == 0);
                    oLineControl.IsLastLine = (lineIndex == LastLineIndex);
                    oLineControl.IsEvenRow = DarkBackground;
                    oLineControl.MouseDoubleClick += new MouseButtonEventHandler(oLineControl_MouseDoubleClick);
                    oLineControl.MouseDown += new MouseButtonEventHandler(this.OnMouseDown);
                    oLineControl.MouseWheel += new MouseWheelEventHandler(this.OnMouseWheel);
                    this.stackPanelLines.Children.Add(oLineControl);
                    DarkBackground = !DarkBackground;
                    // Passing true sends the update through Dispatcher.Invoke. Called from the
                    // dispatcher's own thread, Invoke runs the update at once, and the row just
                    // added makes lineIndex a valid index.
                    this.UpdateRowByDelegateOnly(lineIndex, result.GenerateMessage(false), result, true);

                    lineIndex++;
                    // Any row shown means the user has to close the window, so no automatic
                    // continue happens at completion.
                    m_bContinueWithoutUserClick = false;

                    if (m_oResultLog == null)
                    {
                        m_oResultLog = new StringBuilder();
                    }
                    if (result.PricingChanges.Count > 0 || result.PromotionChanges.Count > 0)
                    {
                        // The log uses the line's display number. For example, a line numbered 10
                        // with one pricing change adds "Line #10", then "Pricing Change: name"
                        // with its "--New Value" and "--Old Value" lines.
                        m_oResultLog.Append("Line #" + masterNew.NumberForDisplay.ToString() + Environment.NewLine);
                    }
                    foreach (UpdatePKBusinessLogic.UpdatePKChange change in result.PricingChanges)
                    {
                        m_oResultLog.Append("Pricing Change: " + change.Name + Environment.NewLine +
                            "--New Value: " + change.NewValue + Environment.NewLine +
                            "--Old Value: " + change.OldValue + Environment.NewLine);
                    }
                    foreach (UpdatePKBusinessLogic.UpdatePKPromotionsChange change in result.PromotionChanges)
                    {
                        m_oResultLog.AppendLine("Promotion change:" + change.Message);
                    }
                }

            }
        }

        /// <summary>
        /// Constructor for a quick display of historical PK transaction results.
        /// (this does not perform any PK updates, it simply displays the results that have been flagged as not recently viewed for
        /// each line item master passed in).
        /// </summary>
        public UpdatePKWPF(clsQuotation Quote, clsApplicationObject appObject, UpdatePKResultDictionary Results)
        {
            InitializeComponent();

            // This view is read-only and marks results as viewed again when it closes.
            m_bReadOnly = true;
            m_bMarkPKResults = true;

            #region startup

            m_dicStyles = new UpdatePKStyleDictionary(appObject);
            this.Style = m_dicStyles["UpdatePK"];
            brdTopRow.Style = m_dicStyles["TopRow"];
            tbLineNumber.Style = m_dicStyles["LineNumberHeader"];
            tbLineInfo.Style = m_dicStyles["ResultsHeader"];
            brdSummaryRow.Style = m_dicStyles["SummaryRow"];
            tbCustomerPriceHeader.Style = m_dicStyles["PricingSummaryHeader"];
            tbOldValue.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference.Style = m_dicStyles["PricingSummaryValue"];
            tbOldValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbNewValue1.Style = m_dicStyles["PricingSummaryValue"];
            tbPriceDifference1.Style = m_dicStyles["PricingSummaryValue"];
            brdBottomRow.Style = m_dicStyles["BottomRow"];
            tbCurrentProcessingStatus.Style = m_dicStyles["CurrentProcessingStatus"];
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            //in normal mode, the "Return" buttion won't show
            butReturn.Visibility = System.Windows.Visibility.Collapsed;
            butOK.Visibility = System.Windows.Visibility.Collapsed;
            butCancel.Visibility = System.Windows.Visibility.Visible;
            // The underscore makes C the access key of the relabelled button.
            butCancel.Content = "_Continue";
            m_bContinueWithoutUserClick = true;

            //no need to process line items
            m_bSkipProcessingLineItems = true;

            m_oAppObject = appObject;

            if (!m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK)
            {
                this.brdSummaryRow.Visibility = System.Windows.Visibility.Hidden;
            }

            this.SetIconFromWinFormsIcon(m_oAppObject.AppConfig.ApplicationIconActual);

            m_oBackgroundWorker = new BackgroundWorker();

            m_oBackgroundWorker.WorkerSupportsCancellation = true;
            m_oBackgroundWorker.DoWork += new DoWorkEventHandler(backgroundWorker1_DoWork);
            m_oBackgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);

            #endregion

            //This will be called to display every line a Error message

            Int32 LastLineIndex = Quote.LineItemMasterCount() - 1;
            Boolean DarkBackground = false;
            int lineIndex = 0;

            m_oQuote = Quote;
            foreach (clsLineItemMaster master in (ArrayList)Quote.LineItemMasters)
            {
                UpdatePKResult result = null;
                // Only masters with an entry in Results are handled. A row is created only when
                // the entry has changes, but every entry found is marked as viewed, with or
                // without changes.
                if (Results.TryGetValue(master.LineItemMasterID, out result))
                {
                    if (result.HasChanges)
                    {
                        UpdatePKLineControl oLineControl = new UpdatePKLineControl(
                            master.NumberForDisplay.ToString(),
                            ZALDETIA.UpdatePK.resources.Strings.WaitingToProcess, this, m_dicStyles, false, m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK);
                        oLineControl.Tag = lineIndex;
                        oLineControl.IsFirstLine = (lineIndex == 0);
                        oLineControl.IsLastLine = (lineIndex == LastLineIndex);
                        oLineControl.IsEvenRow = DarkBackground;
                        oLineControl.MouseDoubleClick += new MouseButtonEventHandler(oLineControl_MouseDoubleClick);
                        oLineControl.MouseDown += new MouseButtonEventHandler(this.OnMouseDown);
                        oLineControl.MouseWheel += new MouseWheelEventHandler(this.OnMouseWheel);
                        this.stackPanelLines.Children.Add(oLineControl);
                        DarkBackground = !DarkBackground;
                        this.UpdateRowByDelegateOnly(lineIndex, result.GenerateMessage(false), result, true);

                        lineIndex++;
                        m_bContinueWithoutUserClick = false;
                    }
                    //Mark as viewed so not shown again.
                    if (appObject.User.Manufacturer)
                    {
                        // Manufacturer users mark results through RemoteDataAccessSQL and other
                        // users through RemoteDataAccess. Window_Closing marks every master again
                        // because m_bMarkPKResults is set.
                        appObject.RemoteDataAccessSQL.MarkLineItemMasterUpdatePKResultAsViewed(master.LineItemMasterID, true);
                    }
                    else
                    {
                        appObject.RemoteDataAccess.ModifyUpdatePKResults(master.LineItemMasterID, true);
                    }
                }

            }
        }

        /// <summary>
        /// Importing of Quote/Line Items in xml
        /// </summary>
        public UpdatePKWPF(XDocument xml, clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, CultureInfo cultureInfo)
        {
            InitializeComponent();

            #region startup

            m_dicStyles = new UpdatePKStyleDictionary(appObject);
            this.Style = m_dicStyles["UpdatePK"];

            //SOldTo
            this.rowQuoteHeader.Height = new GridLength(30);
            // The quote header row is given a height of 30 and shown. Window_Loaded puts a single
            // control tagged "SoldTo" in it, and row index -1 addresses that control.
            this.brdQuoteTopRow.Visibility = System.Windows.Visibility.Visible;
            this.brdQuoteTopRow.Style = m_dicStyles["TopRow"];
            this.tbQuoteInfo.Style = m_dicStyles["ResultsHeader"];

            //lines
            brdTopRow.Style = m_dicStyles["TopRow"];
            tbLineNumber.Style = m_dicStyles["LineNumberHeader"];
            tbLineInfo.Style = m_dicStyles["ResultsHeader"];

            brdBottomRow.Style = m_dicStyles["BottomRow"];
            tbCurrentProcessingStatus.Style = m_dicStyles["CurrentProcessingStatus"];
            this.WPFWrapper.Title = "Import Quote";
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;
            m_oQuote = quote;
            m_oAppObject = appObject;

            m_oProgrammingPoints = programmingPoints;

            m_oBackgroundThreadCultureInfo = cultureInfo;
            m_oBackgroundThreadUICultureInfo = cultureInfo;

            //This boolean is different for import
            //the check is already done in FileConverter
            m_bContinueWithoutUserClick = true;

            // Rows zoom to each finished line until the user presses a mouse button or turns the
            // wheel over a row.
            m_bZoomToFinishedLine = true;

            this.HasFatalErrors = false;

            m_bReadOnly = false;

            //in normal mode, the "Return" buttion won't show
            butReturn.Visibility = System.Windows.Visibility.Collapsed;
            // In import mode the pricing summary row is hidden whatever the
            // ShowExtraPricingFieldsOnUpdatePK setting says.
            this.brdSummaryRow.Visibility = System.Windows.Visibility.Hidden;
            this.brdUpdatePKMessageForTwoStep.Visibility = System.Windows.Visibility.Hidden;

            m_glUpdatePKMessageForTwoStepHeight = rowPKUpdateMessage.Height;

            rowPKUpdateMessage.Height = new GridLength(0);

            m_oEditItemShared = new EditItemShared(m_oAppObject, m_oProgrammingPoints, this.GetWindowHandle());
            // The shorter logic constructor is used because an import has no line selection,
            // pricing options or location.
            m_oLogic = new UpdateLineItemsLogic(m_oQuote, m_oAppObject, m_oAppObject.DataAccess, programmingPoints, this);

            //Set all default values to the lines which are not imported
            m_oXML = xml;

            // The root must contain a "lineitems" element. Without it the constructor throws, and
            // the window is never shown.
            XElement lineItems = m_oXML.Root.Element("lineitems");
            if (lineItems == null)
            {
                throw new Exception("The lineitems node does not exist in the XML.");
            }

            //The lines are counted and the lines are processed in order
            m_iLastIndexForImport = -1;
            // The count starts at -1, so it ends as the last index. For example, four lineitem
            // elements give 3, and zero elements leave -1, which throws below.
            foreach (XElement lineitem in lineItems.Elements("lineitem"))
            {
                m_iLastIndexForImport++;
            }
            if (m_iLastIndexForImport == -1)
            {
                throw new Exception("There are no lineitem nodes in the XML.");
            }

            //init original line item master;
            m_lOriginalLineItemMasters = new LineItemMasterList();

            // With an empty list of original masters, Window_Closed has nothing to hand back in
            // import mode. Window_Closing clears the quote's line item masters instead when the
            // import is not accepted.
            m_oBackgroundWorker = new BackgroundWorker();
            m_oBackgroundWorker.WorkerSupportsCancellation = true;
            m_oBackgroundWorker.DoWork += new DoWorkEventHandler(backgroundWorker1_DoWork);
            m_oBackgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);
            #endregion
        }

        #endregion

        #region form event handlers

        /// <summary>
        /// Records that the window content has been rendered.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
            // Only the first render sets the flag; later renders change nothing.
            if (!m_bHasBeenShown)
            {
                m_bHasBeenShown = true;
            }
           
        }
        /// <summary>
        /// There are a few checks to perform when the form is closed:
        /// 1) If the form was closed before the background processing finished, cancel the background
        ///     work first, and cancel the event that would close the form
        /// 2) If the form was closed before the background processing finished, and the background thread
        ///     finished successfully then prompt to check if it is ok to close the form.  IF not
        ///     then cancel the event.
        /// 3) If the form is closed and was not accepted then revert changes made to the quote.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Window_Closed(object sender, EventArgs e)
        {
            // The display-only modes made no changes, so there is nothing to hand back and the
            // command bindings are left as they are.
            if (m_bSkipProcessingLineItems)
            {
                // Nothing to revert
                return;
            }
            // Remove the command bindings
            CommandBindings.Clear();

            // Check if user decided to accept the changes
            if (!this.WasAccepted || !this.Success)
            {
                // If not accepted, revert changes made to the original quote
                foreach (clsLineItemMaster originalLineItemMaster in (ArrayList)m_lOriginalLineItemMasters)
                {
                    // This runs when the result was not accepted or did not succeed. For example,
                    // an OK click after a failed run still hands the masters back. In import mode
                    // the list is empty, so nothing is done here.
                    m_oQuote.EditLineItemMaster(originalLineItemMaster);
                }
            }
        }
        /// <summary>
        /// When the window is closing, confirm discarding the changes and stop the background work.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            // When butCancel_Click has set this flag after the user declined to discard, this one
            // close attempt is cancelled. The flag is then cleared so the next attempt is handled
            // normally.
            if (m_bAbortCancel)
            {
                e.Cancel = true;
                m_bAbortCancel = false;
                return;
            }
            // Confirmation is asked only after a successful, finished run that was not accepted
            // and only in processing mode. butCancel_Click sets m_bFormHasBeenClosed after its own
            // prompt, so the user is not asked twice.
            if (!m_bFormHasBeenClosed && m_bBackgroundThreadFinished && this.Success && !this.WasAccepted && !m_bSkipProcessingLineItems)
            {
                if (System.Windows.MessageBox.Show(ZALDETIA.UpdatePK.resources.Strings.CancelUpdateLinesWithEditMessage,
                    ZALDETIA.UpdatePK.resources.Strings.CancelUpdateLinesWithEditCaption,
                    System.Windows.MessageBoxButton.YesNo) != System.Windows.MessageBoxResult.Yes)
                {
                    e.Cancel = true;
                    return;
                }
            }
            // Once this flag is set, RunWorkerCompleted calls Close again as soon as a
            // still-running worker ends.
            this.m_bFormHasBeenClosed = true;

            this.butOK.IsEnabled = false;
            this.butReturn.IsEnabled = false;
            this.butCancel.IsEnabled = false;
            butSave.IsEnabled = false;

            //prompt the user attempt cancel first:
            if (!m_bBackgroundThreadFinished)
            {
                // While the worker runs, cancellation is requested and the window stays open.
                // RunWorkerCompleted later sees m_bFormHasBeenClosed and calls Close with the
                // thread marked finished.
                this.m_oBackgroundWorker.CancelAsync();
                e.Cancel = true;
            }

            // DialogResult is true only when the result was both accepted and successful. In
            // import mode a rejected result also empties the quote's line item masters.
            if (!this.WasAccepted || !this.Success)
            {
                this.DialogResult = false;
                if (this.m_oXML != null)
                {
                    this.m_oQuote.LineItemMasters.Clear();
                }
            }
            else
            {
                this.DialogResult = true;
            }
            // In the stored-results view every master in the quote is marked as viewed again,
            // through the same remote call chosen by manufacturer status as in the constructor.
            if (m_oQuote != null && m_oAppObject != null && m_bMarkPKResults)
            {
                foreach(clsLineItemMaster master in m_oQuote.LineItemMasters)
                {
                    if (m_oAppObject.User.Manufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.MarkLineItemMasterUpdatePKResultAsViewed(master.LineItemMasterID, true);
                    }
                    else
                    {
                        m_oAppObject.RemoteDataAccess.ModifyUpdatePKResults(master.LineItemMasterID, true);
                    }
                }
            }
        }
        /// <summary>
        /// When the cancel button is clicked prompt the user for validation, cancel all
        /// threads and then close the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butCancel_Click(object sender, RoutedEventArgs e)
        {
            // ALWAYS cancel processing when the BackgroundThread is still alive
            bool bIsBackgroundThreadFinished = this.m_bBackgroundThreadFinished;

            // The flag is reset on each click, so it is set only when this click's prompt is
            // declined.
            m_bAbortCancel = false;

            // Confirmation is asked only after a successful, finished run in processing mode.
            // Declining sets m_bAbortCancel so Window_Closing cancels one close attempt.
            if (bIsBackgroundThreadFinished && this.Success && !m_bSkipProcessingLineItems)
            {
                if (System.Windows.MessageBox.Show(ZALDETIA.UpdatePK.resources.Strings.CancelUpdateLinesWithEditMessage,
                    ZALDETIA.UpdatePK.resources.Strings.CancelUpdateLinesWithEditCaption,
                    System.Windows.MessageBoxButton.YesNo) != System.Windows.MessageBoxResult.Yes)
                {
                    m_bAbortCancel = true;
                    return;
                }
            }
            //set cancel flag so that it will BE the finish method.
            //this won't be checked again after the events have completed.
            this.m_bFormHasBeenClosed = true;

            this.butOK.IsEnabled = false;
            this.butReturn.IsEnabled = false;
            this.butCancel.IsEnabled = false;
            butSave.IsEnabled = false;

            // A finished worker lets the window close now. Otherwise cancellation is requested,
            // the current row shows the waiting text, and RunWorkerCompleted closes the window
            // because m_bFormHasBeenClosed is set.
            if (bIsBackgroundThreadFinished)
            {
                Close();
            }
            else
            {
                this.m_oBackgroundWorker.CancelAsync();
                // Passing false updates the row directly, since click handlers already run on the
                // UI thread.
                this.UpdateRowByDelegateOnly(m_oLogic.CurrentIndex, ZALDETIA.UpdatePK.resources.Strings.Waiting, null, false);
            }
        }
        /// <summary>
        /// When the OK button is clicked first finish updating the line items on the
        /// server, then close the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butOK_Click(object sender, RoutedEventArgs e)
        {
            // All buttons are disabled before Finish runs, so a second click cannot start another
            // accept or cancel. DoEditLine also treats a disabled OK button as busy.
            this.butOK.IsEnabled = false;
            this.butReturn.IsEnabled = false;
            this.butCancel.IsEnabled = false;
            butSave.IsEnabled = false;

            if (!m_bSkipProcessingLineItems)
            {
                // Finish runs before WasAccepted is set and before Close. Window_Closing then sees
                // an accepted, successful result and sets DialogResult to true. The display-only
                // modes have no logic to finish.
                m_oLogic.Finish();
            }

            this.WasAccepted = true;

            Close();
        }
        /// <summary>
        /// As soon as the form is shown, begin calling the background worker.
        /// Before this point, all information is default.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            // The culture is applied both to the Windows Forms application and to the worker
            // thread. The UI culture is set only inside this check.
            if (m_oBackgroundThreadCultureInfo != null)
            {
                System.Windows.Forms.Application.CurrentCulture = m_oBackgroundThreadCultureInfo;
                Thread.CurrentThread.CurrentCulture = m_oBackgroundThreadCultureInfo;
                Thread.CurrentThread.CurrentUICulture = m_oBackgroundThreadUICultureInfo;
            }

            //Disable the OK button
            this.UpdateOKEnabledByDelegateOnly(false, true);
            // Passing true sends the disabling of OK, Return and Save to the UI thread, because
            // this handler runs on the worker thread.
            if (!m_bSkipProcessingLineItems)
            {
                try
                {
                    // The update path passes the options saved by the constructor, with null as
                    // the second argument. Import mode hands the stored XML to ImportLineItems
                    // instead.
                    if (this.m_oXML == null)
                    {
                        m_oLogic.ProcessLineItems(m_bUseUpdatePKConfiguratorFunction,
                            null,
                            m_bCalculateCosting, m_iAlternateCultureID, m_bAllowTestPK, this.m_bForCopy);
                    }
                    else
                    {
                        m_oLogic.ImportLineItems(m_oXML);
                    }

                    // Success is written here on the worker thread and read by the UI after
                    // RunWorkerCompleted.
                    e.Cancel = m_oLogic.Canceled;
                    this.Success = m_oLogic.Success;
                }
                catch (Exception ex)
                {
                    // On an exception the run counts as failed and the logic is flagged with fatal
                    // errors, so RunWorkerCompleted keeps OK and Return disabled. The formatted
                    // error goes to the current row and to the log.
                    this.Success = false;
                    m_oLogic.HasFatalErrors = true;

                    string message = m_oLogic.FormatError(ex);
                    this.SetLineUIObjectError(m_oLogic.CurrentIndex, message);
                }
            }
            else
            {
                // The display-only modes always succeed because nothing is processed.
                this.Success = true;
            }
        }
        /// <summary>
        /// When the background worker task is finished,
        /// continue to perform the following:
        /// 1) If the form was already closed, close the form.  If the Form was opened in modal and was
        ///     closed, the form would close properly if .close() was called after the background thread completes.
        /// 2) if the Logic's HasFatalErrors flag is TRUE
        ///         disable the OK button
        ///         update the bottom line to warn the user that proceeding with those
        ///         results is unadvisable.  Change the old controls at the top of the
        ///         window to show 'FATAL ERRORS' so the user is notified.
        /// 3) if Messages should be shown for the update process
        ///     update the box at the bottom of the form with messages from the
        ///     background thread.
        /// 4) if the background thread shows that no changes are to be made, and that it
        ///     should continue without prompting the user.
        ///         disable the Cancel Button.
        ///         automatically close the form when configured to do so
        ///         (this flow never results in the messages box being shown).
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // The finished flag is set first, so the Close below passes through Window_Closing
            // without being cancelled again for a running worker.
            this.m_bBackgroundThreadFinished = true;
            if (this.m_bFormHasBeenClosed)
            {
                Close();
                return;
            }
            if (!m_bSkipProcessingLineItems)
            {
                // On fatal errors only Cancel stays usable. The handler returns before OK, Return
                // and Save are enabled and before any automatic continue.
                if (this.m_oLogic.HasFatalErrors)
                {
                    this.HasFatalErrors = true;
                    this.butOK.IsEnabled = false;
                    this.butReturn.IsEnabled = false;
                    this.UpdateStatusBarByDelegateOnly(ZALDETIA.UpdatePK.resources.Strings.FatalErrorsOccured, true);
                    ZALDETIABox.Show(string.Format(ZALDETIA.UpdatePK.resources.Strings.OneOrMoreLinesHasFatalErrorsThisQuoteCannotBeUpdated, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular), ZALDETIA.UpdatePK.resources.Strings.Error);
                    return;
                }
            }
            this.butOK.IsEnabled = true;
            this.butReturn.IsEnabled = true;
            // Save is enabled only when some change or error was logged.
            butSave.IsEnabled = m_oResultLog != null;
            // The two-step message is shown only to users with the "TwoStep" security point and
            // only when the configured text is non-empty.
            if (m_oAppObject.User.ValidateSecurity("TwoStep") && m_oAppObject.AppConfig.UpdatePKMessageForTwoStepUser.Length > 0)
            {
                this.UpdatePKMessageByDelegateOnly(m_oAppObject.AppConfig.UpdatePKMessageForTwoStepUser, true);
            }

            // In the display-only modes m_oLogic is null, so those modes always report Finished.
            if (m_oLogic != null && m_oLogic.HasHardStopLimitations == true)
            {
                this.UpdateStatusBarByDelegateOnly(ZALDETIA.UpdatePK.resources.Strings.LimitationsEncountered, true);
            }
            else
            {
                this.UpdateStatusBarByDelegateOnly(ZALDETIA.UpdatePK.resources.Strings.Finished, true);
            }

            // The edit button of each row is enabled only now, once processing is over.
            foreach (UpdatePKLineControl child in this.stackPanelLines.Children)
            {
                child.EnableEditButton(true);
            }

            // When no line reported changes or errors and no hard-stop limitation occurred, the
            // result is accepted and finished without a click. The window then either closes by
            // itself, if so configured, or disables Cancel because the changes are already
            // finished.
            if (this.m_bContinueWithoutUserClick)
            {
                if (m_oLogic == null || !m_oLogic.HasHardStopLimitations)
                {
                    this.WasAccepted = true;
                    if (!m_bSkipProcessingLineItems)
                    {
                        if(m_oLogic!=null)
                        {
                            m_oLogic.Finish();
                        }                        
                    }
                    if (m_oAppObject.AppConfig.AutoCloseUpdatePKForSkippedLines)
                    {
                        Close();

                        return;
                    }
                    else
                    {
                        this.butCancel.IsEnabled = false;
                    }
                }
            }

        }
        /// <summary>
        /// This event is called when the frame has been shown - the real
        /// first line of the form that 'starts' the background processing.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The flag keeps this setup and the worker start to a single run, even if Loaded fires
            // again.
            if (!m_bHasBeenLoaded)
            {
                m_bHasBeenLoaded = true;

                 //Desktop Resolution problems
                ZALDETIA.CommonLibrary.UIHelper.SetWindowAllowMinimizeMaximize(this.GetWindowHandle().Handle,
                    false, true);
                // In the display-only modes the constructor has already built the rows.
                if (!m_bSkipProcessingLineItems)
                {
                    if (this.m_oXML == null)
                    {
                        // One row per master, whose Tag is its index in LineItemMasters, so
                        // DoEditLine and UpdateRowByDelegateOnly address the same master and
                        // control.
                        Int32 LastLineIndex = m_oQuote.LineItemMasterCount() - 1;
                        Boolean DarkBackground = false;
                        for (int i = 0; i < m_oQuote.LineItemMasters.Count; i++)
                        {
                            clsLineItemMaster lim = m_oQuote.LineItemMasters[i];
                            bool hasUnitConfigurator = false;

                            //look for a line item from the unit configurator
                            foreach (clsLineItem item in (ArrayList)lim.LineItems)
                            {
                                // The row is flagged when any line item of the master has the
                                // WindowAndDoor configurator type.
                                if (item.ConfiguratorType == ConfiguratorTypes.WindowAndDoor)
                                {
                                    hasUnitConfigurator = true;
                                    break;
                                }
                            }


                            // A MyFavoriteName, when present, replaces the display number as the
                            // row label.
                            string lineNumberText = lim.NumberForDisplay.ToString();
                            if (!string.IsNullOrEmpty(lim.MyFavoriteName))
                            {
                                lineNumberText = lim.MyFavoriteName;
                            }

                            UpdatePKLineControl oLineControl = new UpdatePKLineControl(
                                lineNumberText,
                                ZALDETIA.UpdatePK.resources.Strings.WaitingToProcess, this, m_dicStyles, hasUnitConfigurator, false);
                            oLineControl.Tag = i;
                            oLineControl.IsFirstLine = (i == 0);
                            oLineControl.IsLastLine = (i == LastLineIndex);
                            oLineControl.IsEvenRow = DarkBackground;
                            oLineControl.MouseDoubleClick += new MouseButtonEventHandler(oLineControl_MouseDoubleClick);
                            oLineControl.MouseDown += new MouseButtonEventHandler(this.OnMouseDown);
                            oLineControl.MouseWheel += new MouseWheelEventHandler(this.OnMouseWheel);
                            this.stackPanelLines.Children.Add(oLineControl);
                            DarkBackground = !DarkBackground;

                            if (!string.IsNullOrEmpty(lim.MyFavoriteName))
                            {
                                oLineControl.colLineNumber.Width = new GridLength(100);
                            }
                        }
                    }
                    else
                    {
                        //SOLDTO
                        UpdatePKLineControl oLineControl = new UpdatePKLineControl(
                           "-1",
                           string.Empty, this, m_dicStyles, false, false, true);
                        // The sold-to row sits in stackPanelLinesQuote, where
                        // UpdateRowByDelegateOnly reaches it with row index -1.
                        oLineControl.Tag = "SoldTo";
                        oLineControl.IsFirstLine = true;
                        oLineControl.IsLastLine = true;
                        oLineControl.IsEvenRow = false;
                        oLineControl.MouseDoubleClick += new MouseButtonEventHandler(oLineControl_MouseDoubleClick);
                        oLineControl.MouseDown += new MouseButtonEventHandler(this.OnMouseDown);
                        oLineControl.MouseWheel += new MouseWheelEventHandler(this.OnMouseWheel);
                        this.stackPanelLinesQuote.Children.Add(oLineControl);

                        //LINES
                        Boolean DarkBackground = false;
                        // Import rows are numbered from config because the quote has no masters
                        // yet. For example, a start number of 10 and a seed of 10 label three rows
                        // 10, 20 and 30.
                        for (int i = 0; i <= m_iLastIndexForImport; i++)
                        {
                            oLineControl = new UpdatePKLineControl(
                                (m_oAppObject.AppConfig.LineItemStartNumber + (i * m_oAppObject.AppConfig.LineNumberSeed)).ToString(),
                                ZALDETIA.UpdatePK.resources.Strings.WaitingToProcess, this, m_dicStyles, true, m_oAppObject.AppConfig.ShowExtraPricingFieldsOnUpdatePK);
                            oLineControl.Tag = i;
                            oLineControl.IsFirstLine = (i == 0);
                            oLineControl.IsLastLine = (i == m_iLastIndexForImport);
                            oLineControl.IsEvenRow = DarkBackground;
                            oLineControl.MouseDoubleClick += new MouseButtonEventHandler(oLineControl_MouseDoubleClick);
                            oLineControl.MouseDown += new MouseButtonEventHandler(this.OnMouseDown);
                            oLineControl.MouseWheel += new MouseWheelEventHandler(this.OnMouseWheel);
                            this.stackPanelLines.Children.Add(oLineControl);
                            DarkBackground = !DarkBackground;
                        }
                    }
                }

                // The status text is set directly on the UI thread before the worker starts, and
                // SetLineUIObjectUpdating replaces it for each line. RunWorkerAsync then runs
                // DoWork on a pool thread.
                this.UpdateStatusBarByDelegateOnly(ZALDETIA.UpdatePK.resources.Strings.Finished, false);

                //Start the thread
                m_oBackgroundWorker.RunWorkerAsync();
            }
        }
        /// <summary>
        /// A double-click on a toggle button inside a row is swallowed. Any other double-click
        /// opens the line in the editor, but only in processing mode, and DoEditLine adds its own
        /// checks.
        /// </summary>
        void oLineControl_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            if (e.MouseDevice.DirectlyOver.GetType() == typeof(System.Windows.Controls.Primitives.ToggleButton))
            {
                e.Handled = true;
                return;
            }
            if (!m_bSkipProcessingLineItems)
            {
                DoEditLine((UpdatePKLineControl)sender);
            }
        }
        /// <summary>
        /// Any mouse press over a row stops rows from zooming to finished lines from then on.
        /// </summary>
        void OnMouseDown(object sender, MouseButtonEventArgs e)
        {
            m_bZoomToFinishedLine = false;
        }
        void OnMouseWheel(object sender, MouseWheelEventArgs e)
        {
            m_bZoomToFinishedLine = false;
        }
        /// <summary>
        /// This button is only visible when the targeted-update constructor got
        /// showAcceptAndReturn, so m_oLogic exists here. It acts like OK but also sets
        /// AcceptAndReturn.
        /// </summary>
        private void butReturn_Click(object sender, RoutedEventArgs e)
        {
            this.butOK.IsEnabled = false;
            this.butReturn.IsEnabled = false;
            this.butCancel.IsEnabled = false;
            butSave.IsEnabled = false;

            m_oLogic.Finish();

            this.WasAccepted = true;

            this.m_bAcceptAndReturn = true;

            Close();
        }
        /// <summary>
        /// Writes the whole result log to a chosen text file, and any failure while writing shows a
        /// message box. The button is enabled at completion only when the log exists.
        /// </summary>
        private void butSave_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.SaveFileDialog dialog = new System.Windows.Forms.SaveFileDialog();
            dialog.Filter = "Text File (*.txt)|*.txt";
            dialog.AddExtension = true;
            dialog.DefaultExt = "txt";
            dialog.RestoreDirectory = true;
            dialog.Title = "Text File Save";
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    // WriteLine adds a line break after the log, and the using block closes the
                    // file even when writing fails.
                    using (TextWriter writer = new StreamWriter(dialog.FileName))
                    {
                        writer.WriteLine(m_oResultLog.ToString());
                    }
                }
                catch
                {
                    System.Windows.Forms.MessageBox.Show("There was an error while saving to the selected file.");
                }
            }
        }
        #region delegate methods for background thread

        /// <summary>
        /// The delegate matches the signature below, so the method can re-invoke itself through the
        /// dispatcher.
        /// </summary>
        private delegate void UpdateRowDelegate(int row, string message, ZALDETIA.UpdatePKBusinessLogic.UpdatePKResult result, bool inBackgroundThread);
        /// <summary>
        /// Method used to pass text to be shown on the line.
        /// This still allow the background thread to continue processing.
        /// </summary>
        private void UpdateRowByDelegateOnly(int row, string message, UpdatePKBusinessLogic.UpdatePKResult result, bool inBackgroundThread)
        {
            // Callers on the worker thread pass true, and the method then re-runs itself on the UI
            // thread with false. Dispatcher.Invoke blocks the worker until the row has been
            // updated.
            if (inBackgroundThread)
            {
                this.Dispatcher.Invoke(new UpdateRowDelegate(this.UpdateRowByDelegateOnly), row, message, result, false);
            }
            else
            {
                // Updates for rows beyond the created controls are ignored, and so is -1 when
                // there is no quote row. For example, in message-only mode a line that got no row
                // is skipped silently.
                if (row > this.stackPanelLines.Children.Count - 1 ||
                    (row == -1 && this.stackPanelLinesQuote.Children.Count == 0) )
                {
                    return;
                }

                UpdatePKLineControl oLineControl = null;
                if (row != -1)
                {
                    oLineControl = (UpdatePKLineControl)this.stackPanelLines.Children[row];
                }
                else
                {
                    //Quote
                    oLineControl = (UpdatePKLineControl)this.stackPanelLinesQuote.Children[0];
                }
                // The window-level fatal flag latches once any row result has fatal errors and is
                // not cleared here.
                if (result != null)
                {
                    if (!this.HasFatalErrors && result.HasFatalErrors)
                    {
                        this.HasFatalErrors = true;
                    }
                }

                oLineControl.SetDetail(message, result, m_bZoomToFinishedLine);

                // Each summary text is overwritten only with a non-empty value, so the last
                // non-empty value reported stays on screen.
                if (result != null)
                {
                    if (!string.IsNullOrEmpty(result.CustomerPricingSummary.NewValue))
                    {
                        tbNewValue1.Text = result.CustomerPricingSummary.NewValue;
                    }
                    if (!string.IsNullOrEmpty(result.CustomerPricingSummary.OldValue))
                    {
                        tbOldValue1.Text = result.CustomerPricingSummary.OldValue;
                    }
                    if (!string.IsNullOrEmpty(result.CustomerPricingSummary.PriceDifference))
                    {
                        tbPriceDifference1.Text = result.CustomerPricingSummary.PriceDifference;
                    }
                }
            }
        }

        private delegate void UpdateStatusBarDelegate(string message, bool inbackgroundThread);
        /// <summary>
        /// Method used to pass text to be shown on the 'status bar' of the
        /// form.  This still allow the background thread to continue processing.
        /// </summary>
        /// <param name="message"></param>
        private void UpdateStatusBarByDelegateOnly(string message, bool inBackgroundThread)
        {
            // Same pattern as the row update: worker callers pass true and the UI thread sets the
            // text.
            if (inBackgroundThread)
            {
                this.Dispatcher.Invoke(new UpdateStatusBarDelegate(this.UpdateStatusBarByDelegateOnly), message, false);
            }
            else
            {
                this.tbCurrentProcessingStatus.Text = message;
            }
        }

        private delegate void UpdatePKMessageDelegate(string message, bool inBackgroundThread);
        /// <summary>
        /// Method used to show the message for two step users above
        /// the buttons of the form.
        /// </summary>
        /// <param name="message"></param>
        private void UpdatePKMessageByDelegateOnly(string message, bool inBackgroundThread)
        {
            if (inBackgroundThread)
            {
                this.Dispatcher.Invoke(new UpdatePKMessageDelegate(this.UpdatePKMessageByDelegateOnly), message, false);
            }
            else
            {
                // Restores the row height that the constructor saved and collapsed, then shows the
                // message.
                rowPKUpdateMessage.Height = m_glUpdatePKMessageForTwoStepHeight;
                this.brdUpdatePKMessageForTwoStep.Visibility = System.Windows.Visibility.Visible;
                this.tbUpdatePKMessageForTwoStep.Text = message;
            }
        }

        private delegate void UpdateOKEnabledDelegate(bool enable, bool inbackgroundThread);
        /// <summary>
        /// Method used to enable/disable the OK Button.
        /// The Background thread must disable the button at much
        /// as the form must do so as well.
        /// </summary>
        /// <param name="enabled"></param>
        private void UpdateOKEnabledByDelegateOnly(bool enabled, bool inBackgroundThread)
        {
            // OK, Return and Save are enabled or disabled together. DoWork disables them through
            // the dispatcher when it starts.
            if (inBackgroundThread)
            {
                this.Dispatcher.Invoke(new UpdateOKEnabledDelegate(this.UpdateOKEnabledByDelegateOnly), enabled, false);
            }
            else
            {
                this.butOK.IsEnabled = enabled;
                this.butReturn.IsEnabled = enabled;
                butSave.IsEnabled = enabled;
            }
        }

        public void SetCancelButtonVisibility(System.Windows.Visibility visibility)
        {
            // This sets the control directly, so the caller must be on the UI thread.
            this.butCancel.Visibility = visibility;
        }
        #endregion

        /// <summary>
        /// Opens the line in the editor and keeps the edited line item master
        /// in the list of updated line item masters.
        /// </summary>
        /// <param name="sourceLine">The line control that was chosen.</param>
        public void DoEditLine(UpdatePKLineControl sourceLine)
        {
            // A disabled OK button means the window is busy or done: the worker is running, fatal
            // errors occurred, or accept or cancel was clicked.
            if (!this.butOK.IsEnabled)
            {
                return;
            }

            bool wasExistingEditedLineEdited = false;
            // The Tag set in Window_Loaded is the index of the master in the quote. Both variables
            // start as that quote master.
            int lineIndex = Convert.ToInt32(sourceLine.Tag);
            clsLineItemMaster oMaster = m_oQuote.LineItemMasters[lineIndex];
            clsLineItemMaster editedMaster = m_oQuote.LineItemMasters[lineIndex];

            // If the logic already holds a master with the same ID, that object is edited instead.
            // The loop does not break, so the last match wins.
            foreach (clsLineItemMaster edited in (ArrayList)this.m_oLogic.UpdatedLineItemMasters)
            {
                if (edited.LineItemMasterID == oMaster.LineItemMasterID)
                {
                    wasExistingEditedLineEdited = true;
                    oMaster = edited;
                }
            }

            // The unit configuration is read from the quote's master before editing, so a change
            // made by the editor can be detected.
            string originalUnitConfiguration = editedMaster.UnitConfiguration;
            bool unitConfigurationChanged = false;

            EditItemSharedResults outDict;
            // The list updates below happen only after the worker has finished, while the window
            // is not closing, and when EditItem returns true. The window's read-only state is
            // passed to the editor.
            if (oMaster != null && m_bBackgroundThreadFinished && !m_bFormHasBeenClosed &&
                m_oEditItemShared.EditItem(this.m_oQuote, oMaster, null, DateTime.Now,
                    false, -1, this.m_bReadOnly, false, false, false, out outDict))
            {
                // After the edit the quote's current master with the same ID is compared with the
                // recorded configuration.
                foreach (clsLineItemMaster final in (ArrayList)m_oQuote.LineItemMasters)
                {
                    if (final.LineItemMasterID == oMaster.LineItemMasterID && originalUnitConfiguration != final.UnitConfiguration)
                    {
                        unitConfigurationChanged = true;
                        break;
                    }
                }
                // When the configuration changed, the logic's first entry for this ID is removed
                // and every quote master with the ID is added, so the quote's current object
                // replaces the earlier entry.
                if (unitConfigurationChanged)
                {
                    foreach (clsLineItemMaster master in (ArrayList)this.m_oLogic.UpdatedLineItemMasters)
                    {
                        if (master.LineItemMasterID == oMaster.LineItemMasterID)
                        {
                            this.m_oLogic.UpdatedLineItemMasters.Remove(master);
                            break;
                        }
                    }
                    foreach (clsLineItemMaster master in (ArrayList)m_oQuote.LineItemMasters)
                    {
                        if (master.LineItemMasterID == oMaster.LineItemMasterID)
                        {
                            this.m_oLogic.UpdatedLineItemMasters.Add(master);
                        }
                    }
                }
                // Lines with a changed configuration were added above and other lines already in
                // the list were kept; only a first edit adds the line here.
                else if (!wasExistingEditedLineEdited)
                {
                    this.m_oLogic.UpdatedLineItemMasters.Add(oMaster);
                }
                // The row shows the edited message without a result and without zooming.
                sourceLine.SetDetail(ZALDETIA.UpdatePK.resources.Strings.LineEditedMessage, null, false);
            }
        }
        #endregion
        #region UpdateLineItemsUIProcessor Members

        /// <summary>
        /// Display the error in the UI Object
        /// </summary>
        /// <param name="Message">The error message to be displayed</param>
        public void SetLineUIObjectError(int index, string Message)
        {
            //store the error result
            UpdatePKResult result = new UpdatePKResult();
            // Every error reported here is recorded as a fatal error, on a new result holding only
            // this message.
            PKConversionErrorLevels level = PKConversionErrorLevels.FatalError;
            result.Errors.Add(new UpdatePKError(Message, level));
            string errorMessage = string.Empty;
            if (m_oResultLog == null)
            {
                m_oResultLog = new StringBuilder();
            }
            // Index -1 means the quote itself. Other indexes are logged as index + 1, so index 0
            // is logged as "Line #1 Error".
            if (index == -1)
            {
                m_oResultLog.Append("Quote Error" + Environment.NewLine);

                errorMessage = ZALDETIA.UpdatePK.resources.Strings.QuoteHasErrors;
            }
            else
            {
                m_oResultLog.Append("Line #" + (index + 1).ToString() + " Error" + Environment.NewLine);

                errorMessage = ZALDETIA.UpdatePK.resources.Strings.LineHasErrors;
            }
            m_oResultLog.Append(Message + Environment.NewLine);
            // The logic gets a full copy of the log text after each append.
            m_oLogic.ResultLog = m_oResultLog.ToString();
            // An error always requires a user decision, so there is no automatic continue.
            m_bContinueWithoutUserClick = false;
            // Passing true routes the update through the dispatcher, and the attached result goes
            // through the window's fatal-error check there.
            this.UpdateRowByDelegateOnly(index, errorMessage, result, true);
        }

        /// <summary>
        /// Display the result in the UI Object
        /// </summary>
        /// <param name="index">Index of the UI object that should display the result</param>
        /// <param name="result">Result of the operation.</param>
        public void SetLineUIObjectResult(int index, UpdatePKBusinessLogic.UpdatePKResult result)
        {
            // The row is always updated, with the message generated in import style when XML is
            // present. The log and the continue flag change only when the result has changes.
            this.UpdateRowByDelegateOnly(index, result.GenerateMessage(m_oXML != null), result, true);
            if (result.HasChanges)
            {
                m_bContinueWithoutUserClick = false;
                if (m_oResultLog == null)
                {
                    m_oResultLog = new StringBuilder();
                }
                // Sections follow in a fixed order: attribute changes grouped by key, pricing,
                // limitations, then errors. Each non-empty section except errors is followed by a
                // blank line, and one blank line always closes the entry. For example, a single
                // pricing change at index 2 gives "Line #3", three pricing lines and two blank
                // lines.
                m_oResultLog.Append("Line #" + (index + 1).ToString() + Environment.NewLine);
                foreach (KeyValuePair<string, List<AttributeChange>> item in result.AttributeChanges)
                {
                    foreach (AttributeChange change in item.Value)
                    {
                        m_oResultLog.Append(item.Key + " Attribute Change: " + change.Name + Environment.NewLine +
                            "--New Value: " + change.NewValue + Environment.NewLine +
                            "--Old Value: " + change.OldValue + Environment.NewLine);
                    }
                }
                if (result.AttributeChanges.Count > 0)
                {
                    m_oResultLog.Append(Environment.NewLine);
                }
                foreach (UpdatePKBusinessLogic.UpdatePKChange change in result.PricingChanges)
                {
                    m_oResultLog.Append("Pricing Change: " + change.Name + Environment.NewLine +
                        "--New Value: " + change.NewValue + Environment.NewLine +
                        "--Old Value: " + change.OldValue + Environment.NewLine);
                }
                if (result.PricingChanges.Count > 0)
                {
                    m_oResultLog.Append(Environment.NewLine);
                }
                foreach (WeltaRia.LimitationForUpdatePK lime in result.Limitations)
                {
                    m_oResultLog.Append("Limitation: " + lime.LimitationLevel.ToString() + Environment.NewLine +
                        "--Type: " + lime.LimitationType.ToString() + Environment.NewLine +
                        "--Message: " + lime.Message + Environment.NewLine);
                }
                if (result.Limitations.Count > 0)
                {
                    m_oResultLog.Append(Environment.NewLine);
                }
                foreach (UpdatePKBusinessLogic.UpdatePKError error in result.Errors)
                {
                    m_oResultLog.Append("General Error: " + error.ErrorLevel.ToString() + Environment.NewLine +
                        "--Message: " + error.Message + Environment.NewLine);
                }
                m_oResultLog.Append(Environment.NewLine);
                m_oLogic.ResultLog = m_oResultLog.ToString();
            }

        }

        /// <summary>
        /// Display the text in the UI Object
        /// </summary>
        /// <param name="index">Index of the UI object that should display the message</param>
        /// <param name="Message">The message to be displayed.</param>
        public void SetLineUIObjectText(int index, string Message)
        {
            // No result is passed, so the fatal flag and the pricing summary stay unchanged.
            this.UpdateRowByDelegateOnly(index, Message, null, true);
        }


        public void SetLineUIObjectUpdating(int index)
        {
            string statusMessage = string.Empty;
            // The status counts are one-based. For example, index 4 of 12 masters is reported as 5
            // of 12. Import mode counts the XML lines instead, m_iLastIndexForImport + 1.
            if (m_oXML == null)
            {
                //Sets as to show that the line is being processed
                this.UpdateRowByDelegateOnly(index, ZALDETIA.UpdatePK.resources.Strings.Updating, null, true);
                statusMessage = string.Format(ZALDETIA.UpdatePK.resources.Strings.UpdatingStatusMessage, (index + 1).ToString(), m_oQuote.LineItemMasterCount().ToString());
            }
            else
            {
                //Sets as to show that the line is being imported
                this.UpdateRowByDelegateOnly(index, ZALDETIA.UpdatePK.resources.Strings.Importing, null, true);
                statusMessage = string.Format(ZALDETIA.UpdatePK.resources.Strings.ImportingStatusMessage, (index + 1).ToString(), (m_iLastIndexForImport + 1).ToString());
            }
            this.UpdateStatusBarByDelegateOnly(statusMessage, true);
        }
        /// <summary>
        /// Returns whether or not the user has canceled.
        /// </summary>
        public Boolean IsCanceled()
        {
            // True once CancelAsync has been called, either by butCancel_Click or by
            // Window_Closing while the worker runs.
            return this.m_oBackgroundWorker.CancellationPending;
        }


        #endregion
    }
}
