/*
 * Fills a general-preferences page from the application configuration, the user's security rights
 * and the user's preference object, then writes control values back into that same preference
 * object. Initialize must run before Save or any event handler, because it sets the configuration,
 * preference, application-object and retry fields that all of them read. Each settings row is
 * shown, hidden or disabled by configuration flags and rights checked in Initialize, and Save
 * reads only the rows those checks left in play. The default invoice report is the one setting
 * written to the database right away, through stored procedures run by the retry wrapper. The
 * language lists built during Initialize are shared with the manage-languages dialog and later
 * used to rebuild the language combo.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.GeneralUI;
using ZALDETIA.GeneralUI.GeneralUIResources;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.ParadigmSqlRetry.Policy;
using System.Data;
using System.Data.SqlClient;

#endregion

namespace ZALDETIA.ApplicationPrefs
{
    internal partial class GeneralControl : UserControl
    {
        #region Member Variables

        /// <summary>
        /// Configuration, preference and application-object references stay null until Initialize
        /// assigns them.
        /// </summary>
        private clsApplicationConfiguration m_oAppConfig;
        private ApplicationPrefs m_oAppPrefs;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// The installed list starts as local localizations and gains the default and invariant
        /// cultures. The available list is filled only when LoadAvailableLanguages runs, so it
        /// stays null when the network check fails.
        /// </summary>
        private List<FENMEROCultureInfo> m_alInstalledLanguages, m_alAvailableLanguages;
        private Icon m_oAppIcon;
        /// <summary>
        /// Runs in step with comboInvoiceReport.Items: the ID at index i belongs to the report name
        /// at combo index i. Both lists are appended together, which keeps them aligned.
        /// </summary>
        private List<string> m_alInvoiceReportIDs = new List<string>();
        /// <summary>
        /// Built in Initialize from the configured SQL Server connection string and used for both
        /// invoice-report stored procedures.
        /// </summary>
        private SqlServerRetry m_Retry;

        #endregion

        #region Constructors/Destructors

        /// <summary>
        /// Builds only the designer controls; nothing is loaded until Initialize is called.
        /// </summary>
        public GeneralControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// The preference object is fetched from the user before any section reads it. The
        /// measurement section can change UserType on that object here, before Save runs.
        /// </summary>
        public void Initialize(Icon appIcon, clsApplicationObject appObject)
        {
            m_oAppIcon = appIcon;
            m_oAppObject = appObject;
            m_oAppConfig = m_oAppObject.AppConfig;
            m_oAppPrefs = m_oAppObject.User.ApplicationPreferences;
            m_Retry = new SqlServerRetry(m_oAppConfig.SQLServerConnectionString);

#region Calculate DP Ratings

            // The combo is enabled only when both the configuration flag and this right are true.
            // It shows True only when the user's preference is also true. For example, with the
            // config on, the right held and the preference off, the combo is enabled and shows
            // False.
            var validateDPRatings = appObject.User.ValidateSecurity("CalculateDPRatings");
            // Item order matters: index 0 is False and index 1 is True. Save compares the selected
            // item with Strings.True.
            comboDPRating.Items.Add(Strings.False);
            comboDPRating.Items.Add(Strings.True);
            comboDPRating.SelectedIndex = 0;
            comboDPRating.Enabled = m_oAppConfig.CalculateDPRatings && validateDPRatings;
            if (m_oAppConfig.CalculateDPRatings && validateDPRatings && m_oAppPrefs.CalculateDPRatings)
            {
                comboDPRating.SelectedIndex = 1;
            }
#endregion

#region Measurement Display

            // With no measurement types configured, only Metric is offered and the preference is
            // forced to it. With Metric configured, Metric is left out of the list and a Metric
            // preference is moved to DecimalInches. Any other value offers all four types.
            switch (m_oAppConfig.AvailableMeasurementTypes)
            {
                case AvailableMeasurementTypes.None:
                    m_oAppPrefs.UserType = ManufacturerMeasurementTypes.Metric;
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.Metric));
                    break;
                case AvailableMeasurementTypes.Metric:
                    if (m_oAppPrefs.UserType == ManufacturerMeasurementTypes.Metric)
                    {
                        m_oAppPrefs.UserType = ManufacturerMeasurementTypes.DecimalInches;
                    }
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.DecimalInches));
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.DecimalFeet));
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.FractionalInches));
                    break;
                default:
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.Metric));
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.DecimalInches));
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.DecimalFeet));
                    comboMeasurmentDisplay.Items.Add(new MeasurementTypeOption(ManufacturerMeasurementTypes.FractionalInches));
                    break;
            }

            // A value of -1 means the type is not forced; any other value only locks the combo and
            // still lets the selection below run.
            if (m_oAppConfig.ForceUserMeasurementType != -1)
            {
                comboMeasurmentDisplay.Enabled = false;
            }

            // Items are matched on their measurement type, not by reference. If the stored type is
            // not in the list, the first item is selected. For example, with Metric configured and
            // a FractionalInches preference, the third item is chosen.
            var found = false;
            foreach (MeasurementTypeOption item in comboMeasurmentDisplay.Items)
            {
                if (item.MeasurementType == m_oAppPrefs.UserType)
                {
                    comboMeasurmentDisplay.SelectedItem = item;
                    found = true;
                    break;
                }
            }
            if (!found)
            {
                comboMeasurmentDisplay.SelectedIndex = 0;
            }

            // -1 marks an unset resolution. Both dimensions must be set, or both boxes stay empty.
            if (m_oAppPrefs.ResolutionWidth != -1 && m_oAppPrefs.ResolutionHeight != -1)
            {
                textBoxResWidth.Text = m_oAppPrefs.ResolutionWidth.ToString();
                textBoxResHeight.Text = m_oAppPrefs.ResolutionHeight.ToString();
            }

#endregion

            // The stored PPI is looked up as text among the designer items. If it is missing,
            // IndexOf gives -1 and the combo has no selection, so Save's parse of the empty text
            // leaves ImagePPI unchanged.
            if (m_oAppPrefs.ImagePPI > 0)
            {
                cbImagePPI.SelectedIndex = cbImagePPI.Items.IndexOf(m_oAppPrefs.ImagePPI.ToString());
            }
            else
            {
                cbImagePPI.SelectedIndex = 0;
            }

            // Positions 0, 1 and 2 match the designer's three items. Any other enum value keeps
            // position 0. Save applies the reverse mapping.
            var saveQuoteBackgroundOptionsIndex = 0;
            var orderQuoteBackgroundOptionsIndex = 0;

            switch (m_oAppPrefs.SaveInBackgroundOption)
            {
                case QueueSaveType.SaveInBackground:
                    saveQuoteBackgroundOptionsIndex = 0;
                    break;
                case QueueSaveType.MirrorSaveInBackground:
                    saveQuoteBackgroundOptionsIndex = 1;
                    break;
                case QueueSaveType.Off:
                    saveQuoteBackgroundOptionsIndex = 2;
                    break;
            }

            switch (m_oAppPrefs.OrderInBackgroundOption)
            {
                case QueueSaveType.SaveInBackground:
                    orderQuoteBackgroundOptionsIndex = 0;
                    break;
                case QueueSaveType.MirrorSaveInBackground:
                    orderQuoteBackgroundOptionsIndex = 1;
                    break;
                case QueueSaveType.Off:
                    orderQuoteBackgroundOptionsIndex = 2;
                    break;
            }

            cboSaveQuoteBackgroundOption.SelectedIndex = saveQuoteBackgroundOptionsIndex;
            cboOrderQuoteBackgroundOption.SelectedIndex = orderQuoteBackgroundOptionsIndex;

            txtOrderIntegrationOutputPath.Text = m_oAppPrefs.OrderIntegrationExportPath;
            chkAutoRunIntegrationOnOrder.Checked = m_oAppPrefs.AutoRunOrderIntegration;

            // Manufacturers never see the background-action section. For other users, each row
            // whose flag is missing from PromptUserToSaveQuoteInThread is hidden, and its height
            // is taken off both the panel and the group box so no empty gap remains. For example,
            // with only the Order flag set, the Save row disappears and both containers shrink by
            // its height.
            if (!appObject.User.Manufacturer)
            {
                if (m_oAppConfig.PromptUserToSaveQuoteInThread == QueueSaveTypeContextFlags.None)
                {
                    pnlPerformActionInBackground.Visible = false;
                }
                else
                {
                    if (((m_oAppConfig.PromptUserToSaveQuoteInThread & QueueSaveTypeContextFlags.Save) !=
                         QueueSaveTypeContextFlags.Save))
                    {
                        pnlSaveQuoteBackgroundOption.Visible = false;
                        pnlPerformActionInBackground.Height -= pnlSaveQuoteBackgroundOption.Height;
                        grpPerformActionInBackground.Height -= pnlSaveQuoteBackgroundOption.Height;
                    }

                    if (((m_oAppConfig.PromptUserToSaveQuoteInThread & QueueSaveTypeContextFlags.Order) !=
                         QueueSaveTypeContextFlags.Order))
                    {
                        pnlOrderQuoteBackgroundOption.Visible = false;
                        pnlPerformActionInBackground.Height -= pnlOrderQuoteBackgroundOption.Height;
                        grpPerformActionInBackground.Height -= pnlOrderQuoteBackgroundOption.Height;
                    }
                }
            }
            else
            {
                pnlPerformActionInBackground.Visible = false;
            }

            // The invoice report setting is offered only to manufacturer users who hold the
            // MPInvoiceReportsByClient right in a Calnovio environment. Otherwise the row is
            // hidden, and Save skips it because the combo is not visible.
            if (appObject.User.Manufacturer &&
                m_oAppObject.User.ValidateSecurity("MPInvoiceReportsByClient") && m_oAppObject.RemoteDataAccessSQL.IsCalnovioEnvironment())
            {
                PopulateInvoiceReportCombo();
            }
            else
            {
                pnlDefaultInvoiceReport.Visible = false;
                lblDefaultInvoiceReport.Visible = false;
                comboInvoiceReport.Visible = false;
            }

            // Only visibility depends on this right; Save still writes the export path and
            // auto-run checkbox either way.
            gbxOrderIntegration.Visible = m_oAppObject.User.ValidateSecurity("OrderIntegrationExport");

            // The maximum depends on whether this is a terminal session. The stored limit is shown
            // only when it is above 0 and below that maximum; otherwise the maximum itself is
            // shown. With a maximum of 10, a stored 5 shows 5, while a stored 0 or 12 shows 10.
            lblQuoteLimit.Text = string.Format(Strings.LabelQuoteLimit,
                TerminalServer.IsTerminalSession() ? m_oAppConfig.TerminalQuoteOpenLimit : m_oAppConfig.QuoteOpenLimit);
            if (m_oAppPrefs.OpenQuoteLimit < (TerminalServer.IsTerminalSession() ? m_oAppConfig.TerminalQuoteOpenLimit : m_oAppConfig.QuoteOpenLimit) && m_oAppPrefs.OpenQuoteLimit > 0)
            {
                txtOpenQuoteLimit.Text = m_oAppPrefs.OpenQuoteLimit.ToString();
            }
            else
            {
                txtOpenQuoteLimit.Text = TerminalServer.IsTerminalSession()
                    ? m_oAppConfig.TerminalQuoteOpenLimit.ToString()
                    : m_oAppConfig.QuoteOpenLimit.ToString();
            }
            // Holding this right makes the box read-only, so the user cannot change the limit.
            txtOpenQuoteLimit.ReadOnly = appObject.User.ValidateSecurity("DisableQuoteLimitChanges");

            chkCheckForUpdates.Checked = m_oAppPrefs.CheckForUpdatesOnLogoff;

            // -1 means the project tree is not filtered; the panel is hidden and Save skips these
            // fields. Otherwise the box starts with the configured value and is replaced by a
            // positive user override.
            if (m_oAppConfig.FilterProjectTree == -1)
            {
                pnlProjectTree.Visible = false;
            }
            else
            {
                txtProjectTreeFilterOverride.Text = appObject.AppConfig.FilterProjectTree.ToString();
                if (appObject.User.ApplicationPreferences.ProjectTreeFilterOverride > 0)
                {
                    txtProjectTreeFilterOverride.Text = appObject.User.ApplicationPreferences.ProjectTreeFilterOverride.ToString();
                }

                // Items are the enum values themselves, so setting SelectedItem to the stored
                // value matches by value. Save casts the selection back to the enum.
                cboOrderProjectTree.Items.Add(ProjectTreeSortOrders.OrderByLastUpdate);
                cboOrderProjectTree.Items.Add(ProjectTreeSortOrders.OrderAlphabetically);
                cboOrderProjectTree.SelectedItem = appObject.User.ApplicationPreferences.ProjectTreeSortOrder;
            }

            InitializeLanguageDropdown();
        }

        /// <summary>
        /// Copies control values into the shared preference object. Only the default invoice report
        /// is written to the database from here.
        /// </summary>
        public void Save()
        {
            // The cast relies on Initialize always leaving an item selected, since it falls back
            // to index 0.
            m_oAppPrefs.UserType = ((MeasurementTypeOption)comboMeasurmentDisplay.SelectedItem).MeasurementType;

            int resValue = -1;
            int hValue = -1;

            // Empty or non-numeric text stores -1. If only one dimension parses, Initialize later
            // shows neither box because it needs both.
            if (int.TryParse(textBoxResWidth.Text, out resValue))
            {
                m_oAppPrefs.ResolutionWidth = resValue;
            }
            else
            {
                m_oAppPrefs.ResolutionWidth = -1;
            }

            if (int.TryParse(textBoxResHeight.Text, out hValue))
            {
                m_oAppPrefs.ResolutionHeight = hValue;
            }
            else
            {
                m_oAppPrefs.ResolutionHeight = -1;
            }

            int ppiValue;
            // If the combo text is not a whole number, the previously stored PPI is kept.
            if (int.TryParse(cbImagePPI.Text, out ppiValue))
            {
                m_oAppPrefs.ImagePPI = ppiValue;
            }

            m_oAppPrefs.CalculateDPRatings = comboDPRating.SelectedItem.Equals(Strings.True);
            if (comboInvoiceReport.Visible && comboInvoiceReport.SelectedItem != null)
            {
                SaveDefaultInvoiceReport();
            }
            // The reverse of the mapping in Initialize. Index -1 falls through to
            // SaveInBackground.
            m_oAppPrefs.SaveInBackgroundOption = cboSaveQuoteBackgroundOption.SelectedIndex == 2 ? QueueSaveType.Off :
                cboSaveQuoteBackgroundOption.SelectedIndex == 1 ? QueueSaveType.MirrorSaveInBackground : QueueSaveType.SaveInBackground;
            m_oAppPrefs.OrderInBackgroundOption = cboOrderQuoteBackgroundOption.SelectedIndex == 2 ? QueueSaveType.Off :
                cboOrderQuoteBackgroundOption.SelectedIndex == 1 ? QueueSaveType.MirrorSaveInBackground : QueueSaveType.SaveInBackground;
            // Empty text leaves the stored limit untouched. Text that int.Parse rejects, such as
            // letters or a value that overflows an int, stores the session's maximum instead.
            if (txtOpenQuoteLimit.Text != "")
            {
                try
                {
                    m_oAppPrefs.OpenQuoteLimit = int.Parse(txtOpenQuoteLimit.Text);
                }
                catch
                {
                    m_oAppPrefs.OpenQuoteLimit = TerminalServer.IsTerminalSession() ? m_oAppConfig.TerminalQuoteOpenLimit : m_oAppConfig.QuoteOpenLimit;
                }
            }

            // Uses the same rule as the quote limit: empty keeps the old override, and unparsable
            // text falls back to the configured filter value. The sort-order cast expects
            // Initialize to have selected an item.
            if (m_oAppConfig.FilterProjectTree != -1)
            {
                if (txtProjectTreeFilterOverride.Text != "")
                {
                    try
                    {
                        m_oAppPrefs.ProjectTreeFilterOverride = int.Parse(txtProjectTreeFilterOverride.Text);
                    }
                    catch
                    {
                        m_oAppPrefs.ProjectTreeFilterOverride = m_oAppConfig.FilterProjectTree;
                    }
                }

                m_oAppPrefs.ProjectTreeSortOrder = (ProjectTreeSortOrders) cboOrderProjectTree.SelectedItem;
            }

            m_oAppPrefs.CheckForUpdatesOnLogoff = chkCheckForUpdates.Checked;
            m_oAppPrefs.AutoRunOrderIntegration = chkAutoRunIntegrationOnOrder.Checked;
            m_oAppPrefs.OrderIntegrationExportPath = txtOrderIntegrationOutputPath.Text;

            // The combo is empty when the language panel is hidden, so the culture preference is
            // not touched in that case.
            if (cboLanguage.SelectedItem != null)
            {
                m_oAppPrefs.InterfaceCulture = ((LanguageOption) cboLanguage.SelectedItem).Culture;
            }
        }

        /// <summary>
        /// Runs the GetAllMPInvoiceReports procedure through the retry wrapper. Each row with a
        /// non-null name adds its name to the combo and its ReportID to the ID list. A row flagged
        /// with IsDefaultInvoiceReport equal to 1 selects the last item added; if several rows are
        /// flagged, the last one wins.
        /// </summary>
        private void PopulateInvoiceReportCombo()
        {
            m_Retry.ExecuteWithRetry(conn => {
                using (var cmd = new SqlCommand("GetAllMPInvoiceReports", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            if (reader["Name"] != DBNull.Value)
                            {
                                comboInvoiceReport.Items.Add(reader["Name"].ToString());
                                m_alInvoiceReportIDs.Add(reader["ReportID"].ToString());
                            }

                            if (reader["IsDefaultInvoiceReport"] != DBNull.Value && Convert.ToInt32(reader["IsDefaultInvoiceReport"]) == 1)
                            {
                                comboInvoiceReport.SelectedItem = comboInvoiceReport.Items[comboInvoiceReport.Items.Count - 1];
                            }
                        }
                    }
                }
            });
        }

        private void SaveDefaultInvoiceReport()
        {
            m_Retry.ExecuteWithRetry((conn, trans) => {
                using (var cmd = new SqlCommand("SetDefaultInvoiceReport", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add("@ReportID", SqlDbType.Int);
                    cmd.Parameters["@ReportID"].Value = Convert.ToInt32(m_alInvoiceReportIDs[comboInvoiceReport.SelectedIndex]);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Populates and initializes the Language Dropdown with available languages.<para/>
        /// Hides the Language dropdown if there are no languages available.
        /// </summary>
        private void InitializeLanguageDropdown()
        {
            // The fixed default culture is built here, before the installed list is filled, so it
            // can be added to that list below.
            var defaultCulture = new FENMEROCultureInfo(1033);
            // Terminal sessions count as having no network here. LoadAvailableLanguages is then
            // skipped, and the manage button stays hidden.
            bool networkAvailable = m_oAppObject.NetworkIsAvailable && !TerminalServer.IsTerminalSession();
            bool languagesAvailable = false;

            m_alInstalledLanguages = m_oAppObject.LocalDataAccess.GetLocalizations(true);

            if (networkAvailable)
            {
                LoadAvailableLanguages();
            }

            // The threshold is more than 1 because LoadAvailableLanguages always adds the default
            // culture. A count of 1 means the server supplied no usable language.
            languagesAvailable = m_alAvailableLanguages != null && m_alAvailableLanguages.Count > 1;
            btnManageLanguages.Visible = networkAvailable && languagesAvailable;

            // The panel is hidden only when nothing is installed locally and nothing can be
            // downloaded.
            if (m_alInstalledLanguages.Count == 0 && !languagesAvailable)
            {
                pnlLanguageSelect.Visible = false;
                return; //No languages available to display.
            }

            if (!m_alInstalledLanguages.Contains(defaultCulture))
            {
                m_alInstalledLanguages.Add(defaultCulture);
            }

            var invariantCulture = new FENMEROCultureInfo(CultureInfo.InvariantCulture.LCID);
            // The invariant culture is kept in the list that is passed to the manage dialog.
            // UpdateLanguageDropDown leaves it out of the combo.
            if (!m_alInstalledLanguages.ContainsID(CultureInfo.InvariantCulture.LCID))
            {
                m_alInstalledLanguages.Add(invariantCulture);
            }

            // The combo is filled in list order, so the order set by CultureInfoComparer is the
            // order the user sees.
            m_alInstalledLanguages.Sort(new CultureInfoComparer());

            UpdateLanguageDropDown();
            SetSelectedLanguage(m_oAppPrefs.InterfaceCulture);
        }

        /// <summary>
        /// Loads the list of languages available for this user and installation.
        /// </summary>
        private void LoadAvailableLanguages()
        {
            // Manufacturers read localizations through the SQL remote access path; other users use
            // the other remote access call with an out parameter.
            var defaultCulture = new FENMEROCultureInfo(1033);
            FENMEROCultureList cultureList = new FENMEROCultureList();

            if(m_oAppObject.User.Manufacturer)
            {
                cultureList = m_oAppObject.RemoteDataAccessSQL.GetLocalizations();
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetLocalizations(out cultureList);
            }

            this.m_alAvailableLanguages = new List<FENMEROCultureInfo>();
            // A culture whose FENMEROCultureInfo cannot be constructed is skipped instead of
            // stopping the load.
            foreach (FENMEROCulture culture in cultureList)
            {
                try
                {
                    this.m_alAvailableLanguages.Add(new FENMEROCultureInfo(culture.LCID, culture.IsParent, culture.ParentId));
                }
                catch
                {
                    continue;
                }
            }

            this.m_alAvailableLanguages.Add(defaultCulture);
            this.m_alAvailableLanguages.Sort(new CultureInfoComparer());
        }

        /// <summary>
        /// Rebuilds the combo from the current installed list and leaves out parent cultures and
        /// the invariant culture. BeginUpdate and EndUpdate hold off repainting during the rebuild.
        /// Because the dialog gets the same list object, a rebuild after it closes shows whatever
        /// that list then holds.
        /// </summary>
        private void UpdateLanguageDropDown()
        {
            cboLanguage.BeginUpdate();
            cboLanguage.Items.Clear();

            foreach (var cultureInfo in m_alInstalledLanguages)
            {
                if (!cultureInfo.IsParent && cultureInfo.LCID != CultureInfo.InvariantCulture.LCID)
                {
                    cboLanguage.Items.Add(new LanguageOption(cultureInfo));
                }
            }
            cboLanguage.EndUpdate();
        }

        /// <summary>
        /// Stops at the first item whose LCID matches. While scanning, an item with the invariant
        /// LCID is selected as a fallback. If neither is found, the current selection stays
        /// unchanged.
        /// </summary>
        private void SetSelectedLanguage(CultureInfo selectedLanguage)
        {
            foreach (LanguageOption culture in cboLanguage.Items)
            {
                if (culture.Culture.LCID == selectedLanguage.LCID)
                {
                    cboLanguage.SelectedItem = culture;
                    return;
                }
                if (culture.Culture.LCID == CultureInfo.InvariantCulture.LCID)
                {
                    cboLanguage.SelectedItem = culture;
                }
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Empty text is ignored so the box can be cleared while typing. A number above the
        /// session's maximum shows a message and resets the text to that maximum; for example, with
        /// a maximum of 10, typing 12 resets the box to 10.
        /// </summary>
        private void txtOpenQuoteLimit_TextChanged(object sender, EventArgs e)
        {
            if (txtOpenQuoteLimit.Text == "")
            {
                return;
            }

            int enteredLimit;
            if (int.TryParse(txtOpenQuoteLimit.Text, out enteredLimit) && enteredLimit >
                (TerminalServer.IsTerminalSession() ? m_oAppConfig.TerminalQuoteOpenLimit : m_oAppConfig.QuoteOpenLimit))
            {
                MessageBox.Show("The maximum number of quotes allowed open must be a minimum of 1, up to a maximum of " +
                                (TerminalServer.IsTerminalSession()
                                    ? m_oAppConfig.TerminalQuoteOpenLimit
                                    : m_oAppConfig.QuoteOpenLimit) + ".", "Quote Limit");
                txtOpenQuoteLimit.Text = TerminalServer.IsTerminalSession()
                    ? m_oAppConfig.TerminalQuoteOpenLimit.ToString()
                    : m_oAppConfig.QuoteOpenLimit.ToString();
            }
        }

        private void txtOpenQuoteLimit_KeyDown(object sender, KeyEventArgs e)
        {
            var val = e.KeyValue.ToString();

            if (!char.IsDigit((char)e.KeyValue) && e.KeyCode >= Keys.NumPad9 && e.KeyValue != 8 && e.KeyCode >= Keys.Right)
            {
                // SuppressKeyPress stops the KeyPress event, so the character never reaches the
                // text box.
                e.SuppressKeyPress = true;

                //handle the key to avoid other controls handling it
                e.Handled = true;
            }
        }

        /// <summary>
        /// Setting e.Cancel keeps focus in the box until the value is accepted. A failed parse
        /// leaves filterTreeAmt at 0, so the range message appears as well. With a configured
        /// filter of 50, entries of 5, 60 or abc are all refused.
        /// </summary>
        private void txtProjectTreeFilterOveride_Validating(object sender, CancelEventArgs e)
        {
            int filterTreeAmt = 0;
            if (!int.TryParse(txtProjectTreeFilterOverride.Text, out filterTreeAmt)) 
            {
                e.Cancel = true;
            }

            if (filterTreeAmt < 10 || filterTreeAmt > m_oAppConfig.FilterProjectTree) 
            {
                MessageBox.Show("The Quotes in Tree Limit must be between 10 and "+m_oAppConfig.FilterProjectTree);
                e.Cancel = true;
            }             
        }
        /// <summary>
        /// The dialog receives the live language lists. The current selection is captured before
        /// the dialog opens so it can be restored after the combo is rebuilt.
        /// Application.CurrentCulture is used when nothing is selected.
        /// </summary>
        private void btnManageLanguages_Click(object sender, EventArgs e)
        {
            var manageLanguages = new FormManageLanguages(m_oAppIcon);
            manageLanguages.Initialize(m_oAppObject, m_alAvailableLanguages, m_alInstalledLanguages);

            CultureInfo selectedCulture;
            if (cboLanguage.SelectedItem != null)
            {
                selectedCulture = ((LanguageOption)cboLanguage.SelectedItem).Culture;
            }
            else
            {
                selectedCulture = Application.CurrentCulture;
            }

            if (manageLanguages.ShowDialog(this) == DialogResult.OK)
            {
                UpdateLanguageDropDown();
                SetSelectedLanguage(selectedCulture);
            }
        }

        /// <summary>
        /// The path box changes only when the folder dialog returns OK.
        /// </summary>
        private void btnOrderIntegrationPath_Click(object sender, EventArgs e)
        {
            var directoryDlg = new FolderBrowserDialog();

            if (directoryDlg.ShowDialog(this) == DialogResult.OK)
            {
                txtOrderIntegrationOutputPath.Text = directoryDlg.SelectedPath;
            }
        }

        #endregion

        #region Support

        /// <summary>
        /// Wraps a measurement type so the combo displays localized text. Initialize matches items
        /// on MeasurementType, not on the wrapper instance.
        /// </summary>
        private class MeasurementTypeOption
        {
            public ManufacturerMeasurementTypes MeasurementType { get; set; }
            public MeasurementTypeOption(ManufacturerMeasurementTypes MeasurementType)
            {
                this.MeasurementType = MeasurementType;
            }

            /// <summary>
            /// The ComboBox displays this string. An enum value not covered by the switch displays
            /// as an empty string.
            /// </summary>
            public override string ToString()
            {
                string returnValue = string.Empty;
                switch (MeasurementType)
                {
                    case ManufacturerMeasurementTypes.Metric:
                        returnValue = Strings.Metric;
                        break;
                    case ManufacturerMeasurementTypes.DecimalInches:
                        returnValue = Strings.ImperialDecimalInches;
                        break;
                    case ManufacturerMeasurementTypes.DecimalFeet:
                        returnValue = Strings.ImperialFeetInches;
                        break;
                    case ManufacturerMeasurementTypes.FractionalInches:
                        returnValue = Strings.ImperialFractionalInches;
                        break;
                }
                return returnValue;
            }
        }
        
        /// <summary>
        /// Wrapper for cboLanguage items. Use this in the cboLanguage instead of raw CultureInfos.
        /// </summary>
        private class LanguageOption
        {
            public CultureInfo Culture { get; set; }
            public LanguageOption(CultureInfo culture)
            {
                this.Culture = culture;
            }

            /// <summary>
            /// Compares the culture by reference with CultureInfo.InvariantCulture and shows
            /// Strings.Default for that instance. Any other culture shows its NativeName.
            /// </summary>
            public override string ToString()
            {
                string returnValue = string.Empty;
                if (this.Culture == CultureInfo.InvariantCulture)
                {
                    returnValue = Strings.Default;
                }
                else
                {
                    returnValue = this.Culture.NativeName;
                }
                return returnValue;
            }
        }
        
        #endregion
    }
}
