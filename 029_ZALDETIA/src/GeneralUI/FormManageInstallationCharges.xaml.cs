/*
 * Hosts the installation charges control in a WPF window. After construction the caller must call
 * Initialize, which builds the control, docks it as the filling child of dpMain and sets the
 * title. A close request from the control only sets a flag that the Loaded handler acts on.
 * Closing the window releases the control's lock and may warn the user to log off and on again.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.GeneralUI
{
    public partial class FormManageInstallationCharges : WPFWindowWrapper
    {
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Creating_Installation_Charges.htm";

        #region Members
        private clsApplicationObject m_oAppObject;
        private bool m_bUseImperialUnits;
        private bool m_bNeedCloseForm;
        private ctlInstallationChargesControl m_octlInstallCharges;
        #endregion

        #region Constructor
        public FormManageInstallationCharges()
        {
            InitializeComponent();
            base.HelpFileName = HELP_FILE_NAME;
            base.HelpFileTopic = HELP_FILE_TOPIC;
            this.Loaded += new RoutedEventHandler(FormManageInstallationCharges_Loaded);
        }
        #endregion

        #region Public Methods
        public void Initialize(clsApplicationObject appObject, Icon icon, System.Windows.Forms.Form parentForm)
        {
            m_oAppObject = appObject;
            // Any preference other than Metric counts as imperial.
            m_bUseImperialUnits = (m_oAppObject.User.ApplicationPreferences.UserType != ManufacturerMeasurementTypes.Metric);

            SetIconFromWinFormsIcon(icon);
            m_octlInstallCharges = new ctlInstallationChargesControl();

            // Needed for line item reference re-screening on save and screenshot editor
            m_octlInstallCharges.ParentForm = parentForm;

            m_octlInstallCharges.ParentWindow = this;
            // NaN is WPF's Auto size, so together with LastChildFill below the control stretches
            // over the space the dock panel leaves.
            m_octlInstallCharges.Width = double.NaN;
            m_octlInstallCharges.Height = double.NaN;
            m_octlInstallCharges.Closed += new Action(ctlInstallCharges_Closed);
            m_octlInstallCharges.Initialize(m_oAppObject, InstallationChargeControlContext.Normal, null);

            this.Title = string.Format(Strings.InstallationChargeManagement,
                m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase());
            // The read-only suffix is appended to the formatted title when the control reports
            // that the user cannot edit charges.
            if (!m_octlInstallCharges.UserCanEditCharges)
            {
                this.Title += " - " + CommonLibraryResources.Strings.ReadOnly;
            }

            dpMain.LastChildFill = true;
            dpMain.Children.Add(m_octlInstallCharges);
        }
        #endregion

        private void WPFWrapper_Closed(object sender, EventArgs e)
        {
            // The lock is released on every close, before and regardless of the warning check. The
            // warning shows only when all of these hold: data changed, the user is not a
            // manufacturer, and charges are either within the installation charge code, or within
            // the line item for a user lacking the UseClientSearchForExternalUsers security right.
            m_octlInstallCharges.RemoveLock();
            if (m_octlInstallCharges.HasDataChanged &&
                !m_oAppObject.User.Manufacturer &&
                (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.WITHIN_INSTALLATION_CHARGE_CODE ||
                (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.WITHIN_LINE_ITEM &&
                !m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"))))
            {
                MessageBox.Show(Strings.YouNeedToLogOffAndLogBackONToGetTheChanges, Strings.Warning, MessageBoxButton.OK);
            }
        }

        private void ctlInstallCharges_Closed()
        {
            // Calling Close synchronously hits a timing issue with the opening of other dialogs and causes
            // a layout or brush related exception in WPF.  This bool is now used in the Load event.
            m_bNeedCloseForm = true;
        }

        private void FormManageInstallationCharges_Loaded(object sender, RoutedEventArgs e)
        {
            // The flag is read only here, so a close request takes effect when it was raised
            // before the window finished loading.
            if (m_bNeedCloseForm)
            {
                this.Close();
            }
        }
    }
}
