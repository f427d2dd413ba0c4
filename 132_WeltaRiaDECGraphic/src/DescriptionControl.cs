/*
 * Shows one read-only description tab for each mull window group of the configured window group,
 * or a single error tab when building them fails. Initialize must run before RefreshData.
 * RefreshData regenerates the descriptions, timing each group for performance data when that is
 * enabled, and then rebuilds the tabs, keeping the selected tab where it still exists.
 */
using System;
using System.Windows.Forms;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    public partial class DescriptionControl : UserControl
    {
        private DecGraphicConfiguration m_oDECConfiguration;
        private string m_sErrorMessage;
        private ConfiguratorAppObject m_oConfigApp;

        private bool m_bForCombinedProductSelectionAndDEC;

        public DescriptionControl()
        {
            this.InitializeComponent();
        }

        public void Initialize(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp, bool forCombinedProductSelectionAndDEC)
        {
            this.m_oDECConfiguration = DECConfiguration;
            this.m_oConfigApp = oConfigApp;

            this.m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        /// <summary>
        /// Any exception from reading groups or from generating or loading descriptions is caught,
        /// and its full text from ToString, including the stack trace, is shown on the error tab.
        /// Clearing the message first means a success after an earlier failure shows the normal
        /// tabs again.
        /// </summary>
        public void RefreshData()
        {
            try
            {
                this.m_sErrorMessage = null;

                MullWindowGroupList oMGL = this.m_oDECConfiguration.WindowGroup.GetMullWindowGroups(false);

                this.GenerateDescription(oMGL);
                this.LoadDescription(oMGL);

            }
            catch (Exception ex)
            {
                this.m_sErrorMessage = ex.ToString();
                this.LoadDescription(null);
            }
        }

        private void GenerateDescription(MullWindowGroupList oMGL)
        {
            this.m_oDECConfiguration.WindowGroup.GenerateDescription();

            DateTime start;

            // Each group's start time is taken just before its descriptions are generated. A
            // record is written only when a config app is set, that app records performance data,
            // and the shared recorder exists.
            foreach (AMullWindowGroup oMWG in oMGL)
            {
                start = DateTime.Now;
                oMWG.CommonDLL.GenerateDescriptions();
                if (this.m_oConfigApp != null && this.m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                        start,
                        DateTime.Now,
                        ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.GenerateDescription,
                        true,
                        ZALDETIA.CommonLibrary.ConfiguratorTypes.eCenterpoint,
                        string.Empty,
                        this.m_oConfigApp.ConfiguratorSessionID,
                        m_bForCombinedProductSelectionAndDEC,
                        oMWG.DataAccess.CurrentBrandID);
                }
            }
        }

        private void LoadDescription(MullWindowGroupList oMGL)
        {
            if (m_sErrorMessage != null)
            {
                //Load error view
                this.tabControlDescription.TabPages.Clear();

                ViewDescriptionControl oViewDescriptionControl = new ViewDescriptionControl();
                oViewDescriptionControl.Initialize(m_sErrorMessage);

                TabPage oTP = new TabPage(Strings.DescriptionTabError);
                this.tabControlDescription.TabPages.Add(oTP);
                oTP.Controls.Add(oViewDescriptionControl);
                oViewDescriptionControl.Dock = DockStyle.Fill;
            }
            else
            {
                // Saved before the pages are removed, so that the same tab can be selected again
                // afterwards.
                int iSelectedIndex = this.tabControlDescription.SelectedIndex;

                this.tabControlDescription.TabPages.Clear();

                if (oMGL != null)
                {
                    int i = 1;

                    foreach (AMullWindowGroup oMWG in oMGL)
                    {
                        ViewDescriptionControl ctrl = new ViewDescriptionControl();
                        ctrl.Initialize(oMWG.CommonDLL.ShortDescription);

                        // Tabs are numbered from 1 with the line-item format string, one tab per
                        // group in list order.
                        TabPage tabPage = new TabPage(string.Format(WeltaRia.BusinessLogic.Resources.Strings.LineItemNumber, i.ToString()));
                        this.tabControlDescription.TabPages.Add(tabPage);
                        tabPage.Controls.Add(ctrl);
                        ctrl.Dock = DockStyle.Fill;
                        i++;
                    }

                    // The selection is restored only if that tab still exists. For example, a
                    // saved index of 2 with two groups gives TabCount 2, so the selection is left
                    // as the control sets it.
                    if (iSelectedIndex > -1 && this.tabControlDescription.TabCount > iSelectedIndex)
                    {
                        this.tabControlDescription.SelectedIndex = iSelectedIndex;
                    }
                }
            }
        }
    }
}
