/*
 * Shows the version filtering rules in a dialog window: the constructor runs the designer setup,
 * then builds a CtrlCatalogVersionFilteringRules from the caller's application object and icon,
 * docks it over the whole form, and attaches help that opens a fixed topic in the help file.
 */
namespace ZALDETIA.AdministrativeUI
{
    #region Using Directives

    using System.Drawing;
    using System.Windows.Forms;

    using ZALDETIA.ApplicationObject;

    #endregion Using Directives

    public partial class FormCatalogVersionFilteringRules : Form
    {
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// The help file name
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// The help topic required when accessing the help system for Filtering 
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="FormCatalogVersionFilteringRules" /> class.
        /// </summary>
        /// <param name="appObject">The app object.</param>
        /// <param name="Icon">The icon.</param>
        public FormCatalogVersionFilteringRules(clsApplicationObject appObject, Icon Icon)
        {
            // This runs first so the form's resources and layout exist before the rules control is
            // added to its Controls collection.
            this.InitializeComponent();

            this.ctrlCatalogVersionFilteringRules = new CtrlCatalogVersionFilteringRules(appObject, Icon);
            this.ctrlCatalogVersionFilteringRules.Location = new Point(0, 0);
            this.ctrlCatalogVersionFilteringRules.Name = "ctrlCatalogVersionFilteringRules";
            // Docking to Fill, set next, makes the control take the form's whole client area, so
            // this size only holds until layout runs.
            this.ctrlCatalogVersionFilteringRules.Size = new Size(1023, 607);
            this.ctrlCatalogVersionFilteringRules.TabIndex = 0;
            this.ctrlCatalogVersionFilteringRules.Dock = DockStyle.Fill;
            this.Controls.Add(this.ctrlCatalogVersionFilteringRules);

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            // With HelpNavigator.Topic, pressing F1 or the help button opens this topic path
            // inside HELP_FILE_NAME.
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // The caller's icon is used for both this form and the hosted control.
            this.Icon = Icon;
        }

        #endregion
    }
}
