/*
 * Collects a markup percentage and a markup amount, and appends the caller's price label to the
 * window title. Accept closes the dialog with OK only after both text boxes parse as decimals;
 * Cancel is wired in the designer to return Cancel. The parsed values are written to fields as a
 * side effect of validation and exposed through read-only properties, so callers should read them
 * only after an OK result.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;


namespace ZALDETIA.GeneralUI
{
    public partial class FormEnterMarkupFields : Form
    {

        #region Members

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Written only through the TryParse out argument in DataIsValid and holds the percentage
        /// as typed, for example 15 for 15 percent; a failed parse leaves it at 0.
        /// </summary>
        private decimal m_dMarkupPercentage;
        private decimal m_dMarkupAmount;
        #endregion

        #region Constructors
        public FormEnterMarkupFields(string priceLabel)
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Text += " " + priceLabel;
        }
        #endregion

        #region "Events"
        #region "Button events"

        /// <summary>
        /// When validation fails, DataIsValid has already shown a message, DialogResult stays unset
        /// and the form stays open for correction.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (DataIsValid())
            {   
                DialogResult = DialogResult.OK;
            }
        }


        #endregion
        #endregion

        #region Methods

        #region Properties

        /// <summary>
        /// Gets the markup percentage as a fraction.
        /// </summary>
        public decimal MarkupPercentage
        {
            get
            {
                // Entering "12.5" in the percentage box yields 0.125 here.
                return this.m_dMarkupPercentage / 100;
            }
        }

        /// <summary>
        /// USed as the markup amount.
        /// </summary>
        public decimal MarkupAmount
        {
            get
            {
                return this.m_dMarkupAmount;
            }
        }

        #endregion

        /// <summary>
        /// Empty or blank text fails TryParse. The amount is parsed only if the percentage parsed,
        /// so a click shows at most one message.
        /// </summary>
        public bool DataIsValid()
        {
            bool bResult = true;

            if (!decimal.TryParse(this.txtMarkupPercentage.Text.Trim(), out m_dMarkupPercentage))
            {
                bResult = false;
                MessageBox.Show(GeneralUIResources.Strings.ThePercentageMustBeNumeric, this.Text, MessageBoxButtons.OK);
            }

            if (bResult == true && !decimal.TryParse(this.txtMarkupAmount.Text.Trim(), out m_dMarkupAmount))
            {
                bResult = false;
                MessageBox.Show(GeneralUIResources.Strings.TheAmountMustBeNumeric, this.Text, MessageBoxButtons.OK);
            }

            return bResult;
        }

        #endregion

    }
}
