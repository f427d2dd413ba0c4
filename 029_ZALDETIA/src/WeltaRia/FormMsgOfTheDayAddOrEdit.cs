/*
 * Modal dialog that fills in or edits one message-of-the-day object handed in by the caller,
 * writing the user's changes back into that same object. The constructor sets up help and, when a
 * brand filter is configured, turns on brand associations. Initialize then copies the message into
 * the controls and loads the brand and application lists through the remote data access. On OK,
 * btnOK_Click checks that enough associations are chosen and SaveData copies the controls back.
 * btnLoadFile_Click lets a .txt or .rtf file under the size limit replace the contents.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.Brands;

namespace WeltaRia
{
    public partial class FormMsgOfTheDayAddOrEdit : Form
    {
        //Members
        private bool m_bEdit;
        /// <summary>
        /// True only when an application object was given and its brand filter is not None.
        /// Initialize can turn it off again when no brands load, and both SaveData and btnOK_Click
        /// branch on it.
        /// </summary>
        private bool m_bBrandAssociations;
        private clsApplicationObject m_oAppObj;
        /// <summary>
        /// Brands offered for association; SaveData compares its count with the checked brands to
        /// tell whether every brand was chosen.
        /// </summary>
        private CPBrandList m_oAllBrands;
        /// <summary>
        /// The caller's message: Initialize reads it and SaveData overwrites its fields, and the
        /// editor form reads the same object back after the dialog closes.
        /// </summary>
        private clsMessageOfTheDay m_oMessage;
        private ApplicationsList m_lAvailableApplications;
        /// <summary>
        /// 5 MB as 5 × 1024 × 1024 bytes; ValidateFile rejects files of this size or larger.
        /// </summary>
        private const long FILE_SIZE_LIMIT = 5242880; //5 MB
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        //Constructor
        public FormMsgOfTheDayAddOrEdit(clsApplicationObject appObj, clsMessageOfTheDay message, bool edit)
        {
            // Must run first so the controls exist before Initialize fills them.
            InitializeComponent();

            // Setup context-sensitive help
            hpHelpProvider = new HelpProvider();
            // Shows the title-bar help button, which opens the fixed topic in the help file
            // through the provider configured below.
            this.HelpButton = true;            
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_bEdit = edit;
            m_oMessage = message;
            // With a null application object, brand associations stay off and both loaders below
            // return empty lists.
            if (appObj != null)
            {
                // The enum values are compared as integers; any filter other than None enables the
                // brand panel.
                m_bBrandAssociations = (int) appObj.AppConfig.BrandFilter != (int) BrandFilterType.None;
                m_oAppObj = appObj;
                if (m_oAppObj.AppConfig.ApplicationIconActual != null)
                    this.Icon = m_oAppObj.AppConfig.ApplicationIconActual;
            }
            // Runs after m_bEdit, m_oMessage and m_bBrandAssociations are set, since it branches
            // on all three.
            Initialize();
        }

        #region Private methods
        private void Initialize()
        {
            // Priority is hidden but still used: a new message gets priority 0, which selects the
            // first of the six combo entries, and SaveData writes the selected index back.
            lblPriority.Visible = false;
            cboPriority.Visible = false;
            txtDateCreated.ReadOnly = true;
            txtLastUpdated.ReadOnly = true;

            // Only new messages get a default priority and fresh timestamps; in edit mode the
            // stored dates are shown unchanged until SaveData refreshes LastUpdated.
            if (!m_bEdit)
            {
                m_oMessage.Priority = 0;
                m_oMessage.DateCreated = DateTime.Now;
                m_oMessage.LastUpdated = DateTime.Now;
            }

            if (m_bBrandAssociations)
            {
                LoadAvailableBrands(out m_oAllBrands);
                List<int> brandIDs;
                if (m_oAllBrands.Count > 0)
                {
                    brandIDs = new List<int>(m_oMessage.Brands);
                    // An empty brand list means every brand, so it is expanded to all loaded brand
                    // IDs for display; SaveData folds a fully checked list back to empty. For
                    // example, with three brands, a new message shows all three checked.
                    if (m_oMessage.Brands.Count == 0) //All items (New MOTDs) will be checked
                    {
                        //Assumes we are only pulling active brands from the database
                        foreach (CPBrand brand in m_oAllBrands)
                        {
                            if (!brandIDs.Contains(brand.BrandID))
                                brandIDs.Add(brand.BrandID); //All Brands should be a part of the association
                        }                       
                    }
                    ctrlBrandAssociations.Initialize(m_oAppObj, brandIDs, m_oAllBrands, false, false);                    
                }
                else
                {
                    //Should never reach here, but in case we do, hide the control
                    m_bBrandAssociations = false;
                    // Without brands the brand control is hidden and the application control fills
                    // the panel; clearing the flag also makes SaveData leave Brands alone and
                    // btnOK_Click require only an application.
                    ctrlBrandAssociations.Visible = false;
                    ctrlApplicationAssociations.Location = ctrlBrandAssociations.Location = new System.Drawing.Point(0, 0);
                    ctrlApplicationAssociations.Dock = DockStyle.Fill;
                }
            }
            else
            {
                // Same layout as the no-brands case: the application control takes the whole
                // panel.
                ctrlBrandAssociations.Visible = false;
                ctrlApplicationAssociations.Location = ctrlBrandAssociations.Location = new System.Drawing.Point(0, 0);
                ctrlApplicationAssociations.Dock = DockStyle.Fill;
            }

            chkAcknowledegable.Checked = m_oMessage.Acknowledgeable;
            txtDateCreated.Text = m_oMessage.DateCreated.ToString();
            txtLastUpdated.Text = m_oMessage.LastUpdated.ToString();
            cboPriority.SelectedIndex = m_oMessage.Priority;
            txtTitle.Text = m_oMessage.Title;

            // The combo lists every MessageFormat value, so SelectedItem can be set from the enum
            // here and cast straight back to it in SaveData.
            cboFormat.DataSource = Enum.GetValues(typeof(MessageFormat));
            cboFormat.SelectedItem = m_oMessage.Format;

            // Text goes through the plain Text property and RTF through the Rtf property; any
            // other format leaves the box empty.
            if (m_oMessage.Format == MessageFormat.Text)
            {
                rtxtContents.Text = m_oMessage.Contents;
            }
            else if (m_oMessage.Format == MessageFormat.RTF)
            {
                rtxtContents.Rtf = m_oMessage.Contents;
            }                        

            // The application control is initialized only when at least one application is
            // available.
            LoadAvailableApplications(out m_lAvailableApplications);
            if (m_lAvailableApplications.Count > 0)
                ctrlApplicationAssociations.Initialize(m_oAppObj, m_oMessage.MessagesToApplications, m_lAvailableApplications);
        }

        /// <summary>
        /// Returns the remote brand list, or an empty list when there is no application object,
        /// which sends Initialize into the branch that hides the brand control.
        /// </summary>
        private void LoadAvailableBrands(out CPBrandList allBrands)
        {
            if (m_oAppObj != null)
            {
                allBrands = m_oAppObj.RemoteDataAccessSQL.GetAllBrands(true);
            }
            else
            {
                allBrands = new CPBrandList();
            }
        }

        /// <summary>
        /// Loads all the applications that MOTDs can be associated to
        /// </summary>
        /// <param name="availableApplications">Outputs the available applications to associate MOTDs with</param>
        private void LoadAvailableApplications(out ApplicationsList availableApplications)
        {
            // Without an application object an empty list is returned, so Initialize skips setting
            // up the application control.
            if (m_oAppObj != null)
            {
                availableApplications = m_oAppObj.RemoteDataAccessSQL.GetApplications();
            }
            else
            {
                availableApplications = new ApplicationsList();
            }
        }

        /// <summary>
        /// Called only after btnOK_Click has validated the selections; it stamps LastUpdated with
        /// the current time on every save.
        /// </summary>
        private void SaveData()
        {
            m_oMessage.LastUpdated = DateTime.Now;
            m_oMessage.Priority = cboPriority.SelectedIndex;
            m_oMessage.Title = txtTitle.Text;            
            m_oMessage.Format = (MessageFormat) cboFormat.SelectedItem;

            // Reads the property matching the chosen format, mirroring Initialize, so RTF markup
            // survives a round trip.
            if (m_oMessage.Format == MessageFormat.Text)
            {
                m_oMessage.Contents = rtxtContents.Text;
            }
            else if (m_oMessage.Format == MessageFormat.RTF)
            {
                m_oMessage.Contents = rtxtContents.Rtf;
            }            

            if (m_bBrandAssociations)
            {
                m_oMessage.Brands = ctrlBrandAssociations.AssociatedBrands;
                // Checking every brand is stored as an empty list, the same all-brands form
                // Initialize expands. For example, 4 of 4 checked saves an empty list, while 3 of
                // 4 saves those three IDs.
                if (m_oMessage.Brands.Count > 0 && m_oMessage.Brands.Count == m_oAllBrands.Count)
                {
                    m_oMessage.Brands = new List<int>(); //I.E. Checked off all the items, set it to all brands.
                }
            }

            m_oMessage.Acknowledgeable = chkAcknowledegable.Checked;
            // The control builds the map keyed by the message's current ID; the message's own
            // dictionary is cleared and refilled, so unchecked applications disappear. For a new
            // message the editor re-keys this entry once it assigns an ID.
            Dictionary<Guid, Dictionary<Guid, string>> associatedApplications = this.ctrlApplicationAssociations.AssociatedApplications(m_oMessage.ID, this.m_lAvailableApplications);
            m_oMessage.MessagesToApplications.Clear();
            foreach (KeyValuePair<Guid, Dictionary<Guid, string>> entry in associatedApplications)
                m_oMessage.MessagesToApplications.Add(entry.Key, entry.Value);
        }

        /// <summary>
        /// Checks to see if the file selected is a valid file type and less than the file size limit
        /// </summary>
        /// <param name="FileName">Full name of the file selected</param>
        /// <param name="Format">Format to set based on the file's extension in the event validation is passed</param>
        /// <returns>Whether the file is considered valid or not</returns>
        private bool ValidateFile(string FileName, ref MessageFormat Format)
        {
            // Returns false without any message box for a null or empty name; Format is changed
            // only when the file passes.
            bool bValid = false;
            if (!String.IsNullOrEmpty(FileName))
            {
                FileInfo selectedFile = new FileInfo(FileName.Trim());
                // Strictly below the limit, so a file of exactly 5,242,880 bytes is rejected.
                // Reading Length on a missing file throws, which the caller's try block reports.
                if (selectedFile.Length < FILE_SIZE_LIMIT)
                {
                    // Extension matching ignores case, so .TXT and .Rtf are accepted too.
                    if (selectedFile.Extension.Equals(".txt", StringComparison.OrdinalIgnoreCase))
                    {
                        Format = MessageFormat.Text;
                        bValid = true;
                    }
                    else if (selectedFile.Extension.Equals(".rtf", StringComparison.OrdinalIgnoreCase))
                    {
                        Format = MessageFormat.RTF;
                        bValid = true;
                    }
                    else
                    {
                        ZALDETIABox.Show("The selected file format is invalid.  Please select a valid file (*.txt or *.rtf).", "File Validation", MessageBoxButtons.OK, SystemIcons.Error);
                    }
                }
                else
                {
                    ZALDETIABox.Show("The selected file exceeds the 5 MB size limit.  Please edit the file or select a new one.", "File Validation", MessageBoxButtons.OK, SystemIcons.Error);
                }
            }
            return bValid;
        }

        #endregion

        #region Event handlers
        /// <summary>
        /// Setting DialogResult closes the modal dialog and returns OK to the caller; when
        /// validation fails the dialog stays open and nothing is saved.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Without brand associations one selected application is enough; both branches return,
            // so the brand check below never runs.
            if (!m_bBrandAssociations)
            {
                if (ctrlApplicationAssociations.NumberOfItemsSelected > 0)
                {
                    SaveData();
                    DialogResult = DialogResult.OK;
                    return; //Please note that it only requires that there is at least ONE app selected
                }
                else
                {
                    MessageBox.Show("Please select at least one application.", "Application Validation", MessageBoxButtons.OK);
                    return; //Please note that it only requires that there is at least ONE app selected
                }
            }

            // With brands enabled, at least one checked brand and at least one application are
            // both required.
            if (ctrlBrandAssociations.AssociatedBrands.Count > 0 && ctrlApplicationAssociations.NumberOfItemsSelected > 0)
            {
                SaveData();
                DialogResult = DialogResult.OK;
            }
            else
            {
                MessageBox.Show("Please select at least one brand and an application.", "Brand and Application Validation", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Format starts as Text and ValidateFile sets it from the extension; the combo is switched
        /// before loading so SaveData later reads the matching property.
        /// </summary>
        private void btnLoadFile_Click(object sender, EventArgs e)
        {
            try
            {
                MessageFormat Format = MessageFormat.Text;
                if (openMessageFile.ShowDialog() == DialogResult.OK)
                {
                    if (ValidateFile(openMessageFile.FileName, ref Format))
                    {
                        cboFormat.SelectedItem = Format;
                        // The name is trimmed here as in ValidateFile, so the check and the load
                        // use the same path.
                        rtxtContents.LoadFile(openMessageFile.FileName.Trim(), Format == MessageFormat.Text ? RichTextBoxStreamType.PlainText : RichTextBoxStreamType.RichText);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception while validating or loading, such as a missing or unreadable file,
                // is shown in a box instead of leaving the handler.
                ZALDETIABox.Show("The following file loading error has occurred:  " + Environment.NewLine + Environment.NewLine + ex.Message, "File Loading", MessageBoxButtons.OK, SystemIcons.Error);
            }
        }
        #endregion
    }
}
