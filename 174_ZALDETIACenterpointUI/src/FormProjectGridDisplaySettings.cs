/*
 * Lets the user pick one estimate-type grid view and choose which of ten project grid columns it
 * shows. The constructor sets up help and captions, then LoadAllViews fills the combo box with
 * view objects, merges in the user's saved preferences, sorts the list and selects one view.
 * Selecting a view raises comboBoxViews_SelectedIndexChanged, which stores it in View and copies
 * its field visibility into the checkboxes through LoadView. OK writes the checkbox states back
 * into View's fields, while Restore Defaults replaces View with an unmerged copy and sets
 * UseDefaultSettings; both close the dialog with OK. The caller reads View and UseDefaultSettings
 * afterwards, and the currentView object passed in may be changed in place.
 */
using System;
using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using System.Windows.Forms.Design;

namespace ZALDETIA.CenterpointUI
{
    public partial class FormProjectGridDisplaySettings : Form
    {

        #region Private Members

        /// <summary>
        /// Created in the constructor and tied to this form so that F1 or the help button opens
        /// HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Home_Screen/Select_a_Different_View.htm";
        
        /// <summary>
        /// Supplies the user's permissions and saved preferences, the data access used to list and
        /// reload views, and the configurable system names used in captions.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// Set only while the combo box switches to sorted mode, so that index changes raised by
        /// the re-sort are not taken as a user selection.
        /// </summary>
        private bool m_bSorting = false;
        #endregion
        #region Constructors
        public FormProjectGridDisplaySettings(System.Drawing.Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.CenterpointView currentView)
        {
            // Must run first because every statement below uses the designer-created controls.
            InitializeComponent();

            // Configure the context sensitive help.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            this.Icon = icon;

            m_oAppObject = appObject;

            // The contact caption is built from the configured singular contact name plus a
            // localized "Name", rather than from the designer text.
            this.checkBoxContactName.Text = m_oAppObject.AppConfig.SystemNameContactSingular + " " + CenterpointUIResources.Strings.Name;

            // The designer captions are used as format strings, with the capitalized singular
            // quote name as argument 0.
            this.checkBoxQuoteName.Text = string.Format(this.checkBoxQuoteName.Text, appObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.checkBoxQuoteNumber.Text = string.Format(this.checkBoxQuoteNumber.Text, appObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.checkBoxQuoteStatus.Text = string.Format(this.checkBoxQuoteStatus.Text, appObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            // Runs last because selecting an item here raises SelectedIndexChanged, which sets
            // View and fills the checkboxes, and that needs the captions and m_oAppObject in
            // place.
            LoadAllViews(currentView);
        }
        #endregion

        #region Public properties

        /// <summary>
        /// Set whenever a combo box item is selected, and replaced by buttonRestoreDefaults_Click;
        /// it is the same object as the selected item, so edits made in butOK_Click change that
        /// item.
        /// </summary>
        public CenterpointView View { get; private set; }

        /// <summary>
        /// Stays false unless Restore Defaults was pressed, so the caller can tell a reset apart
        /// from an edited view.
        /// </summary>
        public bool UseDefaultSettings { get; private set; } 

        #endregion

        #region Private Methods

        /// <summary>
        /// Loads and displays all views in the combobox
        /// </summary>
        private void LoadAllViews(CenterpointView currentView)
        {
            // BeginUpdate only suspends repainting; SelectedIndexChanged still fires for the
            // selections made below.
            this.comboBoxViews.BeginUpdate();
            this.comboBoxViews.Sorted = false;
            this.comboBoxViews.Items.Clear();

            // A ViewID of -1 means the caller's view is listed and selected as it is, and no
            // separate default view is added for it.
            if (currentView.ViewID == -1)
            {
                CenterpointView savedView = null;
                // Saved settings are merged only when the user holds this permission, so other
                // users see each view's stock column settings.
                if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
                {
                    savedView = m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.GetCenterpointView(currentView.ViewID);
                }
                if (savedView != null)
                {
                    // The caller's own object receives the merged settings, so the change is
                    // visible to the caller even if the dialog is cancelled.
                    currentView.MergeSavedSettings(savedView);
                }
                this.comboBoxViews.Items.Add(currentView);
                this.comboBoxViews.SelectedItem = currentView;
            }
            else
            {
                // First add the "default" view for quotes
                var defaultView = CenterpointView.CreateDefaultView(CenterpointViewTypes.Estimate);
                // For any other current view, a freshly created default estimate view is listed
                // first and is left unselected.
                CenterpointView savedView2 = null;
                if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
                {
                    savedView2 = m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.GetCenterpointView(defaultView.ViewID);
                }
                if (savedView2 != null)
                {
                    defaultView.MergeSavedSettings(savedView2);
                }
                this.comboBoxViews.Items.Add(defaultView);
            }
            // Now iterate over other quote type views
            foreach (CenterpointViewDB viewDB in m_oAppObject.DataAccess.GetAllCenterpointViews(true))
            {

                // Views of other types from the database are skipped.
                if (viewDB.CenterpointViewType == CenterpointViewTypes.Estimate)
                {
                    var view = viewDB.ConvertToCenterpointView();
                    // For the matching ID, the caller's object is listed instead of the database
                    // copy, so it keeps its identity and any unsaved state, and SelectedItem then
                    // refers to that same instance.
                    if (view.ViewID == currentView.ViewID)
                    {
                        CenterpointView savedView = null;
                        if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
                        {
                            savedView = m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.GetCenterpointView(currentView.ViewID);
                        }
                        if (savedView != null)
                        {
                            currentView.MergeSavedSettings(savedView);
                        }
                        this.comboBoxViews.Items.Add(currentView);
                        this.comboBoxViews.SelectedItem = currentView;

                    }
                    else
                    {
                        CenterpointView savedView = null;
                        if (m_oAppObject.User.ValidateSecurity("CanChangeProjectGridDisplay"))
                        {
                            savedView = m_oAppObject.User.ApplicationPreferences.ProjectTreeGridSettings.GetCenterpointView(view.ViewID);
                        }
                        if (savedView != null)
                        {
                            view.MergeSavedSettings(savedView);
                        }
                        // Non-current views are database copies with the user's saved settings
                        // merged in.
                        this.comboBoxViews.Items.Add(view);
                    }
                }
                
            }

            // Select the default view if they haven't selected something already
            if (this.comboBoxViews.SelectedItem == null && this.comboBoxViews.Items.Count > 0)
            {
                // Reached when the current view was neither -1 nor found among the database views.
                // If the default's ID matches no listed item, the first listed item is selected.
                var defView = m_oAppObject.DataAccess.GetDefaultCenterpointView(CenterpointViewTypes.Estimate, -1);
                // Matching is done by ViewID, because the items are separately built objects and
                // not the one returned here.
                foreach (CenterpointView view in this.comboBoxViews.Items)
                {
                    if(view.ViewID == defView.ViewID)
                    {
                        this.comboBoxViews.SelectedItem = view;
                        break;
                    }
                }
                if (this.comboBoxViews.SelectedItem == null)
                {
                    // If no listed item has the default ID, the first item added is selected; this
                    // happens before sorting, so it is not necessarily the first item shown.
                    this.comboBoxViews.SelectedItem = this.comboBoxViews.Items[0];
                }
            }

            //translate quote to appropriate variable
            foreach (CenterpointView view in this.comboBoxViews.Items)
            {
                // The first match wins, so a name holding both "quote" and "Quote" has only the
                // lowercase form replaced. For example, "All quotes" becomes "All " followed by
                // the configured singular name and "s".
                if (view.Name.Contains("quote"))
                {
                    view.Name = view.Name.Replace("quote", m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
                }
                else if (view.Name.Contains("Quote"))
                {
                    view.Name = view.Name.Replace("Quote", m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                }
                else if (view.Name.ToLower().Contains("quote"))
                {
                    // Reached only for casings such as "QUOTE"; Replace is case-sensitive and
                    // looks for "Quote" here.
                    view.Name = view.Name.Replace("Quote", m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                }
            }
            // The selection is saved before sorting because re-sorting can change or lose the
            // selected index; the flag makes the handler ignore any events raised meanwhile.
            this.m_bSorting = true;
            CenterpointView uncCurView = null;
            if (this.comboBoxViews.SelectedItem != null)
                uncCurView = (CenterpointView)this.comboBoxViews.SelectedItem;
            // From here on the items are kept ordered by their displayed text, including the
            // renamed entries.
            comboBoxViews.Sorted = true;
            this.m_bSorting = false;
            // Restoring the selection with the flag cleared raises SelectedIndexChanged again, so
            // View and the checkboxes end up matching the item the user sees.
            this.comboBoxViews.SelectedItem = uncCurView;
            this.comboBoxViews.EndUpdate();
        }

        /// <summary>
        /// Needs View to be set; each checkbox is paired with the grid field of the matching name.
        /// </summary>
        private void LoadView()
        {
            
            this.ProcessCheckBox(this.checkBoxClientName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ClientName));
            this.ProcessCheckBox(this.checkBoxClientNumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ClientNumber));
            this.ProcessCheckBox(this.checkBoxContactName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ContactName));
            this.ProcessCheckBox(this.checkBoxCreationDate, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.CreationDate));
            this.ProcessCheckBox(this.checkBoxLastModified, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.LastModified));
            this.ProcessCheckBox(this.checkBoxPONumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.PONumber));
            this.ProcessCheckBox(this.checkBoxProjectName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ProjectName));
            this.ProcessCheckBox(this.checkBoxQuoteName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteName));
            this.ProcessCheckBox(this.checkBoxQuoteNumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteNumber));
            this.ProcessCheckBox(this.checkBoxQuoteStatus, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteStatus));
        }

        private void ProcessCheckBox(CheckBox checkbox, CenterPointViewFieldProjectGrid field)
        {
            checkbox.Enabled = true;
            // A field missing from the view, or one marked as a group, is shown but cannot be
            // toggled.
            if (field == null  || field.IsGroup)
            {
                checkbox.Enabled = false;
            }
            if (field != null)
            {
                // A group field still shows its real visibility, even though it is disabled.
                checkbox.Checked = field.Visible;
            }
            else
            {
                // A missing field is shown unchecked, so nothing suggests that a column exists.
                checkbox.Checked = false;
            }
        }

        private void ProcessCheckBoxSetting(CheckBox checkbox, CenterPointViewFieldProjectGrid field)
        {

            // Missing fields are skipped, so unchecking a disabled box for an absent field adds
            // nothing to the view.
            if (field != null)
            {
                // Group fields are written too, but their disabled checkboxes still hold the value
                // loaded, so the write leaves them as they were.
                field.Visible = checkbox.Checked;
            }
        }
        #endregion

        #region Form Events

        private void comboBoxViews_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Switching views reloads the checkboxes from the new view, and any unsaved checkbox
            // changes for the previous view are dropped.
            if(!m_bSorting && comboBoxViews.SelectedItem != null)
            {
                this.View = (CenterpointView)this.comboBoxViews.SelectedItem;
                LoadView();
            }
        }

        private void buttonRestoreDefaults_Click(object sender, EventArgs e)
        {
            // Both branches create a new object, so the saved-preference merge and the checkbox
            // changes are left out of the returned View.
            if (View.ViewID == -1)
            {
                this.View = CenterpointView.CreateDefaultView(CenterpointViewTypes.Estimate);
            }
            else
            {
                // Reloads the stored definition by ID; if that view cannot be found, this call
                // chain fails instead of falling back.
                this.View = m_oAppObject.DataAccess.GetCenterpointView(View.ViewID).ConvertToCenterpointView();
            }
            this.UseDefaultSettings = true;
            // Setting DialogResult on a modal form closes it, so the caller receives OK along with
            // UseDefaultSettings set to true.
            this.DialogResult = DialogResult.OK;
        }

        private void buttonSelectView_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        private void butOK_Click(object sender, EventArgs e)
        {
            // The checkbox states are written only here, into whichever view is current when OK is
            // pressed; Cancel closes the dialog without writing them.
            this.ProcessCheckBoxSetting(this.checkBoxClientName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ClientName));
            this.ProcessCheckBoxSetting(this.checkBoxClientNumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ClientNumber));
            this.ProcessCheckBoxSetting(this.checkBoxContactName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ContactName));
            this.ProcessCheckBoxSetting(this.checkBoxCreationDate, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.CreationDate));
            this.ProcessCheckBoxSetting(this.checkBoxLastModified, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.LastModified));
            this.ProcessCheckBoxSetting(this.checkBoxPONumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.PONumber));
            this.ProcessCheckBoxSetting(this.checkBoxProjectName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.ProjectName));
            this.ProcessCheckBoxSetting(this.checkBoxQuoteName, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteName));
            this.ProcessCheckBoxSetting(this.checkBoxQuoteNumber, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteNumber));
            this.ProcessCheckBoxSetting(this.checkBoxQuoteStatus, CenterPointViewFieldProjectGrid.GetField(this.View.Fields, CenterpointProjectGridFields.QuoteStatus));
            this.DialogResult = DialogResult.OK;
            
        }
        #endregion
    }
}
