/*
 * Shows a window that applies the chosen global changes to a quote's line items on a
 * BackgroundWorker and lists the status of each line as it goes. There are two modes. When no
 * change has match criteria, Window_Loaded builds one "not processed" row per line before the
 * worker starts, and each row is updated in place. Otherwise DeferLoading is on, and a row is
 * added only when a line matches. The worker reaches the UI only through Dispatcher.Invoke, and
 * FormHasBeenClosed and BackgroundThreadFinished together decide when closing may finish. When the
 * window closes without OK, affected lines are put back from the list captured at construction.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Input;
using Application = System.Windows.Forms.Application;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Errorhandler;
using WeltaRia;
using ZALDETIA.CallOldParadigm;
using WF = System.Windows.Forms;
using Image = System.Windows.Controls.Image;
using Style = System.Windows.Style;
using WeltaRia.ProgrammingPoints;
using System.Globalization;
using System.Threading;
using System.Drawing;
using ZALDETIA.HelperClasses;
using System.Windows;
using ZALDETIA.LocalDataAccess;
using System.Windows.Forms;
using System.Windows.Controls.Primitives;
using PrefsGlobalChangesResources;
using System.Windows.Threading;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Shows the status of the Global Changes that were performed on a particular line item.
    /// </summary>
    public partial class GlobalChangeStatusWPF : ZALDETIA.CommonLibrary.WPFWindowWrapper
    {
        /// <summary>
        /// Assigned to HelpFileName and HelpFileTopic in the constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Change_Results_Form.htm";

        #region object level Properties, variables
        /// <summary>
        /// Gets the Chosen Options.
        /// </summary>
        private GlobalChangeOptions ChosenOptions { get; set; }

        /// <summary>
        /// Gets the Quote.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote { get; set; }

        /// <summary>
        /// Gets the original line item masters of the quote.
        /// </summary>
        private LineItemMasterList OriginalLineItemMasters { get; set; }

        /// <summary>
        /// Gets the ApplicationObject.
        /// </summary>
        private clsApplicationObject AppObject { get; set; }

        // Index of the row we are making Global Changes for
        private int iCurrentRow = 0;

        // is it a findonly
        private bool DoSideEffects { get; set; }

        // was it a product or rule change?
        private bool IsProductChange { get; set; }

        /// <summary>
        /// Passed unchanged into GlobalChangesStatic.ApplyGlobalChangesToSpecificLine for every
        /// line, together with NomenclatureID and BrandIDSearchOption.
        /// </summary>
        private int NomenclatureBrandID { get; set; }

        private int NomenclatureID { get; set; }

        private int BrandIDSearchOption { get; set; }

        private bool KeepCustomDealerPricing { get; set; }

        private bool KeepCustomCustomerPricing { get; set; }

        /// <summary>
        /// Runs backgroundWorker1_DoWork. It is created in the constructor with cancellation
        /// support, which is what lets CancelAsync be called from the Cancel button and from
        /// Window_Closing.
        /// </summary>
        private BackgroundWorker backgroundWorker1 = null;

        private ConfiguratorStruct ConfiguratorStruct { get; set; }

        /// <summary>
        /// Guards Window_Loaded so rows are built and the worker is started only once, even if
        /// Loaded fires again.
        /// </summary>
        private bool HasBeenLoaded { get; set; }

        /// <summary>
        /// Guards Window_ContentRendered so the parent handle is handed to CallConfigurator only on
        /// the first render.
        /// </summary>
        private bool HasBeenShown { get; set; }

        /// <summary>
        /// True when any chosen change has MatchValues or does not match unanswered items. Rows are
        /// then added only for matching lines instead of being pre-built for every line.
        /// </summary>
        private bool DeferLoading { get; set; }

        /// <summary>
        /// Set at the end of a normal worker run to DeferLoading &amp;&amp; no row added.
        /// RunWorkerCompleted then shows a single "no lines found" row and skips enabling edit
        /// buttons.
        /// </summary>
        private bool NoLinesFound { get; set; }

        /// <summary>
        /// Applied to the worker thread's cultures at the start of DoWork, so text built there is
        /// formatted like the caller's UI. When null, the thread keeps its default culture.
        /// </summary>
        private CultureInfo BackgroundThreadCultureInfo { get; set; }

        /// <summary>
        /// Only the CenterPoint value builds CallConfigurator. Any other value makes
        /// DoPerformGlobalChangesConfiguratorCall use CreateConfiguratorFromTestHarness and leaves
        /// line editing off.
        /// </summary>
        private GlobalChangesContext GlobalChangesContext { get; set; }

        /// <summary>
        /// Passed through to ApplyGlobalChangesToSpecificLine without being read here.
        /// </summary>
        private bool DoUpdateLinesLogic { get; set; }

        /// <summary>
        /// This method exists mainly to assist test harnesses when they test Global Changes.
        /// </summary>
        public delegate IConfigurator CreateConfiguratorDelegate(clsLineItemMaster line, bool productChange);

        /// <summary>
        /// The location where the LineItemMasters that were affected by the Global Changes can be retrieved
        /// after the form is closed.
        /// </summary>
        public List<Guid> AffectedLineItemMasters { get; private set; }

        /// <summary>
        /// If the form is being used in test harnesses, they can call this method to make a configurator.
        /// This is necessary because the CenterPoint.Configurator class might not be a part of the distribution.
        /// </summary>
        public CreateConfiguratorDelegate CreateConfiguratorFromTestHarness { private get; set; }

        /// <summary>
        /// This object helps this form sequence its configurator calls correctly while applying global changes.
        /// It will be null outside of this form.
        /// </summary>
        private CallConfigurator CallConfigurator { get; set; }
        #endregion

        #region public Outputs
        /// <summary>
        /// If True, the OK button was clicked at some point.
        /// </summary>
        public bool WasAccepted { get; private set; }

        /// <summary>
        /// Gets a value indicating whether there was a successful output.
        /// </summary>
        public bool Success { get; private set; }
        #endregion

        #region Background Thread Values
        /// <summary>
        /// Gets a value indicating whether the Background thread has failed.
        /// </summary>
        private Exception FailedException { get; set; }
        #endregion

        /// <summary>
        /// Stored and also applied to this window through SetIconFromWinFormsIcon in the
        /// constructor.
        /// </summary>
        internal System.Drawing.Icon FormIcon { get; set; }
        #region Thread Synchronization Members

        /// <summary>
        /// Set by Window_Closing and the Cancel button. The completed handler uses it to finish a
        /// close that was postponed while the worker ran, and DoEditLine refuses edits once it is
        /// set.
        /// </summary>
        private bool FormHasBeenClosed { get; set; }

        /// <summary>
        /// Set only in backgroundWorker1_RunWorkerCompleted. Until it is true, closing is postponed
        /// and line edits are refused.
        /// </summary>
        private bool BackgroundThreadFinished { get; set; }
        #endregion

        /// <summary>
        /// Signature of UpdateRowByDelegateOnly, used to call it again on the UI thread through
        /// Dispatcher.Invoke.
        /// </summary>
        private delegate void UpdateRowDelegate(int iRow, string sLimitations, List<string> Status, string PKUpdateMessages, string ErrorMessage, ParadigmPlus.GlobalChangesResultInfoList Results, bool HasSoftLimitation, bool HasHardLimitation, bool InBackgroundThread);

        /// <summary>
        /// Signature of UpdateCurrentlyProcessingLine, which the worker invokes in deferred mode to
        /// show the line being processed.
        /// </summary>
        private delegate void UpdateCurrentlyProcessingLineDelegate(string LineNumber);

        /// <summary>
        /// Signature of AddRowByDelegateOnly, used to marshal row creation from the worker to the
        /// UI thread.
        /// </summary>
        private delegate void AddRowDelegate(string LineNumber, string sLimitations, List<string> Status, int iLineNumber, string PKUpdateMessages, string ErrorMessage, bool InBackgroundThread, Guid LineItemMasterID);

        #region Properties / Members shared for multithreaded external access
        /// <summary>
        /// If the user made an app initiated edit to a line item, this value will be True.
        /// </summary>
        public bool HasEditedLine { get; set; }
        #endregion


        #region GUI Lines / Detail Properties and Members

        /// <summary>
        /// This and the styles below are resolved once in the constructor and handed to every
        /// GlobalChangeStatusForLine created in Window_Loaded or AddRowByDelegateOnly.
        /// </summary>
        private Style LineControlStyle { get; set; }

        /// <summary>
        /// Style passed to each row for its detail bullet images.
        /// </summary>
        private Style BulletStyle { get; set; }

        /// <summary>
        /// Gets or sets the Detail Text Style.
        /// </summary>
        private Style DetailTextStyle { get; set; }

        /// <summary>
        /// Gets or sets the Detail ListView Item Style.
        /// </summary>
        public Style DetailListViewItemStyle { get; set; }

        /// <summary>
        /// Gets or sets the Column Header Style.
        /// </summary>
        public Style ColumnHeaderStyle { get; set; }

        /// <summary>
        /// Gets or sets the Detail Header Text Style.
        /// </summary>
        public Style DetailHeaderTextStyle { get; set; }

        /// <summary>
        /// Gets or sets the Detail Data Text Style.
        /// </summary>
        public Style DetailDataTextStyle { get; set; }

        /// <summary>
        /// Gets or sets the Detail Control Style.
        /// </summary>
        public Style DetailControlStyle { get; set; }

        /// <summary>
        /// Gets or sets the Line Number For Line Style.
        /// </summary>
        public Style LineNumberPerLineStyle { get; set; }

        /// <summary>
        /// Image style passed to each row; the row's UpdateLimitationsIcon receives the
        /// soft-limitation flag.
        /// </summary>
        public Style SoftLimitationStyle { get; set; }

        /// <summary>
        /// Image style passed to each row for the hard-limitation flag.
        /// </summary>
        public Style HardLimitationStyle { get; set; }
        #endregion

        /// <summary>
        /// True if the global changes are being performed from the configurator, and we're just doing one line.
        /// </summary>
        public bool GlobalChangesInitiatedFromConfigurator { get; set; }
        /// <summary>
        /// Passed to CallConfigurator and to every helper that applies or finishes global changes
        /// on a line.
        /// </summary>
        private AProgrammingPoints ProgrammingPoints { get; set; }

        /// <summary>
        /// Forwarded to ApplyGlobalChangesToSpecificLine for each line.
        /// </summary>
        private bool ForAssessment { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="ChosenOptions">ChosenOptions</param>
        /// <param name="Quote">SourceQuote</param>
        /// <param name="AppObject">AppObject</param>
        /// <param name="KeepCustomDealerPricing">KeepCustomDealerPricing</param>
        /// <param name="KeepCustomCustomerPricing">KeepCustomCustomerPricing</param>
        /// <param name="ConfiguratorStruct">ConfiguratorStruct</param>
        public GlobalChangeStatusWPF(GlobalChangeOptions ChosenOptions, clsQuotation Quote,
                                  clsApplicationObject AppObject,
                                  bool KeepCustomDealerPricing,
                                  bool KeepCustomCustomerPricing,
                                  ConfiguratorStruct ConfiguratorStruct,
                                  CultureInfo CultureInfo,
                                  GlobalChangesContext GlobalChangesContext,
                                  bool DoUpdateLinesLogic,
                                  System.Drawing.Icon FormIcon,
                                  ParadigmPlus.ProgrammingPoints.AProgrammingPoints ProgrammingPoints, bool ForAssessment)
        {
            // InitializeComponent must run first, because the named elements styled below are
            // created by it.
            this.InitializeComponent();
            // Styles are loaded from the executing assembly's folder, unless the application
            // config names a debug path, which is then used as the second folder.
            string assemblyDirectory = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);

            // AppObject is checked for null here, but the CenterPoint branch below uses
            // AppObject.LocalDataAccess directly.
            string debugAppDir = (AppObject != null && !string.IsNullOrEmpty(AppObject.AppConfig.DebugAppPath)) ? AppObject.AppConfig.DebugAppPath : assemblyDirectory;
            System.Windows.ResourceDictionary ExtraStyles = UIHelper.LoadNonPreloadedStyles(assemblyDirectory, debugAppDir, "GlobalChangesStatus");

            // Each named XAML element gets its style by target kind and key from the extra
            // dictionary loaded above.
            this.Style = UIHelper.GetStyle(StyleTarget.Window, "GlobalChangesStatus", ExtraStyles);
            this.brdTopRow.Style = UIHelper.GetStyle(StyleTarget.Border, "TopRow", ExtraStyles);
            this.tbLineNumber.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "LineNumberHeader", ExtraStyles);
            this.tbGlobalChangeResults.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "GlobalChangeResultsHeader", ExtraStyles);
            this.brdBottomRow.Style = UIHelper.GetStyle(StyleTarget.Border, "BottomRow", ExtraStyles);
            this.lblCurrentProcessingStatus.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "CurrentProcessingStatus", ExtraStyles);
            this.imgLogo.Style = UIHelper.GetStyle(StyleTarget.Image, "GlobalChangesLogo", ExtraStyles);

            // These styles are stored instead of applied, because the row controls they are for
            // are created later, one per line.
            this.LineControlStyle = UIHelper.GetStyle(StyleTarget.UserControl, "Line", ExtraStyles);
            this.BulletStyle = UIHelper.GetStyle(StyleTarget.PlainImage, "DetailBullet", ExtraStyles);
            this.DetailTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DetailTextLine", ExtraStyles);
            this.DetailListViewItemStyle = UIHelper.GetStyle(StyleTarget.ListItem, "DetailItems", ExtraStyles);
            this.ColumnHeaderStyle = UIHelper.GetStyle(StyleTarget.GridViewColumnHeader, "Detail", ExtraStyles);
            this.DetailHeaderTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DetailHeaderText", ExtraStyles);
            this.DetailDataTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DetailDataText", ExtraStyles);
            this.DetailControlStyle = UIHelper.GetStyle(StyleTarget.UserControl, "DetailControl", ExtraStyles);
            this.LineNumberPerLineStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "LineNumberData", ExtraStyles);
            this.SoftLimitationStyle = UIHelper.GetStyle(StyleTarget.Image, "SoftLimitation", ExtraStyles);
            this.HardLimitationStyle = UIHelper.GetStyle(StyleTarget.Image, "HardLimitation", ExtraStyles);

            // Help file and topic are passed to the base window wrapper through its HelpFileName
            // and HelpFileTopic properties.
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            //Set variables  
            this.ChosenOptions = ChosenOptions;
            // A find-only run applies no side effects. Rows then read "matches criteria" instead
            // of "updating".
            this.DoSideEffects = !this.ChosenOptions.FindOnly;
            this.ForAssessment = ForAssessment;

            // Scans every change in every change list. A single change with match values, or one
            // not matching unanswered items, is enough to turn on deferred loading for the whole
            // run.
            foreach (GlobalChangeList oListOfGCs in this.ChosenOptions.Changes.Values)
            {
                foreach (GlobalChange gc in oListOfGCs)
                {
                    if (gc.MatchValues != null || !gc.MatchUnanswered)
                    {
                        DeferLoading = true;
                    }
                }
            }

            this.Quote = Quote;
            // Takes a separate list, not tied to any quote, of the line item masters the quote
            // holds before any change. Window_Closed hands these entries back to
            // Quote.EditLineItemMaster on cancel.
            OriginalLineItemMasters = new LineItemMasterList((clsQuotation)null);
            foreach (clsLineItemMaster lim in this.Quote.LineItemMasters)
            {
                OriginalLineItemMasters.Add(lim);
            }

            this.AppObject = AppObject;
            this.KeepCustomDealerPricing = KeepCustomDealerPricing;
            this.KeepCustomCustomerPricing = KeepCustomCustomerPricing;

            //This is the configurator used to call into configurator to perform push down
            this.ConfiguratorStruct = ConfiguratorStruct;
            this.BackgroundThreadCultureInfo = CultureInfo;

            // Starts empty. AfterApplyGlobalChangesToSpecificLine receives this list for each
            // processed line, and Window_Closed clears it when the run is not accepted.
            AffectedLineItemMasters = new List<Guid>();

            this.GlobalChangesContext = GlobalChangesContext;
            this.DoUpdateLinesLogic = DoUpdateLinesLogic;
            this.FormIcon = FormIcon;
            this.ProgrammingPoints = ProgrammingPoints;

#pragma warning disable SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly, broken on hashtable access
            // Only the CenterPoint context gets a CallConfigurator. It is built from every
            // configurator on disk, keyed by ConfiguratorID. Hashtable.Add throws if two
            // configurators share an ID.
            if (this.GlobalChangesContext == GlobalChangesContext.CenterPoint)
            {
                Hashtable ConfiguratorList = new Hashtable();
                List<ConfiguratorStruct> ConfiguratorsFromDisk = this.AppObject.LocalDataAccess.GetAllConfigurators(true, false);
                foreach (ConfiguratorStruct Configurator in ConfiguratorsFromDisk)
                {
                    ConfiguratorList.Add(Configurator.ConfiguratorID, Configurator);
                }

                this.CallConfigurator = new CallConfigurator(this.ConfiguratorStruct, AppObject, this.ProgrammingPoints, this.Quote, ConfiguratorList);
            }
#pragma warning restore SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly
            // Uses the Windows Forms icon passed in as this WPF window's icon.
            this.SetIconFromWinFormsIcon(FormIcon);

            // The worker is only set up here. It starts in Window_Loaded, after any pre-built rows
            // exist, so row indices used by the worker are valid.
            backgroundWorker1 = new BackgroundWorker();
            backgroundWorker1.WorkerSupportsCancellation = true;
            backgroundWorker1.DoWork += new DoWorkEventHandler(this.backgroundWorker1_DoWork);
            backgroundWorker1.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            // Forced to false on every construction. Callers that start from the configurator must
            // set it after creating the window.
            this.GlobalChangesInitiatedFromConfigurator = false;
        }

        /// <summary>
        /// The native window handle only exists once content is rendered. That is why
        /// CallConfigurator gets its parent handle here and not in the constructor.
        /// </summary>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
            if (this.HasBeenShown == false)
            {
                this.HasBeenShown = true;
                if (this.CallConfigurator != null)
                {
                    this.CallConfigurator.ParentWindowHandle = GetWindowHandle().Handle;
                }
            }
        }

        /// <summary>
        /// Runs after the close has really happened, which is possible only once the worker has
        /// finished. If OK was not clicked, each original line whose ID is in
        /// AffectedLineItemMasters is written back into the quote, and the affected list is
        /// emptied.
        /// </summary>
        private void Window_Closed(object sender, EventArgs e)
        {
            this.CommandBindings.Clear();
            if (this.WasAccepted == false) // If we canceled out, revert back to the original lines.
            {
                foreach (clsLineItemMaster lim in OriginalLineItemMasters)
                {
                    if (this.AffectedLineItemMasters.Contains(lim.LineItemMasterID))
                    {
                        Quote.EditLineItemMaster(lim);
                    }
                }

                AffectedLineItemMasters.Clear();
                this.Success = false;
            }
        }

        /// <summary>
        /// Fires for the OS close button as well as Close() calls. While the worker is still
        /// running, the close is cancelled and a cancellation is requested. RunWorkerCompleted then
        /// sees FormHasBeenClosed and calls Close again, and that call passes because
        /// BackgroundThreadFinished is true by then.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            //the cancel button may have been pressed, not just the OS close button

            this.FormHasBeenClosed = true;

            // Both buttons are disabled at once, so a second OK or Cancel cannot start while a
            // close is pending.
            butOK.IsEnabled = false;
            butCancel.IsEnabled = false;

            if (this.BackgroundThreadFinished == false)
            {
                backgroundWorker1.CancelAsync();
                e.Cancel = true;
            }
        }

        /// <summary>
        /// If the worker is done, the window closes at once, but only after the user confirms when
        /// a line was edited by hand. If the worker is still running, a cancellation is requested
        /// and the row being processed shows a waiting message. The window then closes from
        /// RunWorkerCompleted.
        /// </summary>
        private void butCancel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // The flag is read once, so the confirmation check and the close-or-cancel choice
            // below both see the same value.
            bool oBackgroundThreadFinished = BackgroundThreadFinished; // Blocked becaused we call code from a different thread
            if (oBackgroundThreadFinished == true &&
                this.HasEditedLine &&
                System.Windows.MessageBox.Show(PrefsGlobalChangesResources.Strings.CancelGlobalChangesWithEditMessage, PrefsGlobalChangesResources.Strings.CancelGlobalChangesWithEditCaption, MessageBoxButton.YesNo) != MessageBoxResult.Yes)
            {
                return;
            }

            FormHasBeenClosed = true;

            butOK.IsEnabled = false;
            butCancel.IsEnabled = false;

            if (oBackgroundThreadFinished == true)
            {
                this.Close();
            }
            else
            {
                backgroundWorker1.CancelAsync();

                List<string> oStatus = new List<string>();
                oStatus.Add(PrefsGlobalChangesResources.Strings.GlobalChangesWaitingToCancel);
                // iCurrentRow is the last row UpdateRowByDelegateOnly touched. The bounds check
                // covers deferred mode, where no rows may exist yet.
                if (iCurrentRow < this.stackPanelLines.Children.Count)
                {
                    UpdateRowByDelegateOnly(iCurrentRow, "", oStatus, string.Empty, string.Empty, null, false, false, false);
                }
            }
        }

        /// <summary>
        /// Any row whose tag carries limitations XML triggers an OK/Cancel warning. Choosing Cancel
        /// keeps the window open. Otherwise WasAccepted is set before Close, so Window_Closed keeps
        /// the changes.
        /// </summary>
        private void butOK_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            bool oContinue = true;

            // Check for limitation warnings beforehand
            {
                // Leave the screen if there have been no limitations or the user explicitly says to do so
                bool bLimitationsFound = false;
                foreach (var ofl in this.stackPanelLines.Children)
                {
                    // Every child of stackPanelLines is assumed to be a GlobalChangeStatusForLine
                    // whose Tag is a GlobalChangesTag, as both row-creating methods ensure.
                    if (!string.IsNullOrEmpty(((GlobalChangesTag)(((GlobalChangeStatusForLine)ofl).Tag)).LimitationsXML))
                    {
                        bLimitationsFound = true;
                        break;
                    }
                }

                if (bLimitationsFound)
                {
                    if (ZALDETIABox.Show(
                        PrefsGlobalChangesResources.Strings.WARNINGOneOrMoreLinesHasSoftWarningMessagesYouShouldReviewTheseBeforeClosingThisScreenYouCanViewTheMessagesByDoubleClickingOnALine,
                        PrefsGlobalChangesResources.Strings.Warning,
                        MessageBoxButtons.OKCancel) != System.Windows.Forms.DialogResult.OK)
                    {
                        oContinue = false;
                    }
                }
            }

            if (oContinue)
            {
                butOK.IsEnabled = false;
                butCancel.IsEnabled = false;

                this.WasAccepted = true;
                this.Close();
            }
        }
        /// <summary>
        /// Called when the background thread for applying Global Changes has finished.
        /// </summary>
        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.BackgroundThreadFinished = true;

            if (this.FormHasBeenClosed)
            {
                this.Close();
            }
            else if (this.FailedException != null)
            {
                // The error dialog is shown modally over this window and disposed afterwards. OK
                // stays disabled in this branch.
                using (ErrorHandler oEH = new ErrorHandler(this.FailedException))
                {
                    oEH.ShowDialog(this.GetWindowHandle());
                }
            }
            else
            {
                if (this.DeferLoading)
                {
                    this.lblCurrentProcessingStatus.Text = PrefsGlobalChangesResources.Strings.GlobalChangesFinished;
                    if (NoLinesFound)
                    {
                        List<string> oStatus = new List<string>();
                        oStatus.Add(PrefsGlobalChangesResources.Strings.GlobalChangesNoLinesFound);
                        AddRowByDelegateOnly(string.Empty, string.Empty, oStatus, 0, string.Empty, string.Empty, false, Guid.Empty);
                    }
                }

                // Edit buttons are offered only with a CallConfigurator. For each row, the tag's
                // ID is looked up in the quote's current lines. A row with an empty ID, such as
                // the "no lines found" row, is skipped.
                if ((!NoLinesFound) && this.CallConfigurator != null)
                {
#pragma warning disable SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly, broken on hashtable access
                    foreach (GlobalChangeStatusForLine oLine in this.stackPanelLines.Children)
                    {
                        GlobalChangesTag oTag = (GlobalChangesTag)oLine.Tag;

                        clsLineItemMaster oLim = null;

                        if (oTag != null && oTag.LineItemMasterID != Guid.Empty)
                        {
                            foreach (clsLineItemMaster lim in Quote.LineItemMasters)
                            {
                                if (lim.LineItemMasterID == oTag.LineItemMasterID)
                                {
                                    oLim = lim;
                                    break;
                                }
                            }
                        }

                        //enable Edit
                        if (oLim != null)
                        {
                            // The button is enabled when the line has no TouchQuote, or when it
                            // has no assessment without configuration.
                            if (oLim.TouchQuote == null || !oLim.HasAssessmentWithoutConfiguration())
                                oLine.EnableEditButton();
                        }
                    }
#pragma warning restore SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly
                }

                this.butOK.IsEnabled = true;
            }
        }

        /// <summary>
        /// Background thread for applying Global Changes.
        /// </summary>
        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            if (BackgroundThreadCultureInfo != null)
            {
                // Application.CurrentCulture is the Windows Forms alias imported at the top. The
                // thread's culture and UI culture are set alongside it.
                Application.CurrentCulture = BackgroundThreadCultureInfo;
                Thread.CurrentThread.CurrentCulture = BackgroundThreadCultureInfo;
                Thread.CurrentThread.CurrentUICulture = BackgroundThreadCultureInfo;
            }

            try
            {
                bool bAddedRows = false;
                int DeferredLoadingCounter = 0;

                List<string> oUpdatingDetail = new List<string>();
                oUpdatingDetail.Add(PrefsGlobalChangesResources.Strings.UpdatingForGlobalChanges);

                if (backgroundWorker1.CancellationPending)
                {
                    e.Cancel = true;
                    this.Success = false;
                }
                else
                {

                    // LineItemMastersToChange is walked by index. In non-deferred mode that index
                    // is also the row index in stackPanelLines.
                    for (int iLIMIndex = 0; iLIMIndex < ChosenOptions.LineItemMastersToChange.Length; ++iLIMIndex)
                    {
                        bool LineSuccess = ApplyGlobalChangesToLIM(
                            oUpdatingDetail,
                            e,
                            iLIMIndex,
                            ref DeferredLoadingCounter,
                            ref bAddedRows);

                        if (backgroundWorker1.CancellationPending)
                        {
                            e.Cancel = true;
                            this.Success = false;
                            break;
                        }
                        else if (e.Cancel)
                        {
                            if (iLIMIndex == 0)
                            {
                                this.Success = false;
                            }
                            break;
                        }
                        else if (LineSuccess)
                        {
                            this.Success = true;
                        }
                    }
                    // Computed only when the loop ran. A cancel before the first line or an
                    // exception leaves NoLinesFound false.
                    NoLinesFound = this.DeferLoading && !bAddedRows;
                }
            }
            catch (Exception ex)
            {
                this.Success = false;
                this.FailedException = ex;
            }
        }

        /// <summary>
        /// Separated to multiple methods so it could be shared with non-quote Global Changes.
        /// </summary>
        /// <returns>Returns true if anything was successfully changed in the LIM to continue.</returns>
        private bool ApplyGlobalChangesToLIM(List<string> oUpdatingDetail, DoWorkEventArgs e, int rowIndex, ref int DeferredLoadingCounter, ref bool bAddedRows)
        {
            int iRowIndexInControl = rowIndex;
            LineItemsForMaster oLineItemToChange = ChosenOptions.LineItemMastersToChange[rowIndex];

            // The line is fetched by ID from the quote's current lines, not from
            // OriginalLineItemMasters.
            clsLineItemMaster oLIM = Quote.LineItemMasters.GetLineItemMaster(oLineItemToChange.LineItemMasterID);

            string LineNumberFromDeferredLines = null;
            // Deferred mode has no row for this line yet, so only the status label changes to show
            // the line number. Otherwise the pre-built row is marked as updating at once.
            if (this.DeferLoading)
            {
                LineNumberFromDeferredLines = oLIM.NumberForDisplay.ToString();
                this.Dispatcher.Invoke(
                    new UpdateCurrentlyProcessingLineDelegate(this.UpdateCurrentlyProcessingLine), new object[] { LineNumberFromDeferredLines });
            }
            else
            {
                UpdateRowByDelegateOnly(iRowIndexInControl, string.Empty, oUpdatingDetail, string.Empty, string.Empty, null, false, false, true);
            }

            bool LineSuccess;
            bool LineIsLoadedPreEdit, LineIsLoadedPostEdit;
            bool LineIsExtended;
            string sDescription, sSpecialLimitationCode;
            ParadigmPlus.GlobalChangesResultInfoList oResults;

            // Passed by ref, oLIM may come back as a different line object. It is the returned one
            // that is used below for the row, the reprice and the after-change steps.
            // DoPerformGlobalChangesConfiguratorCall is passed as the callback for configurator
            // calls.
            GlobalChangesStatic.ApplyGlobalChangesToSpecificLine(
                this.AppObject,
                this.Quote,
                this.ProgrammingPoints,
                this.DoUpdateLinesLogic,
                out LineSuccess,
                out LineIsLoadedPreEdit,
                out LineIsLoadedPostEdit,
                this.IsProductChange,
                this.ChosenOptions,
                out sDescription,
                out sSpecialLimitationCode,
                this.NomenclatureBrandID,
                this.BrandIDSearchOption,
                out oResults,
                this.KeepCustomDealerPricing,
                this.KeepCustomCustomerPricing,
                rowIndex,
                ref oLIM,
                out LineIsExtended,
                this.DoSideEffects,
                this.NomenclatureID,
                this.ForAssessment,
                this.DoPerformGlobalChangesConfiguratorCall,
                this.backgroundWorker1,
                this.Dispatcher,
                null);

            bool goFromBackgroundThread = false;
            bool reprice = false;
            bool hasSoftLimitation = false;
            bool hasHardLimitation = false;
            string limitations = null;
            List<string> stats = null;

            if (LineSuccess && this.DeferLoading)
            {
                if (LineIsLoadedPreEdit || !LineIsLoadedPostEdit)
                {
                    bAddedRows = true;
                    iRowIndexInControl = DeferredLoadingCounter++;
                    List<string> oUpdating = new List<string>();
                    oUpdating.Add(this.DoSideEffects ? PrefsGlobalChangesResources.Strings.UpdatingForGlobalChanges : PrefsGlobalChangesResources.Strings.GlobalChangesMatchesCriteria);

                    this.AddRowByDelegateOnly(
                        LineNumberFromDeferredLines, // lineNumebrFromDeferredLines
                        string.Empty, // Limitaions, empty string
                        oUpdating, // oUpdate status
                        oLIM.NumberForDisplay, // lineNumber
                        sSpecialLimitationCode, // sSpecialLimitationCode
                        sDescription, // sDescription
                        true,
                        oLIM.LineItemMasterID); // oLIM.LineItemMasterID
                }
            }

            // This sets (out) whether the row should be refreshed, whether to reprice, the
            // limitations text, the status, and the soft and hard warning flags.
            GlobalChangesHelper.DetermineGlobalChangesToSpecificLineOutput(
                ref oResults,
                this.AppObject,
                sDescription,
                this.DeferLoading,
                LineIsLoadedPreEdit,
                LineIsLoadedPostEdit,
                this.IsProductChange,
                LineSuccess,
                this.DoSideEffects,
                oLIM,
                this.ProgrammingPoints,
                sSpecialLimitationCode,
                out goFromBackgroundThread,
                out reprice,
                out limitations,
                out stats,
                out hasSoftLimitation,
                out hasHardLimitation,
                this.backgroundWorker1,
                e);

            // Results meant to stay hidden are dropped before they reach the row, so the expand
            // control below is offered only when there are visible results.
            GCNewWorkFlow.RemoveNonDisplayResults(oResults);

            if (goFromBackgroundThread)
            {
                UpdateRowByDelegateOnly(iRowIndexInControl, limitations, stats, sSpecialLimitationCode, sDescription, oResults, hasSoftLimitation, hasHardLimitation, true);
            }

            // Before repricing, the changed line is compared with the copy the quote holds under
            // the same ID for special-order changes.
            if (reprice && this.Quote != null && oLIM != null)
            {
                clsLineItemMaster limOrig = this.Quote.GetLineItemMaster(oLIM.LineItemMasterID);
                SpecialOrderHelper.CheckEditedLineForSpecialOrderChangesBeforeUpdatingQuote(oLIM, this.Quote, limOrig, this.AppObject, false);
            }

            // Called for every line, whether it succeeded or not, with the shared
            // AffectedLineItemMasters list that Window_Closed uses to revert on cancel.
            GlobalChangesHelper.AfterApplyGlobalChangesToSpecificLine(
                this.Quote,
                oLIM,
                reprice,
                this.AppObject,
                IsProductChange,
                LineSuccess,
                this.ProgrammingPoints,
                this.AffectedLineItemMasters);

            return LineSuccess;
        }


        /// <summary>
        /// Runs once. In non-deferred mode it builds one row per selected line, in the same order,
        /// so that row i belongs to LineItemMastersToChange[i]. Each row starts as "not processed",
        /// with alternating even flags and first/last markers. Then the worker is started.
        /// </summary>
        private void Window_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!this.HasBeenLoaded)
            {
                this.HasBeenLoaded = true;

                UIHelper.SetWindowAllowMinimizeMaximize(GetWindowHandle().Handle, false, true);
                if (this.DeferLoading == false)
                {
                    int rowIndex = 0;
                    int indexOfMax = ChosenOptions.LineItemMastersToChange.Length - 1;
                    bool isEvenRow = false;
                    List<string> stats = new List<string>();
                    stats.Add(PrefsGlobalChangesResources.Strings.GlobalChangesNotProcessed);

                    foreach (LineItemsForMaster liMatches in ChosenOptions.LineItemMastersToChange)
                    {
                        GlobalChangeStatusForLine oLineControl = new GlobalChangeStatusForLine(
                            Quote.LineItemMasters.GetLineItemMaster(liMatches.LineItemMasterID).NumberForDisplay.ToString(),
                            stats, this,
                            LineControlStyle,
                            BulletStyle,
                            DetailTextStyle,
                            DetailListViewItemStyle,
                            DetailHeaderTextStyle,
                            DetailDataTextStyle,
                            DetailControlStyle,
                            LineNumberPerLineStyle,
                            this.SoftLimitationStyle,
                            this.HardLimitationStyle,
                            this.ColumnHeaderStyle);
                        // The tag holds only the line ID at first. Limitations and messages are
                        // filled in later by UpdateRowByDelegateOnly.
                        oLineControl.Tag = new GlobalChangesTag(null, null, null, liMatches.LineItemMasterID);
                        oLineControl.IsFirstLine = (rowIndex == 0);
                        oLineControl.IsLastLine = (rowIndex == indexOfMax);
                        // isEvenRow starts at false, so rows 0, 1, 2 get false, true, false, the
                        // same pattern AddRowByDelegateOnly produces from the child count.
                        oLineControl.IsEvenRow = isEvenRow;
                        oLineControl.MouseDoubleClick += new MouseButtonEventHandler(this.oLineControl_MouseDoubleClick);

                        this.stackPanelLines.Children.Add(oLineControl);

                        ++rowIndex;
                        isEvenRow = !isEvenRow;
                    }
                }
                backgroundWorker1.RunWorkerAsync();
            }
        }

        /// <summary>
        /// Double-clicking a row goes through the same edit path as the row's edit button.
        /// </summary>
        private void oLineControl_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            this.DoEditLine((GlobalChangeStatusForLine)sender);
        }

        #region Callbacks/Private methods
        // Only does in actual memory processing
        private void UpdateRowByDelegateOnly(int iRow, string sLimitations, List<string> Status, string PKUpdateMessages, string ErrorMessage, ParadigmPlus.GlobalChangesResultInfoList Results, bool HasSoftLimitation, bool HasHardLimitation, bool InBackgroundThread)
        {
            if (InBackgroundThread)
            {
                //the delegate itself will just be called from the correct thread.
                this.Dispatcher.Invoke(new UpdateRowDelegate(UpdateRowByDelegateOnly), new object[] { iRow, sLimitations, Status, PKUpdateMessages, ErrorMessage, Results, HasSoftLimitation, HasHardLimitation, false });
            }
            else
            {
                GlobalChangeStatusForLine oLineControl = (GlobalChangeStatusForLine)this.stackPanelLines.Children[iRow];
                GlobalChangesTag oTag = (GlobalChangesTag)oLineControl.Tag;

                oTag.LimitationsXML = sLimitations;
                oTag.PKUpdateMessages = PKUpdateMessages;
                oTag.ErrorMessage = ErrorMessage;

                // Explicitly update the UI thread (this part of the method is currently on the UI thread anyway)...
                oLineControl.Results = Results;
                // Remembered so the Cancel button can put its waiting message on the row being
                // processed.
                this.iCurrentRow = iRow;

                oLineControl.SetDetail(Status);

                // Expanding is offered only when there are results to show. null and an empty list
                // both hide it.
                oLineControl.SetExpandCollapseAvailable(Results != null && Results.Count > 0);
                oLineControl.RefreshMessagesButton();
                oLineControl.UpdateLimitationsIcon(HasSoftLimitation, HasHardLimitation);

            }
        }

        /// <summary>
        /// Status label text for deferred mode. It comes from a format string, with the line number
        /// as its first argument.
        /// </summary>
        private void UpdateCurrentlyProcessingLine(string LineNumber)
        {
            this.lblCurrentProcessingStatus.Text = string.Format(PrefsGlobalChangesResources.Strings.GlobalChangesProcessingLine, LineNumber);
        }

        /// <summary>
        /// Adds a row at the end of the panel, on the UI thread, reaching it through
        /// Dispatcher.Invoke when called from the worker. The new row is marked last, and the
        /// previous last row loses that mark. Its even flag comes from the count before adding:
        /// count 0 gives false and count 1 gives true.
        /// </summary>
        private void AddRowByDelegateOnly(string sLineNumber, string sLimitations, List<string> Status, int iLineNumber, string PKUpdateMessages, string ErrorMessage, bool InBackgroundThread, Guid LIMID)
        {
            if (InBackgroundThread)//the delegate itself will just be called from the correct thread.
            {
                this.Dispatcher.Invoke(new AddRowDelegate(AddRowByDelegateOnly), new object[] { sLineNumber, sLimitations, Status, iLineNumber, PKUpdateMessages, ErrorMessage, false, LIMID });
            }
            else
            {
                GlobalChangeStatusForLine oLineControl = new GlobalChangeStatusForLine(sLineNumber, Status, this,
                                                                                        this.LineControlStyle,
                                                                                        this.BulletStyle,
                                                                                        this.DetailTextStyle,
                                                                                        this.DetailListViewItemStyle,
                                                                                        this.DetailHeaderTextStyle,
                                                                                        this.DetailDataTextStyle,
                                                                                        this.DetailControlStyle,
                                                                                        this.LineNumberPerLineStyle,
                                                                                        this.SoftLimitationStyle,
                                                                                        this.HardLimitationStyle,
                                                                                        this.ColumnHeaderStyle);
                oLineControl.MouseDoubleClick += new MouseButtonEventHandler(this.oLineControl_MouseDoubleClick);
                oLineControl.IsLastLine = true;
                int childrenCount = this.stackPanelLines.Children.Count;
                oLineControl.IsEvenRow = (childrenCount % 2 == 1);
                if (childrenCount > 0)
                {
                    ((GlobalChangeStatusForLine)this.stackPanelLines.Children[this.stackPanelLines.Children.Count - 1]).IsLastLine = false;
                }

                this.stackPanelLines.Children.Add(oLineControl);
                // The tag is set after the row is added. It stores the ID that RunWorkerCompleted
                // and DoEditLine later use to find the line in the quote.
                oLineControl.Tag = new GlobalChangesTag(sLimitations, PKUpdateMessages, ErrorMessage, LIMID);

            }
        }
        //Used for calling the configurator
        private void DoPerformGlobalChangesConfiguratorCall(
            GlobalChangesParameters oParams,
            clsQuotation Quote,
            bool KeepCustomDealerPricing,
            bool KeepCustomCustomerPricing,
            ref bool bTempSuccess,
            bool IsProductChange,
            clsLineItemMaster lim1,
            ZALDETIA.CallOldParadigm.CallConfigurator CallConfiguratorObjectForApplyingGC)
        {
            if (this.GlobalChangesContext == GlobalChangesContext.CenterPoint)
            {
                bTempSuccess = CallConfiguratorObjectForApplyingGC.ApplyGlobalChanges(oParams, KeepCustomDealerPricing, KeepCustomCustomerPricing);
            }
            else
            {
                IConfigurator oConfigurator = this.CreateConfiguratorFromTestHarness.Invoke(lim1, IsProductChange);
                if (oConfigurator != null)
                {
                    try
                    {
                        // A product change passes the parameters object directly. A rule change
                        // sends them as a string by ref and loads the returned string back into
                        // oParams, so the configurator's edits reach the caller.
                        if (IsProductChange)
                        {
                            bTempSuccess = ((IConfiguratorNoDomain)oConfigurator).ApplyGlobalChanges(oParams);
                        }
                        else
                        {
                            string sSeriliazation = oParams.GetSerialization();
                            bTempSuccess = ((IConfigurator)oConfigurator).ApplyGlobalChanges(ref sSeriliazation);
                            oParams.LoadSerialization(sSeriliazation);
                        }
                    }
                    finally
                    {
                        // The test-harness configurator is disposed even when ApplyGlobalChanges
                        // throws.
                        oConfigurator.Dispose();
                    }
                }
            }
        }
        #endregion

        #region Public Callbacks - Line Control Delegates
        /// <summary>
        /// Called when someone clicks on the line edit button on a Status Line.
        /// </summary>
        public void DoEditLine(GlobalChangeStatusForLine SourceLine)
        {
            if (this.CallConfigurator != null && this.BackgroundThreadFinished && this.FormHasBeenClosed == false)
            {
                //Edit the line using the Configurator edit utility.
                GlobalChangesTag oTag = (GlobalChangesTag)SourceLine.Tag;

                if (oTag != null && oTag.LineItemMasterID != Guid.Empty)
                {
                    CallConfiguratorEditParams oParams = new CallConfiguratorEditParams();
                    oParams.AllowMultiSelect = false;
                    oParams.ConfiguratorCalledFromPurchaseView = false;
                    // Edit parameters carry the same keep-pricing choices used for the global
                    // changes. The edit is single-select, not read-only, and allows changing
                    // brand.
                    oParams.KeepCustomerPrices = KeepCustomCustomerPricing;
                    oParams.KeepPrices = KeepCustomDealerPricing;
                    oParams.ReadOnly = false;
                    oParams.UpdatePreferences = false;
                    oParams.AllowChangeBrandOnEdit = true;

                    foreach (clsLineItemMaster lim in Quote.LineItemMasters)
                    {
                        if (lim.LineItemMasterID == oTag.LineItemMasterID)
                        {
                            oParams.LineItemMaster = lim;
                            break;
                        }
                    }

                    if (oParams.LineItemMaster != null && oParams.LineItemMaster.HasAssessmentWithoutConfiguration())
                    {
                        //load in input params for the build line item master.
                        LineItemMasterList limList = new LineItemMasterList();
                        limList.Add(oParams.LineItemMaster);
                        LineItemMasterList limlistout;
                        // When the build fails or returns no lines, the quote and the row are left
                        // as they were.
                        if (CallConfigurator.BuildLineItemMastersFromAssessment(limList, out limlistout, false, false))
                        {
                            if (limlistout != null && limlistout.Count != 0)
                            {
                                Quote.EditLineItemMaster(limlistout[0]);
                                SourceLine.AfterEdit();
                            }
                        }
                    }
                    else
                    {
                        if (this.CallConfigurator.CallConfiguratorEditLineItemMaster(oParams))
                        {
                            // Indicate that we've edited a line for an external update.
                            HasEditedLine = true;

                            Quote.EditLineItemMaster(oParams.LineItemMaster);
                            SourceLine.AfterEdit();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Set all upper two columns the same size.
        /// </summary>
        public void SynchronizeColumnSizes(GlobalChangeStatusForLine SourceLine, GlobalChangeStatusDetail SourceDetail)
        {
#pragma warning disable SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly, broken on hashtable access
            foreach (GlobalChangeStatusForLine oLine in this.stackPanelLines.Children)
            {
                if (oLine != SourceLine && oLine.DetailControl != null)
                {
                    oLine.DetailControl.SynchronizeColumnWidths(SourceDetail);
                }
            }
#pragma warning restore SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly
        }

        /// <summary>
        /// Returns the detail control of the first row, other than SkipLine, that has one, or null
        /// when no row does.
        /// </summary>
        public GlobalChangeStatusDetail GetFirstDetailControl(GlobalChangeStatusForLine SkipLine)
        {
            GlobalChangeStatusDetail theDetail = null;
#pragma warning disable SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly, broken on hashtable access
            foreach (GlobalChangeStatusForLine oLine in this.stackPanelLines.Children)
            {
                if (oLine != SkipLine)
                {
                    theDetail = oLine.DetailControl;
                    if (theDetail != null)
                    {
                        break;
                    }
                }
            }
#pragma warning restore SA1010 // OpeningSquareBracketsMustBeSpacedCorrectly
            return theDetail;
        }
        #endregion

        #region Other.
        /// <summary>
        /// Used by the adapter classes to get the outputs from the form.
        /// </summary>
        public GlobalChangeStatusWPFOutputs GetOutputs()
        {
            GlobalChangeStatusWPFOutputs oOutputs = new GlobalChangeStatusWPFOutputs();
            oOutputs.AffectedLineItemMasters = this.AffectedLineItemMasters;
            oOutputs.HasEditedLine = this.HasEditedLine;
            oOutputs.Success = this.Success;
            oOutputs.WasAccepted = this.WasAccepted;
            return oOutputs;
        }

        /// <summary>
        /// Outputs of GlobalChangeStatusWPF used in test harness. 
        /// 
        /// NOTE: Use GlobalChangeStatusWPF.GetOutputs to get these properties.
        /// </summary>
        public class GlobalChangeStatusWPFOutputs
        {
            /// <summary>
            /// If True, the OK button was clicked at some point.
            /// </summary>
            public bool WasAccepted { get; set; }

            /// <summary>
            /// Gets a value indicating whether there was a successful output.
            /// </summary>
            public bool Success { get; set; }

            /// <summary>
            /// If the user made an app initiated edit to a line item, this value will be True.
            /// </summary>
            public bool HasEditedLine { get; set; }

            /// <summary>
            /// The location where the LineItemMasters that were affected by the Global Changes can be retrieved
            /// after the form is closed.
            /// </summary>
            public List<Guid> AffectedLineItemMasters { get; set; }
        }

        #endregion
    }
}
