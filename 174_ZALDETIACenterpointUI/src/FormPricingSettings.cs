using System;
using System.Drawing;
using System.Windows.Forms;

using CenterpointUIResources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
#region help provider
using ZALDETIA.CenterpointUI;
#endregion

namespace ZALDETIA.CenterpointUI
{
    public partial class FormPricingSettings : Form
    {
        #region help provider
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion

        // Private fields
        private clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// These hold the settings in stored form: percentages as fractions (12.5% is 0.125) and
        /// amounts as entered. ValidateData overwrites them, and SaveData sends them unchanged.
        /// </summary>
        private double m_dMinPct;
        private double m_dMaxPct;
        private double m_dMinAmt;
        private double m_dMaxAmt;
        
        /// <summary>
        /// Initializes a new instance of the FormPricingSettings class
        /// </summary>
        /// <param name="icon">The application icon</param>
        /// <param name="appObject">A reference to the application object</param>
        public FormPricingSettings(Icon icon, clsApplicationObject appObject)
        {
            InitializeComponent();

            #region help provider
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            hpHelpProvider.SetShowHelp(this, true);

            #endregion


            // Store the application object
            m_oAppObject = appObject;

            // Set the form's icon
            this.Icon = icon;
        }

        /// <summary>
        /// Loads the data
        /// </summary>
        private void LoadData()
        {
            // A minimum of double.MinValue or a maximum of double.MaxValue counts as unset and
            // leaves its box blank. A blank box then fails TryParse in ValidateData, so it must be
            // filled before Accept succeeds.
            m_oAppObject.RemoteDataAccessSQL.GetSystemMarginSettings(out m_dMinPct, out m_dMaxPct, out m_dMinAmt, out m_dMaxAmt);
            // This is stored as a fraction and shown as a percentage, so 0.15 displays as 15.
            // ToString and the later TryParse both use the current culture.
            if (m_dMinPct != double.MinValue) { this.txtMinMarkupPct.Text = (m_dMinPct * 100).ToString(); }
            if (m_dMaxPct != double.MaxValue) { this.txtMaxMarkupPct.Text = (m_dMaxPct * 100).ToString(); }
            if (m_dMinAmt != double.MinValue) { this.txtMinMarkupAmt.Text = m_dMinAmt.ToString(); }
            if (m_dMaxAmt != double.MaxValue) { this.txtMaxMarkupAmt.Text = m_dMaxAmt.ToString(); }
        }

        /// <summary>
        /// Validates the data
        /// </summary>
        /// <returns>Boolean indicating whether the validation was successful</returns>
        private bool ValidateData()
        {
            // Default valid to true
            bool isValid = true;
            
            // Default the error message to an empty string
            string errorMessage = "";
            
            // Set the four private fields.
            // If any of the following fail to parse we know they did
            // not contain a number and we can set the error message
            if (!double.TryParse(this.txtMinMarkupPct.Text, out m_dMinPct)) {
                // Each failed check appends to one message, so the user sees every problem at
                // once.
                isValid = false;
                errorMessage += Strings.MinMarkupPercentageMustContainAValidNumber; 
            } else {
                m_dMinPct = m_dMinPct / 100; // Have it in decimal form
            }
            if (!double.TryParse(this.txtMaxMarkupPct.Text, out m_dMaxPct)) 
            { 
                isValid = false;
                errorMessage += Strings.MaxMarkupPercentageMustContainAValidNumber; 
            } else {
                m_dMaxPct = m_dMaxPct / 100; // Have it in decimal form
            }
            // Here isValid is false only if a percentage failed to parse, so this compares two
            // parsed values.
            if (isValid && m_dMinPct > m_dMaxPct) {
                isValid = false;
                errorMessage += Strings.MinMarkupPercentageMustBeLessThanOrEqualToMaxMarkupPercentage;  
            }
            if (!double.TryParse(this.txtMinMarkupAmt.Text, out m_dMinAmt)) 
            {
                isValid = false;
                errorMessage += Strings.MinMarkupAmountMustContainAValidNumber;
            }
            if (!double.TryParse(this.txtMaxMarkupAmt.Text, out m_dMaxAmt)) 
            {
                isValid = false;
                errorMessage += Strings.MaxMarkupAmountMustContainAValidNumber;
            }
            if (isValid)
            {
                // This is also skipped when the percentage order check failed, so those two range
                // errors never appear together.
                if (m_dMinAmt > m_dMaxAmt) 
                {
                    isValid = false;
                    errorMessage += Strings.MinMarkupAmountMustBeLessThanOrEqualToMaxAmount;
                }
            }

            if (!isValid)
            {
                errorMessage += Strings.PleaseCorrectTheseErrorsBeforeContinuing;
                ZALDETIABox.Show(errorMessage, Strings.ValidationError);
            }
            
            return isValid;
        }

        /// <summary>
        /// Saves the data
        /// </summary>
        private void SaveData()
        {
            // This sends the fields as ValidateData left them, so it must only follow a successful
            // ValidateData.
            m_oAppObject.RemoteDataAccessSQL.SaveSystemMarginSettings(m_dMinPct, m_dMaxPct, m_dMinAmt, m_dMaxAmt);
        }

        #region Event Handlers

        private void FormPricingSettings_Load(object sender, EventArgs e)
        {
            LoadData();
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (ValidateData())
            {
                SaveData();
                // btnAccept has no designer DialogResult, so setting OK here is what closes the
                // modal dialog. None keeps it open with the entries intact.
                this.DialogResult = DialogResult.OK;
            } 
            else
            {
                this.DialogResult = DialogResult.None;
            }
        }

        #endregion
    }
}
