/*
 * Binds one template's name, description, active flag and client name to this user control, and
 * writes edits back to the template object. An Initialize overload stores the application object
 * and template (or fetches it by ID), sets editability and fills the fields. SaveData copies the
 * fields into the template and saves it through one of three data-access paths chosen by user type
 * and network state. While fields are being filled, the m_bLoading flag suppresses change
 * notifications; later edits raise QuoteSetDirty.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI.GeneralUIResources;
using WeltaRia.WebCommon;

namespace ZALDETIA.GeneralUI
{
    public partial class ctlTemplateInfo : UserControl
    {
        clsApplicationObject m_oAppObject;
        clsTemplate m_oTemplate;
        string m_sErrorMessage;
        /// <summary>
        /// Receives a flag whose meaning the callers define; this control only ever passes false.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy);
        public event OnQuoteSetDirtyHandler QuoteSetDirty;
        /// <summary>
        /// Drives SetupControls: false makes the name and description read-only and disables the
        /// active checkbox.
        /// </summary>
        bool m_isEditable = false;
        /// <summary>
        /// True only while LoadData fills the fields, so programmatic text changes are not taken as
        /// user edits.
        /// </summary>
        bool m_bLoading;
        /// <summary>
        /// Once set, nothing in this class clears it, so QuoteSetDirty fires at most once per
        /// control instance.
        /// </summary>
        bool m_bTemplateDirty;
        clsQuotation m_oQuote;

        public ctlTemplateInfo()
        {
            InitializeComponent();
            m_oAppObject = null;
            m_oTemplate = null;
            m_sErrorMessage = "";
            m_isEditable = false;
            m_oQuote = null;
        }

        public clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;
            }
        }

        public clsTemplate Template
        {
            get
            {
                return m_oTemplate;
            }
            set
            {
                // Reloads the fields but does not call SetupControls, so read-only state stays as
                // the last Initialize left it.
                m_oTemplate = value;
                LoadData();
            }
        }

        public string ErrorMessage
        {
            get
            {
                return m_sErrorMessage;
            }
        }

        public bool IsTemplateEditable
        {
            get { return m_isEditable; }
        }

        public bool Initialize(clsApplicationObject appObject, clsTemplate template, Boolean isEditable, clsQuotation oQuote)
        {
            m_oAppObject = appObject;
            m_oTemplate = template;
            m_isEditable = isEditable;
            m_oQuote = oQuote;

            SetupControls();

            return LoadData();
        }

        /// <summary>
        /// Same as the four-argument overload except that the stored quote is left unchanged.
        /// </summary>
        public bool Initialize(clsApplicationObject appObject, clsTemplate template, Boolean isEditable)
        {
            m_oAppObject = appObject;
            m_oTemplate = template;
            m_isEditable = isEditable;

            SetupControls();

            return LoadData();
        }

        public bool Initialize(clsApplicationObject appObject, Int32 templateID, Boolean isEditable)
        {
            m_oAppObject = appObject;
            m_isEditable = isEditable;

            // On a failed fetch this returns before SetupControls, and m_oTemplate keeps its
            // previous value, because the catch never assigns it.
            if (!LoadTemplateData(templateID))
            {
                return false;
            }

            SetupControls();

            return LoadData();
        }

        /// <summary>
        /// Checks trimmed text, so whitespace-only counts as empty. With both fields blank,
        /// ErrorMessage becomes the header string followed by "\n- " plus the name message and "\n-
        /// " plus the description message, and the result is false.
        /// </summary>
        public bool ValidateData()
        {
            bool returnVal = true;
            m_sErrorMessage = "";

            if (textBoxTemplateName.Text.Trim() == "")
            {
                m_sErrorMessage += "\n- " + GeneralUIResources.Strings.EnterANameForTheTemplate;
                returnVal = false;
            }

            if (textBoxTemplateDescription.Text.Trim() == "")
            {
                m_sErrorMessage += "\n- " + GeneralUIResources.Strings.EnterADescriptionForTheTemplate;
                returnVal = false;
            }

            if (m_sErrorMessage.Length > 0)
            {
                m_sErrorMessage = GeneralUIResources.Strings.YouMustResolveTheFollowingIssueBeforeYouCanSaveThisTemplate + m_sErrorMessage;
            }

            return returnVal;
        }

        /// <summary>
        /// Returns false with a message box if there is no template. Otherwise it returns the
        /// result of SaveTemplateData, which reports the remote outcome rather than the local save.
        /// </summary>
        public bool SaveData()
        {
            bool retVal = false;
            if (!GatherData())
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.ThereWasAnErrorGatheringDataFromTheFormPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator, GeneralUIResources.Strings.GatheringData);
                return retVal;
            }

            retVal = SaveTemplateData();

            return retVal;
        }

        private bool LoadData()
        {
            m_bLoading = true;

            bool returnVal = false;

            SetCaptions();

            // Captions are still set when this check fails, but the fields keep their old text and
            // the method returns false.
            if ((m_oTemplate != null) && (m_oAppObject != null) && (m_oAppObject.DataAccess != null))
            {
                textBoxTemplateName.Text = m_oTemplate.Name;
                textBoxTemplateDescription.Text = m_oTemplate.Description;
                // The client shown is looked up from the template's ClientID through DataAccess,
                // not read from the template.
                textBoxAssociatedClient.Text = m_oAppObject.DataAccess.GetClientName(m_oTemplate.ClientID);
                checkBoxActive.Checked = m_oTemplate.Active;
                returnVal = true;
            }

            m_bLoading = false;

            return returnVal;
        }

        private void SetupControls()
        {
            // ReadOnly keeps the text selectable for copying, while the checkbox has no read-only
            // mode and is disabled instead.
            textBoxTemplateDescription.ReadOnly = !m_isEditable;
            textBoxTemplateName.ReadOnly = !m_isEditable;
            checkBoxActive.Enabled = m_isEditable;
        }

        private void SetCaptions()
        {
            if (m_oAppObject != null && m_oAppObject.AppConfig != null)
            {
                // Each label format receives the configured singular noun, so labels follow the
                // installation's own terms; without AppConfig the designer captions remain.
                labelAssociatedClient.Text = String.Format(GeneralUIResources.Strings.AssociatedClientLabel, m_oAppObject.AppConfig.SystemNameClientSingular);
                labelTemplateName.Text = String.Format(GeneralUIResources.Strings.TemplateNameLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
                labelTemplateDescription.Text = String.Format(GeneralUIResources.Strings.TemplateDescriptionLabel, m_oAppObject.AppConfig.SystemNameTemplateSingular);
            }
        }

        /// <summary>
        /// The client name is not written back; the template's ClientID is left untouched.
        /// </summary>
        private bool GatherData()
        {
            if (m_oTemplate != null)
            {
                m_oTemplate.Name = textBoxTemplateName.Text;
                m_oTemplate.Description = textBoxTemplateDescription.Text;
                m_oTemplate.Active = checkBoxActive.Checked;
            }
            else
            {
                return false;
            }

            return true;
        }

        private bool LoadTemplateData(Int32 iTemplateID)
        {
            Boolean connAvailable = true;
            // The catch covers every exception, including a null m_oAppObject or DataAccess, and
            // reports it as a load failure.
            try
            {
                m_oTemplate = m_oAppObject.DataAccess.GetTemplateByID(iTemplateID);
            }
            catch
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.ThereWasAnErrorLoadingDataPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator, GeneralUIResources.Strings.Error);
                connAvailable = false;
            }

            return connAvailable;
        }

        private bool SaveTemplateData()
        {
            Boolean connAvailable = false;
            // Manufacturer users save only through RemoteDataAccessSQL, and its result is cast to
            // bool; no local copy is written on this path.
            if (m_oAppObject.User.Manufacturer)
            {
                connAvailable = (bool)m_oAppObject.RemoteDataAccessSQL.SaveTemplate(m_oTemplate);
            }
            else
            {
                bool savePlus = false;
                if (m_oAppObject.NetworkIsAvailable)
                {
                    // Only the return code 0x4 counts as success and allows the local save. Any
                    // other code shows an error, and connAvailable still holds whatever the call
                    // set.
                    ReturnCodes ret = m_oAppObject.RemoteDataAccess.SaveTemplate(m_oTemplate, out connAvailable);
                    if (ret != (ReturnCodes)0x4)
                    {
                        ZALDETIABox.Show(GeneralUIResources.Strings.ThereWasAnErrorSavingDataPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator, GeneralUIResources.Strings.Error);
                    }
                    else
                    {
                        savePlus = true;
                    }
                }
                else
                {
                    // When offline the template is saved locally only, and connAvailable stays
                    // false, so SaveData reports false even though the local copy was written.
                    savePlus = true;
                }

                if (savePlus)
                {
                    m_oAppObject.LocalDataAccess.SaveTemplate(m_oTemplate);
                }
            }

            return connAvailable;
        }

        private void textBoxTemplateName_TextChanged(object sender, EventArgs e)
        {
            SetQuoteDirty();
        }

        private void textBoxTemplateDescription_TextChanged(object sender, EventArgs e)
        {
            SetQuoteDirty();
        }

        private void checkBoxActive_CheckedChanged(object sender, EventArgs e)
        {
            SetQuoteDirty();
        }

        /// <summary>
        /// Raises QuoteSetDirty(false) on the first edit that happens outside LoadData, then stays
        /// silent for later edits.
        /// </summary>
        private void SetQuoteDirty()
        {
            if (!m_bLoading)
            {
                if (!m_bTemplateDirty)
                {
                    if (QuoteSetDirty != null)
                    {
                        QuoteSetDirty(false);
                    }
                    m_bTemplateDirty = true;
                }
            }
        }
    }
}
