/*
 * Modal dialog that lets the user pick one template from a list supplied by the caller. After
 * construction the caller must call Initialize, which stores the application object, icon and
 * list, relabels the controls from configuration and fills the list box. Highlighting an entry
 * copies its name, description and client name into the read-only boxes and records it as the
 * current choice. The filter button rebuilds the list from the full stored list. Accept refuses to
 * close until something is selected, then returns OK with SelectedTemplate set; Cancel returns
 * Cancel.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI
{
    public partial class FormSelectTemplate : Form
    {
        #region Member Variables
        /// <summary>
        /// Gives the form F1 help and a title-bar help button that open one topic of the help file
        /// named below.
        /// </summary>
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Select_a_Template_Form.htm";

        private clsApplicationObject m_oAppObject;
        private Icon m_iIcon;
        /// <summary>
        /// Full list passed to Initialize; filtering reads from it but never changes it, so each
        /// filter starts again from every template.
        /// </summary>
        private List<clsTemplate> m_oTemplateList;
        /// <summary>
        /// Set whenever a list entry is highlighted and again on Accept; Cancel does not reset it,
        /// so after Cancel it can still hold the last highlighted template.
        /// </summary>
        private clsTemplate m_oSelectedTemplate;

        #endregion

        #region Constructors
        /// <summary>
        /// Only builds the controls and the help wiring; the list stays empty until Initialize is
        /// called.
        /// </summary>
        public FormSelectTemplate()
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true; // show the help button on the form title
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = null;
            m_iIcon = null;
            m_oTemplateList = null;
            m_oSelectedTemplate = null;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Meaningful to the caller after the dialog has returned DialogResult.OK.
        /// </summary>
        public clsTemplate SelectedTemplate
        {
            get { return m_oSelectedTemplate; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Must be called before the form is shown. A null icon keeps the form's own icon, and a
        /// null list leaves the list box as designed, because the list loader returns early on
        /// null.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, Icon icon, List<clsTemplate> list)
        {
            m_oAppObject = appObject;
            m_iIcon = icon;
            m_oTemplateList = list;

            // set the icon
            if (m_iIcon != null)
            {
                this.Icon = m_iIcon;
            }

            LoadData();
        }
        #endregion

        #region Private Methods
        private void LoadData()
        {
            // set the captions and labels and related control values
            this.SetCaptions();

            // load all the list data
            this.LoadData(m_oTemplateList);
        }
        /// <summary>
        /// Each label is a resource format string filled with the configured singular name for
        /// templates or clients; with no application object or configuration, the designer texts
        /// stay.
        /// </summary>
        private void SetCaptions()
        {
            // set the captions and labels and related control values
            if (m_oAppObject != null && m_oAppObject.AppConfig != null)
            {
                // set the form caption
                this.Text = string.Format(GeneralUIResources.Strings.SelectTemplateWindowTitle, m_oAppObject.AppConfig.SystemNameTemplateSingular);

                // set the control labels
                this.labelAssociatedClient.Text = string.Format(GeneralUIResources.Strings.AssociatedClientLabel, m_oAppObject.AppConfig.SystemNameClientSingular);
                this.labelTemplateName.Text = string.Format(GeneralUIResources.Strings.TemplateNameLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
                this.labelTemplateDescription.Text = string.Format(GeneralUIResources.Strings.TemplateDescriptionLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
                labelTemplateNameFilter.Text = string.Format(GeneralUIResources.Strings.TemplateNameLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
                labelTemplateDescFilter.Text = string.Format(GeneralUIResources.Strings.TemplateDescriptionLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
            }
        }

        /// <summary>
        /// The client box is refreshed only when data access is available; otherwise it keeps its
        /// previous text.
        /// </summary>
        private void SetFormData()
        {
            // get the selected item
            m_oSelectedTemplate = (clsTemplate)this.listBoxTemplates.SelectedItem;

            if (m_oSelectedTemplate != null)
            {
                this.textBoxTemplateName.Text = m_oSelectedTemplate.Name;
                this.textBoxTemplateDescription.Text = m_oSelectedTemplate.Description;

                if (m_oAppObject != null && m_oAppObject.DataAccess != null)
                {
                    this.textBoxAssociatedClient.Text = m_oAppObject.DataAccess.GetClientName(m_oSelectedTemplate.ClientID);
                }
            }
            else
            {
                this.ClearFormData();
            }
        }

        private void ClearFormData()
        {
            this.textBoxTemplateName.Text = String.Empty;
            this.textBoxTemplateDescription.Text = String.Empty;
            this.textBoxAssociatedClient.Text = String.Empty;
        }

        /// <summary>
        /// Replaces the list box contents and tries to re-highlight the entry that was selected
        /// before the reload. Matching uses Equals, so it depends on how clsTemplate defines
        /// equality; if the old entry is not in the new list, nothing stays selected.
        /// </summary>
        private void LoadData(List<clsTemplate> templates)
        {
            if (templates == null)
            {
                return;
            }

            // store and clear the selection
            object oldSelection = this.listBoxTemplates.SelectedItem;

            // load the list and select the last selected id
            this.listBoxTemplates.BeginUpdate();
            this.listBoxTemplates.Items.Clear();
            this.listBoxTemplates.Items.AddRange(templates.ToArray());
            this.listBoxTemplates.EndUpdate();
            // Clears the selection first so that only the loop below can restore one.
            this.listBoxTemplates.SelectedItem = null;

            if (oldSelection != null)
            {
                // find the previously selected item and try to select it again.
                foreach (var item in this.listBoxTemplates.Items)
                {
                    if (item.Equals(oldSelection))
                    {
                        this.listBoxTemplates.SelectedItem = item;
                        break;
                    }
                }
            }
        }

        #endregion

        #region Event Handlers
        /// <summary>
        /// Keeps the detail boxes in step with the highlighted entry and blanks them when the
        /// selection is cleared.
        /// </summary>
        private void listBoxTemplates_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.listBoxTemplates.SelectedItem != null)
            {
                this.SetFormData();
            }
            else
            {
                this.ClearFormData();
            }
        }

        /// <summary>
        /// Blocks closing without a choice. The message uses the configured template name when
        /// configuration is available, and a fixed message otherwise.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (this.listBoxTemplates.SelectedItem == null)
            {
                if (m_oAppObject != null && m_oAppObject.AppConfig != null)
                {
                    // generate some generic validation for a template
                    String szSingularTemplate = m_oAppObject.AppConfig.SystemNameTemplateSingular;
                    String szArticle = "a ";

                    // check the name first, it shouldn't be blank, if it is, use a generic name
                    if (szSingularTemplate.Trim() == "")
                    {
                        szSingularTemplate = "Template";
                        szArticle = "a ";
                    }
                    else
                    {
                        // check the first character of the system name, if it's a vowel, adjust
                        // the article to 'an' instead of 'a'
                        if (szSingularTemplate[0] == 'a' ||
                            szSingularTemplate[0] == 'e' ||
                            szSingularTemplate[0] == 'i' ||
                            szSingularTemplate[0] == 'o' ||
                            szSingularTemplate[0] == 'u' ||
                            szSingularTemplate[0] == 'A' ||
                            szSingularTemplate[0] == 'E' ||
                            szSingularTemplate[0] == 'I' ||
                            szSingularTemplate[0] == 'O' ||
                            szSingularTemplate[0] == 'U')
                        {
                            szArticle = "an ";
                        }
                    }

                    ZALDETIABox.Show(GeneralUIResources.Strings.YouMustChoose +
                        szArticle + " " + szSingularTemplate + GeneralUIResources.Strings.BeforeClickingTheAcceptButton,
                        GeneralUIResources.Strings.Validation);
                }
                else
                {
                    ZALDETIABox.Show(GeneralUIResources.Strings.YouMustChooseATemplateBeforeClickingTheAcceptButton,
                        GeneralUIResources.Strings.Validation);
                }
                return;
            }

            // get the selected item
            m_oSelectedTemplate = (clsTemplate)this.listBoxTemplates.SelectedItem;

            // set the dialog result
            this.DialogResult = DialogResult.OK;

            // close this form
            this.Close();
        }

        /// <summary>
        /// Combines both filters with AND, each a case-insensitive substring match on the name or
        /// the description. For example, name filter inv with a blank description filter keeps
        /// Invoice and Service Invoice. A field holding only spaces does not filter; with both
        /// fields blank the full list is shown again.
        /// </summary>
        private void buttonApplyFilter_Click(object sender, EventArgs e)
        {
            // what are we searching for?
            bool bFilterByName = textBoxNameFilter.Text.Trim().Length > 0;
            bool bFilterByDesc = textBoxDescriptionFilter.Text.Trim().Length > 0;

            List<clsTemplate> lstDisplay = m_oTemplateList ?? new List<clsTemplate>();

            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (bFilterByName)
                {
                    lstDisplay = lstDisplay.Where(X => X.Name.ToLowerInvariant().Contains(textBoxNameFilter.Text.ToLowerInvariant())).ToList();
                }

                if (bFilterByDesc)
                {
                    lstDisplay = lstDisplay.Where(X => X.Description.ToLowerInvariant().Contains(textBoxDescriptionFilter.Text.ToLowerInvariant())).ToList();
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

            // Details are blanked before reloading because the reload may drop the highlighted
            // entry.
            ClearFormData();
            LoadData(lstDisplay);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // set the dialog result
            this.DialogResult = DialogResult.Cancel;

            // close this form
            this.Close();
        }
        #endregion
    }
}
