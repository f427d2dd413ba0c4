/*
 * A WPF dialog for editing the installation charges of a single line item. The constructor hosts a
 * LineLevelInstallationsControl that is enabled from the start. The control is given the line
 * item, the quote and the result of Clone() on the item's InstallationCharges, not that collection
 * itself. OK closes the window with a true DialogResult, and the caller then calls GetSelections
 * to get the control's selections.
 */
using System.Windows;
using System.Windows.Controls;

using ZALDETIA.ApplicationObject;
using WeltaRia.CenterpointQuoteControlsResources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;



namespace WeltaRia
{
    /// <summary>
    /// Interaction logic for FormLineLevelInstallations.xaml
    /// </summary>
    public partial class FormLineLevelInstallations : WPFWindowWrapper
    {
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Line_Level_Installation_Form.htm";

        private clsApplicationObject m_oAppObject;
        private clsLineItem m_oLI;
        private clsQuotation m_oQuote;

        private LineLevelInstallationsControl m_oLineLevelInstallationsControl;

        public FormLineLevelInstallations(clsApplicationObject AppObject, System.Drawing.Icon AppIcon, clsLineItem LineItem, clsQuotation Quote)
        {
            InitializeComponent();

            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            m_oAppObject = AppObject;
            m_oLI = LineItem;
            m_oQuote = Quote;

            this.SetIconFromWinFormsIcon(AppIcon);

            m_oLineLevelInstallationsControl = new LineLevelInstallationsControl();

            m_oLineLevelInstallationsControl.Height = double.NaN;
            m_oLineLevelInstallationsControl.Width = double.NaN;
            m_oLineLevelInstallationsControl.Margin = new Thickness(5, 3, 5, 3);
            // The fifth argument is true here, while the global-changes dialog passes false along
            // with its dummy line item.
            m_oLineLevelInstallationsControl.Initialize(AppObject, m_oLI.InstallationCharges.Clone(), m_oLI, m_oQuote, true, this, false, false);

            dpMain.LastChildFill = true;

            dpMain.Children.Add(m_oLineLevelInstallationsControl);

            this.Title = string.Format(Strings.LineLevelInstallation, m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase());

            ApplyStyle();
        }

        /// <summary>
        /// Reads the hosted control's state when called, so calling it after ShowDialog returns
        /// gives the choices the user left in place.
        /// </summary>
        public LineLevelInstallationsControl.LineLevelInstallationSelections GetSelections()
        {
            return m_oLineLevelInstallationsControl.GetSelections();
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // Closes the window with ShowDialog returning true; this handler runs no validation of
            // its own.
            this.DialogResult = true;
        }

        /// <summary>
        /// Uses the same style dictionary lookup as the global-changes dialog, so the buttons of
        /// both dialogs share the BaseButton style.
        /// </summary>
        private void ApplyStyle()
        {
            var styleDictionary = InstallationChargeStyleDictionary.GetOrCreate(m_oAppObject);

            btnOK.Style = styleDictionary["BaseButton"];
            btnCancel.Style = styleDictionary["BaseButton"];
        }
    }
}
