/*
 * Shows each mull of a window group as its own tab, each tab hosting a MullControlB, and keeps
 * those tabs in step with the group's mull list. Initialize has to run before Refresh or UpdateMe,
 * because UpdateOrRefresh relies on the group, display parameters, config and orientation filter
 * that it stores. If the mull IDs still match the existing tabs in order, the tabs are only
 * flagged for refresh. Otherwise all tabs are rebuilt, and the selected tab and selected property
 * are restored. Tab-control events make each MullControlB display its mull or get disposed, and
 * property and tab changes bubble out through PropertyChanged and TabChanged.
 */
#region using

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.UI;

#endregion

namespace WeltaRia.DEC
{
    /// <summary>
    /// Summary description for WindowsetMullControlA.
    /// </summary>
    public class WindowsetMullControlA : System.Windows.Forms.UserControl
    {
        private AWindowGroup oWG;
        /// <summary>
        /// Orientation filter read by GetMullsToDisplay: one entry shows only mulls of that
        /// orientation, two or more show all mulls, and an empty list shows none.
        /// </summary>
        private ArrayList alMullTypesToDisplay;

        private WeltaRia.ParadigmPlusAppConfig AppConfig;
        private NumericDisplayParameters m_oNumericDisplayParameters;

        /// <summary>
        /// Raised whenever the MullControlB inside any tab raises its own PropertyChanged.
        /// </summary>
        public event OnPropertyChangeHandler PropertyChanged;

        public delegate void OnPropertyChangeHandler();

        /// <summary>
        /// Raised with the selected tab's name and mull ID, but only while a tab is selected.
        /// </summary>
        public event OnTabChangeHandler TabChanged;

        public delegate void OnTabChangeHandler(string sText, System.Guid gID);

        private WeltaRia.UI.TabOrLabelControl tabOrLabelControl1;
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Constructor

        /// <summary>
        /// The three handlers hooked here are unhooked again in Dispose.
        /// </summary>
        public WindowsetMullControlA()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            tabOrLabelControl1.SelectedIndexChanged += new EventHandler(tabOrLabelControl1_SelectedIndexChanged);
            tabOrLabelControl1.ReleaseTabControls += new WeltaRia.UI.TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
            tabOrLabelControl1.RefreshTabControls += new WeltaRia.UI.TabOrLabelControl.RefreshTabControlsHandler(tabOrLabelControl1_RefreshTabControls);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Only stores references; no tabs are built until Refresh or UpdateMe runs. HideTabs goes
        /// to the tab control, whose other two flags are fixed to false.
        /// </summary>
        public void Initialize(WeltaRia.AWindowGroup oWG,
                                    NumericDisplayParameters NumericDisplayParameters,
                                                    ParadigmPlusAppConfig appConfig,
                                                    System.Collections.ArrayList MullTypesToDisplay, bool HideTabs)
        {
            AppConfig = appConfig;

            this.oWG = oWG;

            this.alMullTypesToDisplay = MullTypesToDisplay;

            this.m_oNumericDisplayParameters = NumericDisplayParameters;

            tabOrLabelControl1.Initialize(HideTabs, false, false);
        }

        /// <summary>
        /// Refresh and UpdateMe both run the same rebuild-or-refresh logic.
        /// </summary>
        public void Refresh()
        {
            UpdateOrRefresh();
        }

        public void UpdateMe()
        {
            UpdateOrRefresh();
        }

        #endregion

        #region Private Methods

        private void UpdateOrRefresh()
        {
            //get the mulls that we actually want to display
            //(since this class may be used to display both horizontal and 
            //vertical mulls, or just one or the other)
            MullList mulls = GetMullsToDisplay();



            // Fast path for when the tab count equals the mull count and every tab ID matches its
            // mull ID in order. For example, mulls A,B with tabs A,B only flags the tabs, so the
            // existing controls and selection are kept. Tabs B,A fall through to a full rebuild.
            if (mulls.Count == tabOrLabelControl1.TabCount)
            {

                bool bIDsMatch = true;
                //compare each tab
                TabOrLabelControl.TabInfo[] tabs = tabOrLabelControl1.Tabs;
                for (int i = 0; bIDsMatch && i < tabs.Length; i++)
                    bIDsMatch = tabs[i].ID == mulls[i].MullID;

                if (bIDsMatch)
                {
                    this.tabOrLabelControl1.AllTabsNeedRefreshing();
                    return;
                }

            }

            // The selected tab ID and selected property are read before Clear, because the old
            // tabs and their controls are gone afterwards.
            int iSelectedIndex = tabOrLabelControl1.SelectedIndex;

            Guid gSelectedTabID = Guid.Empty;
            Guid gSelectedMullPropertyID = Guid.Empty;

            if (iSelectedIndex >= 0)
            {
                TabOrLabelControl.TabInfo selectedTab = tabOrLabelControl1.SelectedTab;
                gSelectedTabID = selectedTab.ID;
                // ControlA is cast to MullControlB since that is the only control type this class
                // puts into a tab.
                if (selectedTab.ControlA != null)
                    gSelectedMullPropertyID = ((MullControlB)selectedTab.ControlA).GetSelectedPropertyID();
            }

            //container of new tab
            int iNewTabIndex = -1;

            // From here the tabs are rebuilt in the order of the mull list.
            tabOrLabelControl1.Clear();

            //for each mull
            for (int i = 0; i < mulls.Count; i++)
            {
                WeltaRia.Mull mull = mulls[i];

                // Records the position the previously selected mull now occupies in the new tab
                // order.
                if (mull.MullID == gSelectedTabID)//then this is the same tab
                {
                    iNewTabIndex = i;
                }

                MullControlB mullControl = new MullControlB();
                mullControl.Initialize(oWG, this.m_oNumericDisplayParameters, AppConfig);

                // Each tab's control carries its mull ID in Tag, and the tab itself carries the
                // same ID.
                mullControl.Tag = mull.MullID;
                mullControl.PropertyChanged += new MullControlB.OnPropertyChangeHandler(OnPropertyChanged);

                // Tabs are numbered from 1. For example, i = 0 gives the label "Mull 1" and a
                // tooltip of the orientation name followed by " Mull 1".
                string sMullNo = (i + 1).ToString();

                string sTooltip = mull.MullOrientation.ToString() + " Mull " + sMullNo;

                //create a new tab; its control displays the mull when the tab
                //is refreshed (tabOrLabelControl1_RefreshTabControls)
                TabOrLabelControl.TabInfo tab = new TabOrLabelControl.TabInfo(mullControl,
                                                                               "Mull " + sMullNo,
                                                                                sTooltip,
                                                                                 mull.MullID);

                // Only for groups on the PreMay2017 calculation version, each mull is passed
                // through MullHelper.EnsureValid(false) before its tab is added.
                if (oWG.CalculateStartYsVersion == CalculateStartYsVersions.PreMay2017)
                {
                    MullHelper helper = new MullHelper(mull, this.oWG);
                    helper.EnsureValid(false);
                }

                // Flagged so that tabOrLabelControl1_RefreshTabControls makes the new control
                // display its mull.
                tab.NeedsRefreshing = true;

                tabOrLabelControl1.AddTab(tab);

            }//end loop through mulls

            //Determine what to select - since re-adding re-arranges the order,
            //we need to determine the newly displayed version of the selected
            //tab. Then we will select it again.
            if (iNewTabIndex == -1)
            {
                //there is no equivelent tab to select.. select the one 
                //who has the same index as the previously selected tab
                if (iSelectedIndex >= 0 && iSelectedIndex < tabOrLabelControl1.TabCount)
                    tabOrLabelControl1.SelectedIndex = iSelectedIndex;
            }
            else
            {
                // A match at index 0 sets no selection here, leaving whatever selection the tab
                // control holds after the tabs were added. If no tab matched, the old index is
                // reused as long as it is still in range.
                if (iNewTabIndex > 0)
                    tabOrLabelControl1.SelectedIndex = iNewTabIndex;
            }

            // Runs only when a property was selected before the rebuild. That property is
            // re-selected in the newly selected tab, which may be a different mull when the
            // fallback index was used.
            if (gSelectedMullPropertyID != Guid.Empty)
            {
                TabOrLabelControl.TabInfo selectedTab = tabOrLabelControl1.SelectedTab;
                if (selectedTab != null)
                    if (selectedTab.ControlA != null)
                    {
                        MullControlB mullControl = (MullControlB)selectedTab.ControlA;

                        mullControl.SelectProperty(gSelectedMullPropertyID);
                    }

            }

        }//end UpdateOrRefresh


        /// <summary>
        /// Returns an empty list when there is no group, no mull list, no mulls, or an empty
        /// filter. With exactly one filter entry it filters by that orientation; otherwise it
        /// returns the group's own mull list.
        /// </summary>
        private MullList GetMullsToDisplay()
        {
            if (this.oWG == null || this.oWG.mulls == null ||
                this.oWG.mulls.Count == 0 || this.alMullTypesToDisplay.Count == 0)
                return new MullList();


            //if we want both, then just return them all
            if (this.alMullTypesToDisplay.Count == 1)
                return this.oWG.mulls.FilterByOrientation(
                                        (MullOrientations)this.alMullTypesToDisplay[0]);
            else
                return this.oWG.mulls;


        }//end GetMullsToDisplay

        /// <summary>
        /// Selects the tab whose ID equals gID and passes on the tab control's result.
        /// </summary>
        public bool SetActiveWindowItem(Guid gID)
        {
            return this.tabOrLabelControl1.SelectByID(gID);
        }

        /// <summary>
        /// SelectedIndexChanged is removed before Clear so that clearing raises no TabChanged. The
        /// release handler is still attached while Clear runs.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                tabOrLabelControl1.SelectedIndexChanged -= new EventHandler(tabOrLabelControl1_SelectedIndexChanged);
                tabOrLabelControl1.Clear();
                tabOrLabelControl1.ReleaseTabControls -= new WeltaRia.UI.TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
                tabOrLabelControl1.RefreshTabControls -= new WeltaRia.UI.TabOrLabelControl.RefreshTabControlsHandler(tabOrLabelControl1_RefreshTabControls);    
                oWG = null;

                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #endregion

        #region Component Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowsetMullControlA));
            this.tabOrLabelControl1 = new WeltaRia.UI.TabOrLabelControl();
            this.SuspendLayout();
            // 
            // tabOrLabelControl1
            // 
            resources.ApplyResources(this.tabOrLabelControl1, "tabOrLabelControl1");
            this.tabOrLabelControl1.Name = "tabOrLabelControl1";
            this.tabOrLabelControl1.SelectedIndex = -1;
            this.tabOrLabelControl1.SelectedTab = null;
            this.tabOrLabelControl1.ShowAlternateControls = false;
            // 
            // WindowsetMullControlA
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabOrLabelControl1);
            this.Name = "WindowsetMullControlA";
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Forwards a property change from any mull control to this control's subscribers, if there
        /// are any.
        /// </summary>
        private void OnPropertyChanged()
        {
            if (PropertyChanged != null)
                PropertyChanged();
        }

        #region event handlers

        /// <summary>
        /// Our handler is detached before ControlA is disposed, so the old control keeps no
        /// delegate pointing back at this control.
        /// </summary>
        private void tabOrLabelControl1_ReleaseTabControls(WeltaRia.UI.TabOrLabelControl.TabInfo tab)
        {
            if (tab.ControlA != null)
            {
                ((MullControlB)tab.ControlA).PropertyChanged -= new MullControlB.OnPropertyChangeHandler(OnPropertyChanged);
                tab.ControlA.Dispose();
            }
            if (tab.ControlB != null)
                tab.ControlB.Dispose();
        }

        /// <summary>
        /// Makes the tab's MullControlB show the mull whose ID the tab was created with.
        /// </summary>
        private void tabOrLabelControl1_RefreshTabControls(WeltaRia.UI.TabOrLabelControl.TabInfo tab)
        {
            if (tab.ControlA != null)
                ((MullControlB)tab.ControlA).DisplayMull(tab.ID);


        }

        /// <summary>
        /// A selected index of -1 means no tab is selected, so no TabChanged is raised.
        /// </summary>
        private void tabOrLabelControl1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (tabOrLabelControl1.SelectedIndex >= 0 && this.TabChanged != null)
            {
                TabOrLabelControl.TabInfo selectedTab = tabOrLabelControl1.SelectedTab;
                this.TabChanged(selectedTab.TabName, selectedTab.ID);
            }
        }

        /// <summary>
        /// Re-announces the current selection by calling the selection handler directly; the null
        /// arguments are not read.
        /// </summary>
        public void FireTabChanged()
        {
            tabOrLabelControl1_SelectedIndexChanged(null, null);
        }

        #endregion


    }//end WindowsetMullControlA class

}//end namespace
