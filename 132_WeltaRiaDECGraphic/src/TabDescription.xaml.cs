/*
 * Shows a generated description per line item in an inner tab control. Refresh asks the window
 * group for its list of mull window groups and generates descriptions for the main group, then for
 * each listed group. It then rebuilds the tabs with one line per group, taken from that group's
 * ShortDescription. Any exception during fetching or generating turns into a single error tab
 * carrying the exception text. The previously selected line tab is restored when it still exists.
 */
using System;
using System.Windows.Controls;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabDescription.xaml
    /// </summary>
    public partial class TabDescription : UserControl, IUXConfiguratorTab
    {
        #region Properties
        public AWindowGroup WindowGroup { get; set; }
        public IAppDataAccess AppDataAccess { get; set; }

        private ConfiguratorAppObject ConfigurationApplicationObject { get; set; }
        #endregion

        #region Methods
        #region IUXConfiguratorTab Members
        public void Destroy()
        {
        }

        public void Refresh()
        {
            // Staying null marks success; LoadDescription uses it to choose between the error tab
            // and the line tabs.
            String errorMessage = null;
            MullWindowGroupList generatedDescriptions = null;
            try
            {
                generatedDescriptions = this.WindowGroup.GetMullWindowGroups(false);
                //Create descriptions
                GenerateDescription(generatedDescriptions);
            }
            catch (Exception e)
            {
                errorMessage = e.ToString();
            }
            // Called outside the try, so it runs in both cases, and an exception from building the
            // tabs is not caught here.
            LoadDescription(generatedDescriptions, errorMessage);
        }

        public void SetStyles(System.Windows.ResourceDictionary Styles)
        {
            //No Styles to Set.
        }

        /// <summary>
        /// Clears any set Customer Styles.
        /// </summary>
        public void ClearStyles()
        {
            //No Styles to Clear.
        }
        #endregion
		
		public TabDescription(AWindowGroup WindowGroup, IAppDataAccess AppDataAccess, ConfiguratorAppObject ConfiguratorApplicationObject)
        {
            this.InitializeComponent();
            this.WindowGroup = WindowGroup;
            this.AppDataAccess = AppDataAccess;
            this.ConfigurationApplicationObject = ConfiguratorApplicationObject;
        }

        #region Private Methods
        /// <summary>
        /// The main window group's descriptions come first, then each group in the list generates
        /// its own through CommonDLL.
        /// </summary>
        private void GenerateDescription(MullWindowGroupList oMGL)
        {
            // First view descriptions
            this.WindowGroup.GenerateDescription();

            //Create the descriptions for compound units too.
            DateTime dtFunctionStart;
            foreach (AMullWindowGroup oWG in oMGL)
            {
                //Get descriptions
                dtFunctionStart = DateTime.Now;
                oWG.CommonDLL.GenerateDescriptions();

                //log the performance data
                if (this.ConfigurationApplicationObject != null &&
                    this.ConfigurationApplicationObject.RecordPerformanceData == true &&
                    AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                        dtFunctionStart,
                        DateTime.Now,
                        TimedInfoOperation.TabDescriptionGenerateDescriptions,
                        true,
                        ConfiguratorTypes.AV,
                        string.Empty,
                        this.ConfigurationApplicationObject.ConfiguratorSessionID,
                        true,
                        oWG.DataAccess.CurrentBrandID);
                }
            }
        }

        private void LoadDescription(MullWindowGroupList oMGL, string ErrorMessage)
        {
            //Store the selected index of the tab.
            int selectedIndex = tabDescriptionLines.SelectedIndex;

            tabDescriptionLines.Items.Clear();

            if (ErrorMessage != null)
            {
                TabItem t = new TabItem();
                t.Header = Strings.DescriptionTabError;
                t.Content = new TabDescriptionLine(ErrorMessage);
                tabDescriptionLines.Items.Add(t);
                // Returns before restoring the selection, so the error tab is shown regardless of
                // the earlier index.
                return;
            }

            if (oMGL != null)
            {
                // Numbering starts at 1: three groups produce headers formatted with "1", "2" and
                // "3".
                int i = 1;
                foreach (AMullWindowGroup oWG in oMGL)
                {
                    TabItem t = new TabItem();
                    t.Header = string.Format(BusinessLogic.Resources.Strings.LineItemNumber, i.ToString());
                    t.Content = new TabDescriptionLine(oWG.CommonDLL.ShortDescription);
                    tabDescriptionLines.Items.Add(t);
                    i++;
                }

                //Re-set the selected index of the tab.
                if ((selectedIndex > -1) && (tabDescriptionLines.Items.Count > selectedIndex))
                {
                    tabDescriptionLines.SelectedIndex = selectedIndex;
                }
            }
        }
        #endregion
        #endregion
    }
}
