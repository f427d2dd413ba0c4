/*
 * Routes the main window's keyboard shortcuts and a set of administrative menu commands to quote
 * operations and modal configuration dialogs. ProcessDialogKey compares the full key combination
 * against each hotkey in turn. A matching hotkey either runs its quote action and returns true, or
 * falls through to later checks and finally to the base form. A hidden sequence of Ctrl+Shift+Alt
 * letters is collected in sbEasterEgg across key presses; completing it plays a screen animation.
 * Many menu handlers first reject obsolete options when NewApplicationVersion is set, and several
 * refuse to run while m_oCQ holds open quotes. The tracking form is kept as a single reusable
 * instance in m_oTrackingForm until it closes.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Security.Principal;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PerformanceData;
using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Contacts;
using ZALDETIA.CustomContactSearch;
using ZALDETIA.Errorhandler;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;

using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.StockUnitManagement;
using ZALDETIA.UserManagement;
using Microsoft.Win32;
using IWin32Window = System.Windows.Forms.IWin32Window;
using ConfiguratorTypes = ZALDETIA.CommonLibrary.ConfiguratorTypes;



namespace WeltaRia.ClientApplication {
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : Form {


        #region Process Dialog Keys

        ///<summary>
        ///Method handles operation of hotkeys within the application.
        ///</summary>
        protected override bool ProcessDialogKey(System.Windows.Forms.Keys keyData) {

            #region New Quote


            // keyData carries the modifier bits too, so this matches only Ctrl+Q exactly;
            // Ctrl+Shift+Q or Ctrl+Alt+Q fall through to the later checks and the base class.
            if (keyData.Equals(System.Windows.Forms.Keys.Q | System.Windows.Forms.Keys.Control)) {

                // Check if Quote button or Quote menu is enabled
                if ((toolBarButtonNewQuote.Visible && toolBarButtonNewQuote.Enabled) ||
                    (toolStripButtonQuotes.Visible && toolStripButtonQuotes.Enabled)) {
                    // Guid.Empty means no existing quote is supplied, and the configured
                    // contact-driven flag decides how the new quote starts. If neither button is
                    // usable, the key is not consumed and goes to the base handler.
                    Current_NewQuote(Guid.Empty, AppObject.AppConfig.NewQuoteContactDriven);
                    return true;
                }
            }

            #endregion New Quote

            #region Print Quote

            // Ctrl+T prints only when printing is both visible and enabled; the null sender and
            // args mimic a direct call of the print handler.
            if (keyData.Equals(System.Windows.Forms.Keys.T | System.Windows.Forms.Keys.Control)) {
                if (IsPrintingVisible && IsPrintingEnabled) {
                    OnPrintQuote(null, null);
                    return true;
                }
            }

            #endregion Print Quote

            #region Save Quote

            // Ctrl+S saves only when the toolbar save button is usable, so the shortcut follows
            // the same enablement as the button.
            if (keyData.Equals(System.Windows.Forms.Keys.S | System.Windows.Forms.Keys.Control)) {
                if (toolBarButtonSaveQuote.Visible && toolBarButtonSaveQuote.Enabled) {
                    // The start time is taken before the save, so the performance record covers
                    // the whole save call, including any dialogs it raises.
                    DateTime dt1 = DateTime.Now;
                    Current_SaveQuote(m_oQuoteControl.CurrentQuote, true, true, true, true, true, false, true, false, false, false, false, QuoteSaveContext.NoContext);
                    AppObject.InsertPerformanceRecordTimed(dt1, DateTime.Now, PerformanceData.TimedInfoOperation.QuoteSaveProcessing, true, ConfiguratorTypes.Unspecified);                    
                    return true;
                }
            }

            #endregion Save Quote

            #region Certify

            if (keyData.Equals(System.Windows.Forms.Keys.I | System.Windows.Forms.Keys.Control)) {
                if (toolBarButtonCertify.Visible && toolBarButtonCertify.Enabled) {
                    DoCertify(m_oQuoteControl.CurrentQuote);
                    return true;
                }
            }

            #endregion Certify


            #region Orders

            // Ctrl+R places an order for the current quote.
            if (keyData.Equals(System.Windows.Forms.Keys.R | System.Windows.Forms.Keys.Control)) {

                if (toolBarButtonOrder.Visible && toolBarButtonOrder.Enabled) {
                    // An empty ConfirmOrderMessageBox skips the prompt. Otherwise the configured
                    // text is shown and the order proceeds only on Yes; because of short-circuit
                    // evaluation, the message box is never shown when the text is empty.
                    if ((AppObject.AppConfig.ConfirmOrderMessageBox.Length == 0) ||
                        ((AppObject.AppConfig.ConfirmOrderMessageBox.Length > 0) &&
                        MessageBox.Show(AppObject.AppConfig.ConfirmOrderMessageBox, CenterpointResources.Strings.Validation, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.Yes)) {
                        DateTime dt1 = DateTime.Now;
                        // Timing spans only the order call; the operation totals record is written
                        // afterward, once per accepted order.
                        Current_OrderQuote(m_oQuoteControl.CurrentQuote, false);
                        AppObject.InsertPerformanceRecordTimed(dt1, DateTime.Now, PerformanceData.TimedInfoOperation.OrderPKRules, true, ConfiguratorTypes.Unspecified);
                        AppObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.Order, true, ConfiguratorTypes.Unspecified);
                    } //if

                    // The key is consumed whenever the order button is usable, even if the user
                    // answered No, so a declined order does not reach the base handler.
                    return true;
                }
            }

            #endregion Orders

            #region Insert Line

            // Ctrl+N adds a line to the current quote's ID through the quote control's hotkey
            // entry point.
            if (keyData.Equals(System.Windows.Forms.Keys.N | Keys.Control)) {//'N' key
                if (m_oQuoteControl.CurrentQuote != null) {//Set focus to the current quote.
                    m_oQuoteControl.NewLineItemFromHotKey(m_oQuoteControl.CurrentQuote.QuotationID);//Add a new line to the quote.
                }


                // Ctrl+N is always consumed, even with no current quote, so the base form never
                // sees it.
                return true;
            }

            #endregion


            #region Easter Egg

            // Ctrl+Shift+Alt+W starts a fresh sequence, replacing anything collected before. Each
            // later letter in this block is appended only if a sequence is already in progress,
            // and all of them are consumed.
            if (keyData.Equals(Keys.W | Keys.Shift | Keys.Control | Keys.Alt)) {
                sbEasterEgg = new StringBuilder();
                sbEasterEgg.Append("W");
                return true;
            }
            // Letters pressed before the starting W are swallowed but not recorded, because
            // sbEasterEgg is still null.
            if (keyData.Equals(Keys.T | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("T");
                }
                return true;
            }
            if (keyData.Equals(Keys.S | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("S");
                }
                return true;
            }
            if (keyData.Equals(Keys.P | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("P");
                }
                return true;
            }
            if (keyData.Equals(Keys.A | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("A");
                }
                return true;
            }
            if (keyData.Equals(Keys.R | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("R");
                }
                return true;
            }
            if (keyData.Equals(Keys.D | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("D");
                }
                return true;
            }
            if (keyData.Equals(Keys.I | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("I");
                }
                return true;
            }
            if (keyData.Equals(Keys.G | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("G");
                }
                return true;
            }
            // M is the last letter; the collected text is compared only at this point. The full
            // sequence of Ctrl+Shift+Alt presses must be W,T,S,P,A,R,A,D,I,G,M with nothing
            // between them.
            if (keyData.Equals(Keys.M | Keys.Shift | Keys.Control | Keys.Alt)) {
                if (sbEasterEgg != null) {
                    sbEasterEgg.Append("M");
                    // The comparison is exact and case-sensitive. A wrong letter does not reset
                    // the builder, so a mismatch here leaves the sequence open until a
                    // non-sequence key clears it or a new W restarts it.
                    if (sbEasterEgg.ToString() == "WTSPARADIGM") {
                        RunEasterEgg();
                        // Clearing after the animation means the whole sequence has to be typed
                        // again to replay it.
                        sbEasterEgg = null;//Clear out the sequence
                    }
                }
                return true;
            }

            // Any key that reaches here is not a sequence letter, so it breaks the sequence; the
            // key still goes on to the base handler.
            if (sbEasterEgg != null) {
                sbEasterEgg = null;//Clear out the sequence
            }

            #endregion

            #region Hotkey Base class operation

            // Keys not handled above keep standard dialog processing such as Tab and arrow
            // navigation.
            return base.ProcessDialogKey(keyData);

            #endregion
        }

        #endregion Process Dialog Keys

        /// <summary>
        /// Takes a screen shot
        /// Displays it in a fullscreen winform and pulls closed off the edge
        /// </summary>
        private void RunEasterEgg() {
            // Bounds are those of the screen that contains the point (0,0), so only that screen is
            // captured on a multi-monitor setup.
            int width = Screen.GetBounds(new System.Drawing.Point(0, 0)).Width;
            int height = Screen.GetBounds(new System.Drawing.Point(0, 0)).Height;

            // The bitmap is sized to that screen, and CopyFromScreen fills it from the top-left
            // corner at full size.
            Bitmap bitmap = new Bitmap(width, height);
            Graphics graphics = System.Drawing.Graphics.FromImage(bitmap);
            graphics.CopyFromScreen(0, 0, 0, 0, new System.Drawing.Size(width, height));

            // The captured image is drawn onto an Effect form through that form's own Graphics, so
            // the earlier Graphics variable is replaced and the bitmap keeps the screenshot.
            Effect easterEgg = new Effect();
            graphics = easterEgg.CreateGraphics();

            int x = 0, y = 0;
            int w = width;
            int h = height;

            // Each pass moves the origin in by one pixel and shrinks each side by two, so the
            // image stays centered. For a width of 1920, w runs 1920, 1918, ... 0, giving 961
            // draws, and the loop exits with w at -2 and x at 961.
            while (w >= 0) {
                graphics.DrawImage(bitmap, x, y, w, h);
                x += 1;
                y += 1;
                w -= 2;
                h -= 2;
            }

            // The second loop reverses the steps from where the first stopped, growing the image
            // back out until w exceeds the original width.
            while (w <= width) {
                graphics.DrawImage(bitmap, x, y, w, h);
                x -= 1;
                y -= 1;
                w += 2;
                h += 2;
            }

            // The form is closed as soon as both loops finish; the drawing runs synchronously on
            // the UI thread.
            easterEgg.Close();
        }



        /********************************************************************************
        /// <summary>Launches central contact management screen.</summary>
        ********************************************************************************/
        private void menuItemCentralContacts_Click(object sender, System.EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                // Obsolete options are blocked before any dialog is created.
                OptionDisabled();
                return;
            }


            // The using block disposes the contacts dialog once ShowDialog returns.
            using (var fm = new CentralizedContacts.FormCentralizedContactsConfig(Icon, AppObject)) {
                fm.ShowDialog(this);
            }


        }//Method menuItemCentralContacts_Click




        /********************************************************************************
        /// <summary>Allows adding edited PK rules to be pushed to the server during run.
        ///  Will not allow running if there are open quotes.</summary>
        ********************************************************************************/
        private void menuItemPKTesting_Click(object sender, System.EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }

            //Ensure local DC is up-to-date
            if (m_oCQ.Count > 0) {
                // PK testing needs the local data current, which is refreshed only when nothing is
                // open, so any open quote stops the command with a message built from the plural
                // quote name.
                ZALDETIABox.Show(string.Format(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeRunningPKTesting, AppObject.AppConfig.SystemNameRetailQuotePlural),
                    CenterpointResources.Strings.PKTesting);
                return;
            }
            else {
                // The PK version check runs only after the open-quote check passes, so local data
                // is current before the testing form loads it.
                VerifyLatestPKVersion(null, true);
            }

            //Show the testing form
            using (var fg = new PKTesting.FormGroups(
                Icon,
                this.AppObject,
                AppObject.AppConfig.BrandFilter == BrandFilterType.OutdoorColorFilterByPackageRule || AppObject.AppConfig.BrandFilter == BrandFilterType.OutdoorBrandFilterByPackageRule,
                m_oProgrammingPoints
                )) {
                // The boolean passed above is true only for the two outdoor package-rule brand
                // filter types; any other filter passes false.
                fg.ShowDialog(this);
            }
        }//menuItemPKTesting_Click

        /********************************************************************************
        /// <summary>This will close the applicaiton and then restart it as the touch quote
        /// application.</summary>
        ********************************************************************************/
        private void menuItemTouchQuote_Click(object sender, EventArgs e) {
            // The requested UI is stored before closing, so whatever handles the shutdown can read
            // it and start the touch variant.
            this.NextQuotingAppUI = QuotingApplicationUI.TouchQuoteForWindows;
            // Close runs the normal form-closing path, which may be cancelled; in that case the
            // stored NextQuotingAppUI stays set.
            this.Close();
        }//menuItemTouchQuote_Click

        /********************************************************************************
        /// <summary>Launch managing stock unit PKTableEntries. Will not allow running if 
        ///  there are open quotes.</summary>
        ********************************************************************************/
        private void menuItemSKUManagement_Click(object sender, EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }


            // Stock unit management has the same rule as PK testing: it refuses to run with open
            // quotes, and the message uses the title-cased stock unit name.
            if (m_oCQ.Count > 0) {
                ZALDETIABox.Show(string.Format(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeRunningStockUnitManagement, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase()),
                    string.Format(CenterpointResources.Strings.StockUnitManagement, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase()));
                return;
            }
            else {
                // The PK data is brought up to date before the stock unit form opens, so it edits
                // current entries.
                VerifyLatestPKVersion(null, true);

                // The stock unit form takes the main window's icon; it is shown modally and is not
                // disposed here.
                Form sku_config = new frmManageStockUnits(this.AppObject);
                sku_config.Icon = this.Icon;
                sku_config.ShowDialog(this);
            }
        }//menuItemSKUManagement_Click

        /********************************************************************************
        /// <summary>Launches controls import and export of csv files.</summary>
        ********************************************************************************/
        private void menuLimitedActionsIO_Click(object sender, EventArgs e) {
            // No obsolete-version trap here, so this import/export dialog opens under either
            // application version.
            frmLimitedActionsImportExport liEdit = new frmLimitedActionsImportExport(Icon, AppObject);
            liEdit.ShowDialog(this);
        }//menuLimitedActionsIO_Click

        /********************************************************************************
        /// <summary>Launches ship date configuration calculator.</summary>
        ********************************************************************************/
        private void menuItemShippingCalendars_Click(object sender, EventArgs e) {
            // Shown modally with the main icon; like the other admin forms without a using block,
            // it is not explicitly disposed.
            FormShippingCalenderGrid shippingCalendarsGrid = new FormShippingCalenderGrid(Icon, AppObject);
            shippingCalendarsGrid.ShowDialog(this);
        }//menuItemShippingCalendars_Click;

        /********************************************************************************
        /// <summary>Launches configuration of tax code settings.</summary>
        ********************************************************************************/
        private void menuItemSetupTaxCodes_Click(object sender, EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }


            // Tax code settings are reachable only when the application is not the new version.
            var taxCodeList = new AdministrativeUI.FormClientTaxCodeList(Icon, AppObject);
            taxCodeList.ShowDialog(this);
        }//menuItemSetupTaxCodes_Click

        /********************************************************************************
        /// <summary>Launches translator configuration.</summary>
        ********************************************************************************/
        private void menuItemTranslator_Click(object sender, EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }


            // The translation editor is also blocked under the new application version.
            var translatorConfig = new AdministrativeUI.FormEditTranslations(Icon, AppObject);
            translatorConfig.ShowDialog(this);
        }//menuItemTranslator_Click

        /********************************************************************************
        /// <summary>Launches configuration of custom setup charges for a quote.</summary>
        ********************************************************************************/
        private void menuItemCustomSetupCharges_Click(object sender, EventArgs e) {

            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }

            // The custom setup charge list receives only the application object, with no icon
            // argument.
            var frmCustomList = new FormCustomSetupChargeList(this.AppObject);
            frmCustomList.ShowDialog(this);



        }//menuItemCustomSetupCharges_Click

        /********************************************************************************
        /// <summary>Launches customer price management.</summary>
        ********************************************************************************/
        private void menuItemCustomerPriceManagement_Click(object sender, EventArgs e) {
            // This form's constructor takes the application object first and the icon second, the
            // reverse of several other admin forms.
            AdministrativeUI.FormCustomerPriceManagement cpm = new AdministrativeUI.FormCustomerPriceManagement(AppObject, Icon);
            cpm.ShowDialog(this);
        }//menuItemCustomerPriceManagement_Click

        /********************************************************************************
        /// <summary>Launches centralized product filter management.</summary>
        ********************************************************************************/
        private void menuItemCentralizedProductFilter_Click(object sender, EventArgs e) {
            var cpfr = new AdministrativeUI.FormCentralizedProductFilterRules(AppObject, Icon);
            cpfr.ShowDialog(this);
        }//menuItemCentralizedProductFilter_Click

        /********************************************************************************
        /// <summary>Launches catalog version to brand filter management.</summary>
        ********************************************************************************/
        private void menuItemBrandVersionFilterRule_Click(object sender, EventArgs e) {
            var cv = new AdministrativeUI.FormCatalogVersionFilteringRules(AppObject, Icon);
            cv.ShowDialog(this);
        }//menuItemBrandVersionFilterRule_Click

        /********************************************************************************
        /// <summary>Launches setting brand access by client.</summary>
        ********************************************************************************/
        private void menuItemBrandFilteringByClient_Click(object sender, EventArgs e) {
            var cp = new AdministrativeUI.FormBrandFilteringByClient(AppObject, Icon);
            cp.ShowDialog(this);
        }//menuItemBrandFilteringByClient_Click

        /********************************************************************************
        /// <summary>Launches the order hold queue form. If there is a quote to be updated,
        /// then it is launched automatically.</summary>
        ********************************************************************************/
        private void menuItemOrderHoldQueue_Click(object sender, EventArgs e) {
            //Trap for obsolete menus
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }

            // The queue opens only when no quotes are open; a null m_oCQ is treated the same as an
            // empty one.
            if (m_oCQ == null || m_oCQ.Count == 0) {
                using (var ohq = new FormOrderHoldQueueWithVFQ(this.Icon, this.AppObject, m_oQVH)) {
                    ohq.ShowDialog(this);

                    // DialogResult is read after ShowDialog returns, so OK means the user picked
                    // an entry in the queue.
                    if (ohq.DialogResult == System.Windows.Forms.DialogResult.OK) {
                        // SelectedQuote is copied before Dispose, because the quote is opened only
                        // after the form has been released.
                        Guid quoteId = ohq.SelectedQuote; //Don't attempt to dispose if selected quote is being opened
                        ohq.Dispose();
                        // An OK result with an empty ID opens nothing.
                        if (quoteId != Guid.Empty) {
                            LaunchQuote(quoteId);
                        }
                    }
                    else {
                        ohq.Dispose();
                    }
                }//using
            }
            else {
                // With quotes open, the message is the resource text followed by the configured
                // queue name and a period.
                ZALDETIABox.Show(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeOpening + AppObject.AppConfig.OrderHoldQueueName + ".",
                    AppObject.AppConfig.OrderHoldQueueName);
            }//if
        }//menuItemOrderHoldQueue_Click

        /********************************************************************************
        /// <summary>Opens the given quote, or selects it if it is already open.</summary>
        ********************************************************************************/
        public bool LaunchQuote(clsQuotation quote) {
            // Delegates to the Guid overload, so quote must not be null.
            return LaunchQuote(quote.QuotationID);
        }//LaunchQuote

        /********************************************************************************
        /// <summary>Opens the quote with the given ID, or selects it if it is already open.</summary>
        ********************************************************************************/
        public bool LaunchQuote(Guid QuoteID) {
            // An already open quote is only brought forward by making it the current quote; it is
            // not reloaded.
            if (m_oCQ.ContainsKey(QuoteID)) {
                m_bOpenFromOrderHoldForm = true;
                // The open-from-order-hold flag is set before the current quote changes, so it is
                // already in place while that assignment runs.
                m_oQuoteControl.CurrentQuote = m_oCQ[QuoteID].oCurrentOpenQuote;
            }
            else {
                // For a quote that is not open, it is first added to the project control's recent
                // list, refreshed there and selected, and only then opened.
                ArrayList recentQuotes = new ArrayList();
                recentQuotes.Add(QuoteID);
                projectControl1.AddRecentQuotes(recentQuotes);
                projectControl1.UpdateQuote(QuoteID);
                projectControl1.SelectQuote(QuoteID, false);
                m_bOpenFromOrderHoldForm = true;
                // The default start tab comes from the user's application preferences; the empty
                // string and the flags are passed through to Current_OpenQuote as given.
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }
            // Always returns true; neither branch reports a failure back to the caller.
            return true;
        }//LaunchQuote

        /********************************************************************************
        /// <summary>Launches the integration log viewer.</summary>
        ********************************************************************************/
        private void menuItemIntegrationLog_Click(object sender, EventArgs e) {
            IntegrationLogViewer logViewer = new IntegrationLogViewer(Icon, AppObject);
            logViewer.ShowDialog(this);
        }//menuItemIntegrationLog_Click

        /********************************************************************************
        /// <summary>Launches the server processing log viewer.</summary>
        ********************************************************************************/
        private void menuItemServerProcessingLog_Click(object sender, EventArgs e) {
            FormViewServerProcessingLog processingLog = new FormViewServerProcessingLog(Icon, AppObject);
            processingLog.ShowDialog(this);
        }//menuItemServerProcessingLog_Click

        /********************************************************************************
        /// <summary>Launches the hash code log viewer.</summary>
        ********************************************************************************/
        private void menuItemHashCodeLog_Click(object sender, EventArgs e) {
            HashCodeLog hashCodeLog = new HashCodeLog(Icon, AppObject);
            hashCodeLog.ShowDialog(this);
        }//menuItemHashCodeLog_Click

        /********************************************************************************
        /// <summary>Launches group security management for manufacturer users.</summary>
        ********************************************************************************/
        private void menuItemGroupSecurity_Click(object sender, EventArgs e) {
            // The wait cursor covers building the group security form, which may load data.
            this.Cursor = Cursors.WaitCursor;
            // Only manufacturer users get the dialog; for any other user nothing is shown.
            if (AppObject.User.Manufacturer) {
                FormManageGroupSecurity groupSecurity = new FormManageGroupSecurity(AppObject, Icon, m_oProgrammingPoints);
                this.Cursor = Cursors.Default;
                groupSecurity.ShowDialog(this);
                // The form is disposed only when the dialog ends with OK.
                if (groupSecurity.DialogResult == System.Windows.Forms.DialogResult.OK) {
                    groupSecurity.Dispose();
                }
            }
        }//menuItemGroupSecurity_Click

        /********************************************************************************
        /// <summary>Launches batch report printing.</summary>
        ********************************************************************************/
        private void mnuItmToolsBatchPrinting_Click(object sender, EventArgs e) {
            // The executing assembly's path, this form and the programming points are handed to
            // the batch printer.
            FormBatchReportPrinting batchPrinting = new FormBatchReportPrinting(AppObject, typeof(Form1).Assembly.Location, Icon, this, m_oProgrammingPoints);
            // Quotes imported during batch printing are passed back through OnImportQuotes. The
            // subscription is not removed after the dialog closes.
            batchPrinting.ImportQuotes += new FormBatchReportPrinting.OnImportQuotesHandler(OnImportQuotes);
            batchPrinting.ShowDialog(this);
        }//mnuItmToolsBatchPrinting_Click

        /********************************************************************************
        /// <summary>Searches for a contact and edits it, using the custom search, the
        /// server contacts or the centralized contacts.</summary>
        ********************************************************************************/
        private void menuItemEditContact_Click(object sender, EventArgs e) {
            // The custom search is created lazily, once, and only when a search assembly is
            // configured; later calls reuse m_oCustomContactSearch.
            if (!string.IsNullOrEmpty(AppObject.AppConfig.CustomerSearchAssembly) && m_oCustomContactSearch == null) {
                m_oCustomContactSearch = CreateCustomSearch();
            }

            CustomContactSearchParameters searchParameters = new CustomContactSearchParameters();
            searchParameters.AppObject = AppObject;
            // Three sources are tried in order: the custom search if it reports its services
            // available, then server contacts, then centralized contacts. Each earlier one returns
            // as soon as it handles the request.
            if (m_oCustomContactSearch != null && m_oCustomContactSearch.RequestServicesAvailable(searchParameters)) {
                searchParameters.Request = RequestType.EditContact;
                m_oCustomContactSearch.DoRequest(searchParameters);
                return;
            }

            // Server contacts need both the configuration switch and the user's UseServerContacts
            // security right.
            if (AppObject.AppConfig.UseServerContacts && AppObject.User.ValidateSecurity("UseServerContacts")) {
                FormContactSearch contactSearch = new FormContactSearch(Icon, AppObject, false, true, true, true, true, true);
                contactSearch.AddNewContact += new FormContactSearch.OnAddContact(fcs_AddNewContact);
                contactSearch.EditExistingContact += new FormContactSearch.OnEditContact(fcs_EditExistingContact);
                contactSearch.ShowDialog(this);
                // The handlers are detached after the modal dialog closes, so the search form
                // holds no reference back to this window.
                contactSearch.AddNewContact -= new FormContactSearch.OnAddContact(fcs_AddNewContact);
                contactSearch.EditExistingContact -= new FormContactSearch.OnEditContact(fcs_EditExistingContact);
                return;
            }

            // The centralized search form is created through the factory and cast to Form to show
            // it; the factory's result must be a Form.
            CentralizedContacts.ISearchForm searchForm = CentralizedContacts.CentralizedContacts.CreateCCSearchForm(AppObject, Icon);
            Form searchDialog = (Form)searchForm;
            if (searchDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK) {
                clsContacts contacts = new clsContacts(m_oProgrammingPoints) { ApplicationObject = AppObject };
                // The contact chosen in the search dialog is edited by its client ID, and the
                // contacts object is disposed right after.
                contacts.Edit(searchForm.Contact.ClientID, Icon, true, false);
                contacts.Dispose();
            }
            // The search dialog is disposed whatever the dialog result.
            searchDialog.Dispose();
        }//menuItemEditContact_Click

        /// <summary>
        /// Shows unhandled WPF exceptions in the error dialog
        /// </summary>
        private void OnUnhandledWPFException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e) {
            try {
                // Marking the exception handled before showing the dialog stops the WPF dispatcher
                // from propagating it further.
                e.Handled = true;
                ErrorHandler errorHandler = new ErrorHandler(e.Exception);
                errorHandler.ShowDialog(this);
            }
            catch {
            }
        }

        /// <summary>
        /// Shows unhandled thread exceptions in the error dialog
        /// </summary>
        private void OnThreadException(object sender, ThreadExceptionEventArgs e) {
            // Any failure while showing the error dialog is swallowed, so reporting an exception
            // cannot raise another one from this handler.
            try {
                ErrorHandler errorHandler = new ErrorHandler(e.Exception);
                errorHandler.ShowDialog(this);
            }
            catch {
            }
        }

        /// <summary>
        /// Opens the manufacturing summary web page, or the tracking form, for the given work order or quote number
        /// </summary>
        private void Tracking(string quoteNumber, string workOrderNumber) {

            string qs;
            // A configured web link takes priority over the tracking form, and it is used even
            // when the new application version would block that form.
            if (!String.IsNullOrWhiteSpace(AppObject.AppConfig.ManufacturingSummaryWebsiteLink)) {
                // A work order number wins over a quote number, and each is URI-escaped; for
                // example, work order "A 1" gives "?workorderNumber=A%201". When both are empty,
                // the bare link is opened. Both arguments must be non-null, since their Length is
                // read.
                qs = (workOrderNumber.Length > 0 ? "?workorderNumber=" + Uri.EscapeDataString(workOrderNumber) : (quoteNumber.Length > 0 ? "?quoteNumber=" + Uri.EscapeDataString(quoteNumber) : String.Empty));
                Process.Start(AppObject.AppConfig.ManufacturingSummaryWebsiteLink + qs);
                return;
            }

            //Trap for obsolete menus
            if (this.AppObject.NewApplicationVersion) {
                this.OptionDisabled();
                return;
            }

            // Only one tracking form is kept. If the stored form is missing or not a
            // CompleteTrackingForm, a new one is created and stored.
            Tracking.CompleteTrackingForm oTrackingForm = m_oTrackingForm as Tracking.CompleteTrackingForm;
            var newForm = oTrackingForm == null;
            if (oTrackingForm == null) {
                oTrackingForm = new Tracking.CompleteTrackingForm();
                m_oTrackingForm = oTrackingForm;
                oTrackingForm.Initialize(Icon, AppObject);
            }
            else {
                //Un-minimize
                if (oTrackingForm.WindowState == FormWindowState.Minimized) {
                    // Restores to the state the form had before it was minimized, falling back to
                    // Normal.
                    oTrackingForm.WindowState = oTrackingForm.WasMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
                    //WasMaximized handles a bug in Windows that doesn't setthe forms WindowState correctly when a form is being
                    //deactivated when it is minimized from being maximized
                }
            }

            // The type stays -1 and the number stays null when both inputs are empty, and then no
            // display is selected.
            int type = -1;
            string number = null;

            // The same precedence as the web link applies: work order first, then quote number.
            if (workOrderNumber.Length > 0) {
                type = (int)WeltaRia.Tracking.TrackingType.WorkorderNumber;
                number = workOrderNumber;
            }
            else if (quoteNumber.Length > 0) {
                type = (int)WeltaRia.Tracking.TrackingType.QuoteNumber;
                number = quoteNumber;
            }

            if (number != null) {
                oTrackingForm.SelectTrackingDisplay(type, number);
            }

            // Only a newly created form gets the closed handler and is shown, so the handler is
            // attached once per instance.
            if (newForm) {
                oTrackingForm.Focus();
                oTrackingForm.FormClosed += new FormClosedEventHandler(m_oTrackingForm_FormClosed);
                oTrackingForm.Show();
            }
            else {
                // An existing form is brought forward and keeps its other state, with only the
                // selected display changed above.
                oTrackingForm.Activate();
            }
        }//End Sub

        /// <summary>
        /// Closing the tracking form releases it, so the next Tracking call creates a fresh one.
        /// </summary>
        void m_oTrackingForm_FormClosed(object sender, FormClosedEventArgs e) {
            CloseTrackingForm();
        }

        void CloseTrackingForm() {
            if (m_oTrackingForm != null) {
                // The handler is removed before Dispose, and the field is set to null afterward,
                // so a second call does nothing.
                m_oTrackingForm.FormClosed -= new FormClosedEventHandler(m_oTrackingForm_FormClosed);
                m_oTrackingForm.Dispose();
                m_oTrackingForm = null;
            }
        }

        /// <summary>
        /// Same lifetime pattern as the tracking form, applied to the resource scheduling form.
        /// </summary>
        void m_frmResSched_FormClosed(object sender, FormClosedEventArgs e) {
            CloseResourceSchedulingForm();
        }

        /// <summary>
        /// Safe to call repeatedly: only the first call finds a form to unhook and dispose.
        /// </summary>
        void CloseResourceSchedulingForm() {
            if (m_frmResSched != null) {
                m_frmResSched.FormClosed -= new FormClosedEventHandler(m_frmResSched_FormClosed);
                m_frmResSched.Dispose();
                m_frmResSched = null;
            }
        }

        /// <summary>
        /// Setup the delegates on the MultiLevelBomViewerParameters class
        /// </summary>
        void WireMultiLevelBomViewerDelegates() {
            // The lambdas call an instance method, so each one captures this form. Every name
            // lookup therefore goes through GetBomItemNames with the matching item type.
            MultiLevelBomViewerParameters.GetAssemblyNames = brandID => GetBomItemNames(brandID, ConfiguratorBomItemTypes.Assembly);
            MultiLevelBomViewerParameters.GetAssemblyInstructionNames = brandID => GetBomItemNames(brandID, ConfiguratorBomItemTypes.AssemblyInstruction);
            MultiLevelBomViewerParameters.GetPartNames = brandID => GetBomItemNames(brandID, ConfiguratorBomItemTypes.Part);
            MultiLevelBomViewerParameters.GetPartInstructionNames = brandID => GetBomItemNames(brandID, ConfiguratorBomItemTypes.PartInstruction);
        }

        /// <summary>
        /// Tear-down any delegates on the MultiLevelBomViewerParameters class
        /// </summary>
        void UnwireMultiLevelBomViewerDelegates() {
            // Setting the static delegates to null drops the captured references to this form;
            // pair this call with the wiring call.
            MultiLevelBomViewerParameters.GetAssemblyNames = null;
            MultiLevelBomViewerParameters.GetAssemblyInstructionNames = null;
            MultiLevelBomViewerParameters.GetPartNames = null;
            MultiLevelBomViewerParameters.GetPartInstructionNames = null;
        }

        /// <summary>
        /// Creates a new CallConfigurator and calls GetBomItemNames
        /// </summary>
        /// <param name="brandID"></param>
        /// <param name="itemType"></param>
        /// <returns></returns>
        string[] GetBomItemNames(int brandID, ConfiguratorBomItemTypes itemType)
        {
            // Each call looks up the newest price configurator version anew, so the names come
            // from the latest local version at call time.
            ZALDETIA.CommonLibrary.ConfiguratorStruct newestVersion = AppObject.LocalDataAccess.GetNewestVersion(AppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.PriceConfigurator));
            // A new configurator wrapper is built on every call with null for its last two
            // arguments, so nothing is cached between lookups.
            ZALDETIA.CallOldParadigm.CallConfigurator configuratorWrapper = new ZALDETIA.CallOldParadigm.CallConfigurator(newestVersion, AppObject, m_oProgrammingPoints, null, null);
            return configuratorWrapper.GetBomItemNames(brandID, itemType); 
        }






        #region Launch Admin Executable

        /********************************************************************************
        /// <summary>Launches external admin executable if configured.</summary>
        ********************************************************************************/
        private void mnuItmToolsAdmin_Click(object sender, EventArgs e) {
            // An empty ExternalAdminExecutable makes the menu item do nothing.
            if (AppObject.AppConfig.ExternalAdminExecutable.Length > 0) {
                try {
                    // By configuration, the executable is started either with no arguments or with
                    // credentials.
                    if (AppObject.AppConfig.PassUserAndPasswordToExternalAdminExecutable == false) {
                        System.Diagnostics.Process.Start(AppObject.AppConfig.ExternalAdminExecutable);
                    }
                    else {
                        // The user name and password are passed as one argument string separated
                        // by a single space.
                        System.Diagnostics.Process.Start(AppObject.AppConfig.ExternalAdminExecutable, AppObject.User.UserName + " " + AppObject.User.Password);
                    }
                }
                catch (Exception ex) {
                    // A launch failure, such as a missing file, is reported with the exception
                    // message appended to the resource text instead of being thrown.
                    MessageBox.Show(CenterpointResources.Strings.UnableToLaunchExternalApplication + ex.Message,
                        CenterpointResources.Strings.AdminApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        #endregion Launch Admin Executable



        /********************************************************************************
        /// <returns>Returns True if all quotes are downloaded.</returns>
        /********************************************************************************/
        private bool DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage updateMode) {
            // Forwards with false as the second argument; the result is true only when every quote
            // was downloaded.
            return DownloadAllQuotesForFolderUpdate(updateMode, false);
        }//DownloadAllQuotesForFolderUpdate

    }//class Form1
}//namespace
