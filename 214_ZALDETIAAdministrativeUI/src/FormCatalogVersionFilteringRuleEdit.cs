namespace ZALDETIA.AdministrativeUI
{
    #region

    using System;
    using System.Drawing;
    using System.Windows.Forms;

    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CommonLibrary;

    #endregion

    /// <summary>
    /// Set the filter to be used with a specific brand media version
    /// </summary>
    public partial class FormCatalogVersionFilteringRuleEdit : Form
    {
        /// <summary>
        /// The help provider is created in the constructor, not in InitializeComponent, so the
        /// designer never holds it.
        /// </summary>
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// The help file name
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// The help topic required when accessing the help system for Filtering
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// For use by the parent form to refreshing the grid in the parent form without a trip to the database
        /// </summary>
        public VersionFilterRuleForAdmin RuleForAdmin;
        /// <summary>
        /// -1 means the rule has no saved identity yet. It stays -1 when adding or copying, so the
        /// save creates a new rule instead of updating one.
        /// </summary>
        private int m_iBrandID = -1;
        private int m_iRuleID = -1;
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// This FormCatalogVersionFilteringRuleEdit is used by both PK and target version windows.
        /// </summary>
        private VersionType m_eType = VersionType.Catalog;

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="FormCatalogVersionFilteringRuleEdit" /> class.
        /// </summary>
        /// <param name="AppObject">The app object.</param>
        /// <param name="Icon">The icon.</param>
        /// <param name="BrandID">The brand ID.</param>
        /// <param name="RuleID">The rule ID.</param>
        /// <param name="ClientHierarchyID">The client hierarchy ID.</param>
        /// <param name="AllClients">if set to <c>true</c> [all clients].</param>
        /// <param name="AddAsCopy">if set to <c>true</c> [add as copy].</param>
        /// <param name="RuleType">The rule type, PKMedia or TargetVersion.</param>
        public FormCatalogVersionFilteringRuleEdit(
            clsApplicationObject AppObject,
            Icon Icon,
            int BrandID,
            int RuleID,
            int ClientHierarchyID,
            bool AllClients,
            bool AddAsCopy,
            VersionType RuleType)
        {
            this.InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.m_iBrandID = BrandID;
            this.m_oAppObject = AppObject;
            this.m_eType = RuleType;

            this.Icon = Icon;

            if (this.m_eType == VersionType.Catalog)
            {
                this.Text = AdministrativeUIresources.Strings.AddCatalogVersionFilterRule;
                this.lblTargetVersion.Text = AdministrativeUIresources.Strings.TargetPKVersion;
            }
            else
            {
                this.Text = AdministrativeUIresources.Strings.AddProductFilterVersionRule;
                this.lblTargetVersion.Text = AdministrativeUIresources.Strings.TargetVersion;
            }

            // Versions must be loaded first. LoadRuleIntoForm checks the rule's version against
            // this list to decide whether the rule is still editable.
            this.LoadVersions();
            // The hierarchy control must be initialized before LoadRuleIntoForm pushes the rule's
            // clients and groupings into it.
            this.ctrlCGHierarchy.Initialize(AppObject, AllClients, true, false, true, true, true, true);

            // If RuleID is -1, then this is being called from the Add base client.
            if (RuleID != -1)
            {
                // With no rule to load, the form keeps the Add title, leaves no version selected
                // and starts with an empty client selection.
                this.LoadRuleIntoForm(RuleID, ClientHierarchyID, AllClients, AddAsCopy);
            }

            // Force the buttons to paint correctly.  (Looks bad in Explorer View without this.)
            this.btnSave.Update();
            this.btnCancel.Update();

            this.ctrlCGHierarchy.ExpandTopLevelRows();
        }

        #endregion Construction

        #region Form events

        /// <summary>
        /// Loads the versions.
        /// </summary>
        private void LoadVersions()
        {
            var iVersionNumbers = new System.Collections.Generic.List<int>();
            if (this.m_eType == VersionType.Catalog)
            {
                // List all catalog versions that have not been archived or purged for this brand
                iVersionNumbers = this.m_oAppObject.RemoteDataAccessSQL.GetVersionsByBrand(this.m_iBrandID, this.m_eType, false);
            }
            else
            {
                // List all PK versions
                iVersionNumbers = this.m_oAppObject.RemoteDataAccessSQL.GetVersionsByBrand(this.m_iBrandID, this.m_eType);
            }

            // Items are boxed ints. The Contains and SelectedItem comparisons and the (int) cast
            // in btnSave_Click all depend on the items staying int.
            foreach (int version in iVersionNumbers)
            {
                this.cboVersion.Items.Add(version);
            }
        }

        /// <summary>
        /// Loads the rule into form.
        /// </summary>
        /// <param name="RuleID">The rule ID.</param>
        /// <param name="ClientHierarchyID">The client hierarchy ID.</param>
        /// <param name="AllClients">if set to <c>true</c> [all clients].</param>
        /// <param name="AddAsCopy">if set to <c>true</c> [add as copy].</param>
        private void LoadRuleIntoForm(int RuleID, int ClientHierarchyID, bool AllClients, bool AddAsCopy)
        {
            var BaseRule = this.m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRule(RuleID, AllClients);
            VersionFilterRule Rule = null;

            // If Edit As Copy is selected, then use the values of the current rule to
            // create a new rule, then set the RuleID to -1 so we will save it as a new rule.
            if (AddAsCopy)
            {
                // A copy carries over only the client and grouping selection. Version and dates
                // are not put into the controls, so the user must pick a version before saving.
                Rule = new VersionFilterRule(BaseRule);
                Rule.RuleID = this.m_iRuleID = -1;
            }
            else
            {
                this.m_iRuleID = RuleID;
                Rule = BaseRule;
                this.dtpStartDate.Value = Rule.StartDate;

                // This sentinel end date means the rule never ends. It shows as an unchecked end
                // picker, and btnSave_Click writes the same value back when the box is unchecked.
                if (Rule.EndDate == Rule.EndDate.MaxValueForSmallDate())
                {
                    this.dtpEndDate.Checked = false;
                }
                else
                {
                    this.dtpEndDate.Checked = true;
                    this.dtpEndDate.Value = Rule.EndDate;
                }

                this.Text = (this.m_eType == VersionType.Catalog) ? AdministrativeUIresources.Strings.EditCatalogVersionFilterRule : AdministrativeUIresources.Strings.EditProductFilterVersionRule;

                // Check to see if Brand Version exist in cboBrandVersion (not Archived or Purged)
                if (!this.cboVersion.Items.Contains(Rule.BrandVersion))
                {
                    MessageBox.Show(AdministrativeUIresources.Strings.ArchivedOrPurgedBrandVersion,
                        this.Text,
                        MessageBoxButtons.OK);
                    this.cboVersion.Items.Clear();
                    this.cboVersion.Items.Add(Rule.BrandVersion);
                    this.cboVersion.SelectedItem = Rule.BrandVersion;
                    this.cboVersion.Enabled = false;
                    this.btnSave.Visible = false;
                    this.dtpStartDate.Enabled = false;
                    this.dtpEndDate.Enabled = false;
                    this.ctrlCGHierarchy.SetControlReadOnly();
                }
                else
                {
                    this.cboVersion.SelectedItem = Rule.BrandVersion;
                }
            }

            // This runs for both edit and copy, so Rule is set on every path.
            this.ctrlCGHierarchy.LoadRuleIntoForm(ClientHierarchyID, Rule.ClientGroupingIds, Rule.ClientIds);
        }

        #endregion Form events

        #region Buttons

        /// <summary>
        /// Validate and save a new or updated version filter rule
        /// </summary>
        /// <param name="sender">Event aware form control object</param>
        /// <param name="e">Event object containing specifics about the event which occured</param>
        private void btnSave_Click(Object sender, EventArgs e)
        {
            if (this.cboVersion.SelectedItem == null)
            {
                MessageBox.Show(this,
                    this.m_eType == VersionType.Catalog ? AdministrativeUIresources.Strings.PKIsRequired : AdministrativeUIresources.Strings.TargetVersionIsRequired,
                    this.Text,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return;
            }

            // Only dates are compared, so the end must fall at least one day after the start. A
            // start and end on 3 March is rejected; ending on 4 March is accepted.
            if (this.dtpEndDate.Checked && this.dtpStartDate.Value.Date >= this.dtpEndDate.Value.Date)
            {
                MessageBox.Show(
                    AdministrativeUIresources.Strings.VersionFilterRuleCannotEndBeforeItStarts,
                    this.Text,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return;
            }

            this.Cursor = Cursors.WaitCursor;

            var Rule = new VersionFilterRule
                {
                    RuleID = this.m_iRuleID,
                    BrandVersion = (int) this.cboVersion.SelectedItem,
                    RuleType = this.m_eType,
                    StartDate = this.dtpStartDate.Value.Date
                };

            // The end is moved to the last minute of the chosen day, so that day is fully covered.
            // 4 March becomes 4 March 23:59:00.
            var dFinalEndDate = new DateTime(this.dtpEndDate.Value.Year, this.dtpEndDate.Value.Month, this.dtpEndDate.Value.Day, 23, 59, 0);
            if (!this.dtpEndDate.Checked)
            {
                // This is the same open-ended sentinel that LoadRuleIntoForm reads back as "no end
                // date".
                Rule.EndDate = Rule.EndDate.MaxValueForSmallDate();
            }
            else
            {
                Rule.EndDate = dFinalEndDate;
            }

            var lClientIds = new System.Collections.Generic.List<Guid>();
            var lClientGroupingIds = new System.Collections.Generic.List<Guid>();
            var sConditionDescription = string.Empty;

            // The control fills both id lists and the description. An empty description is taken
            // as nothing selected.
            this.ctrlCGHierarchy.Save(ref lClientGroupingIds, ref lClientIds, ref sConditionDescription);

            Rule.ClientIds = lClientIds;
            Rule.ClientGroupingIds = lClientGroupingIds;

            // When nothing is selected, nothing is saved and DialogResult is not set, so the
            // dialog stays open for correction.
            if (sConditionDescription != string.Empty)
            {
                // Set Rule for Admin
                this.RuleForAdmin = new VersionFilterRuleForAdmin
                    {
                        AllClients = this.ctrlCGHierarchy.ApplyToAllClientsChkBxChecked(),
                        ClientHierarchyID = ((ClientGroupingHierarchy) this.ctrlCGHierarchy.GetHierarchySelectedItem()).ID,
                        ConditionDescription = sConditionDescription,
                        BrandVersion = Rule.BrandVersion,
                        RuleType = this.m_eType,
                        StartDate = this.dtpStartDate.Value.Date
                    };
                if (!this.dtpEndDate.Checked)
                {
                    this.RuleForAdmin.EndDate = Rule.EndDate.MaxValueForSmallDate();
                }
                else
                {
                    this.RuleForAdmin.EndDate = dFinalEndDate;
                }

                // The new or existing id from the save is copied into RuleForAdmin, so the parent
                // grid can show the row without reloading. The parent should read RuleForAdmin
                // only after an OK result.
                this.RuleForAdmin.RuleID = this.m_oAppObject.RemoteDataAccessSQL.SaveBrandVersionFilterRule(
                    Rule,
                    this.RuleForAdmin,
                    this.m_iBrandID,
                    this.m_oAppObject.User.UserName);

                this.Cursor = Cursors.Default;
                // Setting DialogResult closes a dialog shown with ShowDialog and returns OK to the
                // caller.
                this.DialogResult = DialogResult.OK;
            }
            else
            {
                this.Cursor = Cursors.Default;
                MessageBox.Show(this, 
                    string.Format(AdministrativeUIresources.Strings.YouMustSelectAClientGroupingBeforeSaving, this.m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()), 
                    this.Text,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Cancel Button Clicked - Abort Process and close form
        /// </summary>
        /// <param name="sender">Event aware form control object</param>
        /// <param name="e">Event object containing specifics about the event which occured</param>
        private void btnCancel_Click(Object sender, EventArgs e) => this.Close();

        #endregion Buttons
    }
}
