/*
 * A WinForms user control that shows one tab per mull of a chosen windowset inside a
 * TabOrLabelControl. Each tab's MullControlB is built only when the tab control raises
 * CreateTabControl. Callers call Initialize first and then UpdateMe with a windowset ID.
 * UpdateOrRefresh then either marks the existing tabs for refresh or rebuilds them all, trying to
 * keep the selected tab and property. Child property changes are forwarded through
 * PropertyChanged, and tab selection through TabChanged.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using WeltaRia.UI;
using System.Windows.Forms;
using WeltaRia;

namespace WeltaRia.DEC
{
    public class WindowMullControlA : System.Windows.Forms.UserControl
	{
		public delegate void OnPropertyChangeHandler();
        public delegate void OnTabChangeHandler(string sText, Guid gID);

		public event OnPropertyChangeHandler PropertyChanged;
		public event OnTabChangeHandler TabChanged;

		private WeltaRia.AWindowGroup oWG;
		private WeltaRia.ParadigmPlusAppConfig AppConfig;
		/// <summary>
		/// The windowset currently shown; it is null until UpdateMe runs, and while it is null the
		/// control shows no tabs.
		/// </summary>
		private WeltaRia.AWindowset				m_oWS;
        private WeltaRia.BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters;

        private WeltaRia.UI.TabOrLabelControl tabOrLabelControl1;
		private System.ComponentModel.Container components = null;

		public WindowMullControlA()
		{
			InitializeComponent();
			this.tabOrLabelControl1.SelectedIndexChanged += new EventHandler(this.tabOrLabelControl1_SelectedIndexChanged);
			this.tabOrLabelControl1.ReleaseTabControls += new WeltaRia.UI.TabOrLabelControl.ReleaseTabControlsHandler(this.tabOrLabelControl1_ReleaseTabControls);
			this.tabOrLabelControl1.CreateTabControl += new TabOrLabelControl.CreateTabControlHandler(this.tabOrLabelControl1_CreateTabControl);
			this.tabOrLabelControl1.RefreshTabControls += new WeltaRia.UI.TabOrLabelControl.RefreshTabControlsHandler(this.tabOrLabelControl1_RefreshTabControls);
		}

		/// <summary>
		/// Stores the group, display parameters and config that the CreateTabControl handler later
		/// passes to each MullControlB. This must run before UpdateMe, which reads oWG.WindowSets.
		/// </summary>
		public void Initialize(WeltaRia.AWindowGroup oWG, WeltaRia.BusinessLogic.NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig, bool HideTabs)
		{
			this.AppConfig = appConfig;
			this.oWG = oWG;
            this.m_oNumericDisplayParameters = NumericDisplayParameters;

			this.tabOrLabelControl1.Initialize(HideTabs, false, false);
		}
		public void Refresh()
		{
			this.UpdateOrRefresh(false);
		}
		/// <summary>
		/// bSwitched compares references, so picking a different windowset forces a full rebuild
		/// even if its mull IDs happen to match the current tabs. If the lookup yields null,
		/// UpdateOrRefresh clears all tabs.
		/// </summary>
		public void UpdateMe(Guid gWSID)
		{
			AWindowset oNewWS = oWG.WindowSets[gWSID];
			bool bSwitched = m_oWS != oNewWS;
			this.m_oWS = oNewWS;
			this.UpdateOrRefresh(bSwitched);
		}

		private void UpdateOrRefresh(bool SwitchedWindowsets)
		{
			if(m_oWS == null)
			{	this.tabOrLabelControl1.Clear();
			    return;
			}

			// This is the fast path for the same windowset with the same mull count. Tab IDs are
			// compared to MullIDs position by position: three mulls in the same order only mark
			// tabs for refresh and keep their child controls, while any reordering falls through
			// to a rebuild.
			if(SwitchedWindowsets == false && m_oWS.mulls.Count == tabOrLabelControl1.TabCount)
			{	bool bAllymatch = true;
				TabOrLabelControl.TabInfo[] tabs = this.tabOrLabelControl1.Tabs;
				for(int t = 0; bAllymatch && t < tabs.Length; t++)
				    bAllymatch = tabs[t].ID == m_oWS.mulls[t].MullID;
				if(bAllymatch)
				{
				    this.tabOrLabelControl1.AllTabsNeedRefreshing();
					return;
				}
			}

			// The selected tab ID and its panel's selected property are captured here because
			// Clear below discards the tabs and their controls.
			int iCurrentTab = this.tabOrLabelControl1.SelectedIndex;
			Guid gCurTabID = Guid.Empty;
			Guid gCurControlID = Guid.Empty;
			if (iCurrentTab >= 0)
			{
				TabOrLabelControl.TabInfo CurTabInfo = this.tabOrLabelControl1.SelectedTab;
				gCurTabID = CurTabInfo.ID;
				if (CurTabInfo.ControlA != null)
				{
					gCurControlID = ((MullControlB)(CurTabInfo.ControlA)).GetSelectedPropertyID();
				}
			}

			// re-create
			int iControlIndexFromCurrentgID = -1;

			this.tabOrLabelControl1.Clear();

			// Tabs are added without a control and labelled by 1-based position, so the second
			// mull becomes "Mull 2". The loop also records where the previously selected mull now
			// sits.
			for(int i = 0; i < m_oWS.mulls.Count; i++)
			{
				string sIndex = (i + 1).ToString();
				Mull oMull = (Mull)m_oWS.mulls[i];

				TabOrLabelControl.TabInfo tab =
					new TabOrLabelControl.TabInfo(null, "Mull " + sIndex, m_oWS.Name + " - Vertical Mull " + sIndex, oMull.MullID);
				tab.Tag = oMull;
				this.tabOrLabelControl1.AddTab(tab);

				if (oMull.MullID == gCurTabID)
					iControlIndexFromCurrentgID = i;
			}

			// If the old mull is gone, the same index is kept only while it is still in range;
			// with tab 3 of 3 selected and two mulls left, nothing is selected. Otherwise the
			// mull's new position is selected.
			if (iControlIndexFromCurrentgID == -1)
			{
				if (iCurrentTab >= 0 && iCurrentTab < this.tabOrLabelControl1.TabCount)
				{
					this.tabOrLabelControl1.SelectedIndex = iCurrentTab;
				}
			}
			else if (iControlIndexFromCurrentgID >= 0)
			{
				this.tabOrLabelControl1.SelectedIndex = iControlIndexFromCurrentgID;
			}

			// try to stay with same item in panel if possible
			if (gCurControlID != Guid.Empty)
			{
				// The property is reselected only if the newly selected tab already has its
				// control.
				TabOrLabelControl.TabInfo CurTabInfo = this.tabOrLabelControl1.SelectedTab;

				if (CurTabInfo != null && CurTabInfo.ControlA != null)
				{
					((MullControlB)(CurTabInfo.ControlA)).SelectProperty(gCurControlID);
				}
			}
		}

		public bool SetActiveWindowItem( Guid gID )
		{
			return this.tabOrLabelControl1.SelectByID(gID);
		}

		/// <summary>
		/// Clear runs while ReleaseTabControls is still subscribed, so any release notifications it
		/// raises still reach the handler that unhooks and disposes the child controls.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                this.tabOrLabelControl1.RefreshTabControls -= new WeltaRia.UI.TabOrLabelControl.RefreshTabControlsHandler(this.tabOrLabelControl1_RefreshTabControls);
                this.tabOrLabelControl1.SelectedIndexChanged -= new System.EventHandler(this.tabOrLabelControl1_SelectedIndexChanged);
                this.tabOrLabelControl1.CreateTabControl -= new WeltaRia.UI.TabOrLabelControl.CreateTabControlHandler(this.tabOrLabelControl1_CreateTabControl);
                this.tabOrLabelControl1.Clear();
                this.tabOrLabelControl1.ReleaseTabControls -= new WeltaRia.UI.TabOrLabelControl.ReleaseTabControlsHandler(this.tabOrLabelControl1_ReleaseTabControls);
				this.oWG = null;
				this.m_oWS = null;
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowMullControlA));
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
            // WindowMullControlA
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabOrLabelControl1);
            this.Name = "WindowMullControlA";
            this.ResumeLayout(false);
        }
        #endregion

		private void OnPropertyChanged()
		{
			if (this.PropertyChanged != null)
				this.PropertyChanged.Invoke();
		}
		/// <summary>
		/// Raises TabChanged with the selected tab's name and ID. Nothing is raised when there is
		/// no subscriber or no selection (index -1).
		/// </summary>
		public void ApplyTabSelect()
		{
            if (this.TabChanged != null && this.tabOrLabelControl1.SelectedIndex >= 0)
            {
                TabOrLabelControl.TabInfo CurTabInfo = this.tabOrLabelControl1.SelectedTab;
                this.TabChanged.Invoke(CurTabInfo.TabName, CurTabInfo.ID);
            }
		}

		/// <summary>
		/// Tabs whose control has not been created yet are skipped here. Otherwise the child
		/// control redraws the mull given by the tab's ID.
		/// </summary>
		private void tabOrLabelControl1_RefreshTabControls(TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				((MullControlB)(tab.ControlA)).DisplayMull(tab.ID);
			}
		}

        /// <summary>
        /// Requests for the second control are ignored. The mull is looked up by the tab's ID, and
        /// its control gets the settings stored by Initialize. NeedsRefreshing is set so that a
        /// later refresh fills it. Nothing is created when no windowset is loaded.
        /// </summary>
        private void tabOrLabelControl1_CreateTabControl(TabOrLabelControl.TabInfo tab, bool ControlB)
		{
			if(ControlB)
			{	//Not Used 
				return;
			}

			if (this.m_oWS == null || m_oWS.mulls == null)
			{
				return;
			}

			Mull oMull = m_oWS.mulls[tab.ID];
			if( oMull != null )
			{
                MullControlB oMullControl = new MullControlB();
                oMullControl.Initialize(this.oWG, this.m_oNumericDisplayParameters, AppConfig);
				oMullControl.Tag = oMull.MullID;
				oMullControl.PropertyChanged += new MullControlB.OnPropertyChangeHandler( this.OnPropertyChanged );

				tab.ControlA = oMullControl;
				tab.NeedsRefreshing = true;
			}
		}

		/// <summary>
		/// The handler is unhooked before disposal so that a disposed child no longer calls into
		/// this control.
		/// </summary>
		private void tabOrLabelControl1_ReleaseTabControls(TabOrLabelControl.TabInfo tab)
		{
			if( tab.ControlA != null )
			{
                ((MullControlB)(tab.ControlA)).PropertyChanged -= new MullControlB.OnPropertyChangeHandler(this.OnPropertyChanged);
				tab.ControlA.Dispose();
			}
			if( tab.ControlB != null )
			{
				tab.ControlB.Dispose();
			}
		}

        /// <summary>
        /// Every selection change, including those made by UpdateOrRefresh, is re-announced through
        /// TabChanged.
        /// </summary>
        private void tabOrLabelControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            ApplyTabSelect();
        }

    }
}
