using System;
using System.Windows.Forms;
using System.IO;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace ZALDETIA.GeneralUI
{
    public partial class RunBaseCampIntegrationStatus : Form
    {
        #region Private Attributes

        private HelpProvider hpHelpProvider;

        #endregion Private Attributes

        #region Private constants

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #endregion Private constants

        #region Constructors

        /// <summary>
        /// All the work happens here; the Close button's designer-set DialogResult.OK ends the
        /// dialog.
        /// </summary>
        public RunBaseCampIntegrationStatus(System.Drawing.Icon icon, string appPath, ClientIntegrationOnDemandConfig config, IntegrationTaskReturnCode result)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = RunBaseCampIntegrationStatus.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword((Control)this, RunBaseCampIntegrationStatus.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator((Control)this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp((Control)this, true);

            Icon = icon;

            // The wrapper's ToString gives the display text for the return code, using
            // CommonLibrary's string resources.
            EnumUIWrapper<IntegrationTaskReturnCode> wrapper = new EnumUIWrapper<IntegrationTaskReturnCode>(result, CommonLibraryResources.Strings.ResourceManager);

            textBoxStatus.Text = wrapper.ToString();

            // The integration dialog deletes this log before each run, so the text shown belongs
            // to the latest run. A missing or empty log is shown as "N/A".
            textBoxMessage.Text = LoadStatusFile(Path.Combine(appPath, "BaseCampIntegrationStatus.log"));

            if (String.IsNullOrEmpty(textBoxMessage.Text))
            {
                textBoxMessage.Text = "N/A";
            }
        }

        #endregion Constructors
        #region Private methods

        private string LoadStatusFile(string fileLocation)
        {
            if (File.Exists(fileLocation))
            {
                // The whole file is shown as one text block.
                return File.ReadAllText(fileLocation);
            }

            return String.Empty;
        }

        #endregion Private methods
    }
}
