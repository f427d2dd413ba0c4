/*
 * Shows the current window set of a window group as a row of tabs: a fixed "Common" tab at index
 * 0, then one tab per window, window-set subunit, and subunit marked to be shown separately.
 * Initialize stores the shared dependencies, and UpdateMe or Refresh rebuilds or refreshes the
 * tabs from the chosen window set. The per-window controls are built in the CreateTabControl
 * handler and disposed in the ReleaseTabControls handler. While the tab list is rebuilt, the
 * selected window's control can survive through m_gIDOfControlToKeep and m_KeptControl. Child
 * property changes are forwarded through PropertyChanged, and tab selections raise TabChanged.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;


namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for WindowQuestionControlA has a TabControl which has a series of sub space controls
	/// </summary>
	public class WindowQuestionControlA : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Raised when a hosted control reports a change; changes from the Common tab always arrive
		/// with WindowDimension false.
		/// </summary>
		public delegate void OnPropertyChangeHandler(
			bool WindowDimension, bool ResetGrilleTruncation );
		public event OnPropertyChangeHandler PropertyChanged;

		public delegate void OnTabChangeHandler(string sText, Guid gID);
		/// <summary>
		/// Raised by ApplyTabSelect with the selected tab's name and ID; the Common tab's ID is
		/// Guid.Empty.
		/// </summary>
		public event OnTabChangeHandler TabChanged;

		#region private members


		AWindowGroup oWG;
		/// <summary>
		/// Window set currently displayed; while it is null, UpdateOrRefresh only clears the tabs.
		/// </summary>
		AWindowset m_oWS;
		WeltaRia.Data.IDataAccess oIDA;
		WeltaRia.BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters;
		ParadigmPlusAppConfig AppConfig;
		System.Drawing.Icon m_AppIcon;
		bool bDebug;

		/// <summary>
		/// Window ID whose control should be kept rather than disposed while the tabs are rebuilt;
		/// Guid.Empty when nothing is being kept.
		/// </summary>
		Guid m_gIDOfControlToKeep = Guid.Empty;
		/// <summary>
		/// Control saved by the release handler for the tab matching m_gIDOfControlToKeep, reused
		/// when that tab is added again.
		/// </summary>
		WindowQuestionControlB m_KeptControl = null;

		ConfiguratorAppObject m_oConfigApp;

		private System.ComponentModel.IContainer components = null;
		private UI.TabOrLabelControl tabOrLabelControl1;
		#endregion



		#region Constructor and destructor
		public WindowQuestionControlA()
		{
			InitializeComponent();

            m_IgnoreTabChange = false;
			tabOrLabelControl1.SelectedIndexChanged += new EventHandler(tabOrLabelControl1_SelectedIndexChanged);
			tabOrLabelControl1.ReleaseTabControls += new UI.TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
			tabOrLabelControl1.CreateTabControl += new UI.TabOrLabelControl.CreateTabControlHandler(tabOrLabelControl1_CreateTabControl);
			tabOrLabelControl1.RefreshTabControls += new UI.TabOrLabelControl.RefreshTabControlsHandler(tabOrLabelControl1_RefreshTabControls);
		}


		
		/// <summary>
		/// Must run before UpdateMe, because building tabs reads oWG, AppConfig, the icon and the
		/// other values stored here.
		/// </summary>
		public void Initialize( WeltaRia.AWindowGroup oWG,WeltaRia.Data.IDataAccess oIDA,
			WeltaRia.BusinessLogic.NumericDisplayParameters NumericDisplayParameters , System.Drawing.Icon AppIcon, 
			bool Debug , ParadigmPlusAppConfig appConfig , bool HideTabs , ConfiguratorAppObject oConfigApp ) 
		{
			m_oConfigApp = oConfigApp;

			this.AppConfig = appConfig;
			this.oWG = oWG;
			this.oIDA = oIDA;
			m_oNumericDisplayParameters = NumericDisplayParameters;
			this.m_AppIcon = AppIcon;
			this.bDebug = Debug;

			tabOrLabelControl1.Initialize(HideTabs, false, false);
		}

		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				tabOrLabelControl1.ReleaseTabControls -= new UI.TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
				tabOrLabelControl1.SelectedIndexChanged -= new System.EventHandler(tabOrLabelControl1_SelectedIndexChanged);
				tabOrLabelControl1.CreateTabControl -= new UI.TabOrLabelControl.CreateTabControlHandler(tabOrLabelControl1_CreateTabControl);

				tabOrLabelControl1.Clear();
				tabOrLabelControl1.ReleaseTabControls  -= new UI.TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
				oWG = null;
				oIDA = null;
				m_oWS = null;

				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
	


		#region Public Methods

		/// <summary>
		/// Does nothing when no tab is selected or while UpdateOrRefresh is swapping tabs with
		/// m_IgnoreTabChange set.
		/// </summary>
		public void ApplyTabSelect()
		{
			if (tabOrLabelControl1.SelectedIndex >= 0 && !m_IgnoreTabChange)
			{
				UI.TabOrLabelControl.TabInfo ti = tabOrLabelControl1.SelectedTab;
				if (TabChanged != null)
				{
					TabChanged( ti.TabName, ti.ID);
				}
			}
		}

		
		public bool SetActiveWindowItem(Guid WindowID)
		{
			// Returns true without reselecting when the wanted tab is already selected; otherwise
			// the result of SelectByID decides.
			return ((tabOrLabelControl1.SelectedIndex >= 0 && tabOrLabelControl1.SelectedTab.ID == WindowID) ? true : tabOrLabelControl1.SelectByID(WindowID));
		}


		/// <summary>
		/// Guid.Empty is the Common tab's ID, so that value routes the question to the Common
		/// control instead of a window control.
		/// </summary>
		public void SelectQuestion( Guid WindowID, Question q )
		{
			if (SetActiveWindowItem(WindowID))
			{
				if (WindowID != Guid.Empty)
				{
					WindowQuestionControlB w = GetSelectedControl();
					if (w != null) w.SelectQuestion(q);
				}
				else
				{
					WindowQuestionCommonControlB wCommon = GetSelectedCommonControl();
					if (wCommon != null) wCommon.SelectQuestion(q);
				}
			}
		}


		/// <summary>
		/// Only window tabs take a dimension; if the selection lands on the Common tab,
		/// GetSelectedControl returns null and nothing happens.
		/// </summary>
		public void SelectDimension( Guid WindowID, Dimension d )
		{
			if (SetActiveWindowItem(WindowID))
			{
				WindowQuestionControlB w = GetSelectedControl();
				if (w != null) w.SelectDimension(d);
			}
		}
		
		
		/// <summary>
		/// Hides Control.Refresh; it never counts as a window-set switch, so tabs are only rebuilt
		/// if the list has changed.
		/// </summary>
		public new void Refresh()
		{
			UpdateOrRefresh(false);
		}


		public void UpdateMe( Guid gWSID )
		{
			
			// A switch is detected by reference: passing the ID of the set already shown gives
			// false, and the existing tabs are kept where possible.
			AWindowset w = oWG.WindowSets[gWSID];
			bool SwitchedWindowsets = (w != m_oWS);
			m_oWS = w;
			UpdateOrRefresh(SwitchedWindowsets);
		}


		/// <summary>
		/// Prefers the Common control and falls back to the window control; exceptions from Focus
		/// are swallowed.
		/// </summary>
		public void SetFocusToFirstItem()
		{
			WindowQuestionCommonControlB w = GetSelectedCommonControl();
			if (w != null)
			{
				w.GotoFirstUnlockedControl();
				try{ w.Focus(); }catch{}
			}
			else
			{
				WindowQuestionControlB w2 = GetSelectedControl();
				if (w2 != null)
				{
					w2.GotoFirstUnlockedControl();
					try{ w2.Focus(); }catch{}
				}
			}
		}

		#endregion


		#region Private methods

		/// <summary>
		/// Unlike window tabs, the Common control is built right away, with Guid.Empty as its tab
		/// ID and the set's index in the group.
		/// </summary>
		private void AddCommonTab()
		{
			WindowQuestionCommonControlB control = new WindowQuestionCommonControlB();
			control.Initialize(oWG, oWG.WindowSets.IndexOf(m_oWS), m_AppIcon, AppConfig, m_oNumericDisplayParameters , m_oConfigApp );
			control.PropertyChanged += new WindowQuestionCommonControlB.OnPropertyChangeHandler( OnCommonPropertyChanged );

			UI.TabOrLabelControl.TabInfo ti = new UI.TabOrLabelControl.TabInfo(control, "Common", m_oWS.Name + " - Common to All Units", Guid.Empty);
			tabOrLabelControl1.AddTab(ti);

			control.Update();
		}


		/// <summary>
		/// Callers pass null to leave creation to the CreateTabControl handler, or a kept control
		/// to reuse it.
		/// </summary>
		private void AddWindowTab(WindowTab wt, WindowQuestionControlB control)
		{
			UI.TabOrLabelControl.TabInfo ti = new UI.TabOrLabelControl.TabInfo(control, null, wt.TabName, m_oWS.Name + " - " + wt.TabName, wt.WindowID);
			tabOrLabelControl1.AddTab(ti);
		}



		/// <summary>
		/// Three paths: with no set, clear everything; after a switch, rebuild every tab; otherwise
		/// rebuild window tabs only when TabsAreOutOfDate says so, then mark every tab as needing a
		/// refresh.
		/// </summary>
		private void UpdateOrRefresh(bool SwitchedWindowsets)
		{
			if (m_oWS == null)
			{
				tabOrLabelControl1.Clear();
				return;
			}

			List<WindowTab> NewSet = GetTabNames(m_oWS);

			//If it's a brand new window set.. NukeAndPave all tabs and controls
			if (SwitchedWindowsets)
			{
				tabOrLabelControl1.Clear();
				AddCommonTab();
				foreach (WindowTab wt in NewSet)
				{
					AddWindowTab(wt, null);
				}
			}
			else
			{
				if (TabsAreOutOfDate(NewSet))
				{
					//The user is likely to be displaying anothe rwindow now.. so he last tab he selected is gone
					m_KeptControl = null;
					m_gIDOfControlToKeep = Guid.Empty;
					// Index 0 is the Common tab, so a control is kept only for a selected window
					// tab whose ID still appears in the new list.
					if (tabOrLabelControl1.SelectedIndex > 0)
					{
						Guid GuidOfTabToKeep = tabOrLabelControl1.SelectedTab.ID;
						foreach (WindowTab wt in NewSet)
						{
							if (wt.WindowID == GuidOfTabToKeep)
							{
								m_gIDOfControlToKeep = GuidOfTabToKeep;
								break;
							}
						}
					}

					m_IgnoreTabChange = true;
					// Removes from the end down to index 1, which leaves the Common tab in place.
					// The release handler keeps the matching control in m_KeptControl instead of
					// disposing it.
					for (int i = tabOrLabelControl1.TabCount - 1 ; i > 0  ; i--)
					{
						tabOrLabelControl1.RemoveTabAt(i);
					}

					int NewSelectedTabIdx = -1;
					foreach (WindowTab wt in NewSet)
					{
						WindowQuestionControlB control = null;
						if (wt.WindowID == m_gIDOfControlToKeep)
						{
							// TabCount before adding is the new tab's index; with Common and two
							// window tabs already added, the kept tab gets index 3.
							NewSelectedTabIdx = tabOrLabelControl1.TabCount;
							control = m_KeptControl;
						}
						AddWindowTab(wt, control);
					}

					// Cleared so that later releases dispose every control normally.
					m_KeptControl = null;
					m_gIDOfControlToKeep = Guid.Empty;

					// Still -1 when the kept window is absent from the new list, so the selection
					// is left to the tab control.
					if (NewSelectedTabIdx > 0)
					{
						tabOrLabelControl1.SelectedIndex = NewSelectedTabIdx;
					}
					m_IgnoreTabChange = false;
					tabOrLabelControl1.AllTabsNeedRefreshing();
				}
				else
				{
					tabOrLabelControl1.AllTabsNeedRefreshing();
				}

			}
		}

		/// <summary>
		/// The tab count must equal the list length plus one for Common, for example two windows
		/// need three tabs. Then names and IDs are compared pairwise, with list item i-1 matched
		/// against tab i.
		/// </summary>
		private bool TabsAreOutOfDate(List<WindowTab> lTabs)
		{
			if (lTabs.Count + 1 != tabOrLabelControl1.TabCount)
				return true;

			UI.TabOrLabelControl.TabInfo[] tia = tabOrLabelControl1.Tabs;

			for (int i = 1 ; i < tia.Length ; ++i)
			{
				UI.TabOrLabelControl.TabInfo ti = tia[i];
				WindowTab wt = lTabs[i-1];
				if (wt.TabName != ti.TabName || wt.WindowID != ti.ID)
					return true;
			}

			return false;
		}


		/// <summary>
		/// Subunits of the set come first under their display names, then the windows as "Unit 1",
		/// "Unit 2" and so on. Each entry is followed by its separately shown descendants.
		/// </summary>
		private List<WindowTab> GetTabNames(AWindowset oWS)
		{
			List<WindowTab> tabNames = new List<WindowTab>( Math.Max(oWS.Windows.Count, tabOrLabelControl1.TabCount));
			for (int i = 0; i < oWS.SubUnits.Count; i++)
			{
				AWindow subunit = (AWindow) oWS.SubUnits[i];
				WindowTab wt = new WindowTab(subunit.ID, subunit.SubUnitDisplayName);
				tabNames.Add(wt);
				GetSubUnitTabNames(subunit, wt.TabName, tabNames);
			}

			for (int i = 0; i < oWS.Windows.Count; i++)
			{
				AWindow win = (AWindow) oWS.Windows[i];
				WindowTab wt = new WindowTab(win.ID, "Unit " + (i + 1).ToString());
				tabNames.Add(wt);
				GetSubUnitTabNames(win, wt.TabName, tabNames);
			}
			
			return tabNames;
		}


		/// <summary>
		/// A subunit shown separately gets its own tab, named after its parent's tab: "Unit 1" with
		/// subunit "A" gives "Unit 1 A". Other subunits get no tab, but their descendants are still
		/// searched under the parent's name.
		/// </summary>
		private void GetSubUnitTabNames( AWindow wParent, string sParentTabName, List<WindowTab> lTabs)
		{
			foreach (AWindow sub in wParent.SubUnits)
			{
				if (sub.SubUnitShownSeparate)
				{
					WindowTab wt = new WindowTab(sub.ID, sParentTabName + " " + (sub.SubUnitDisplayName));
					lTabs.Add(wt);
					GetSubUnitTabNames(sub, wt.TabName, lTabs);
				}
				else
				{
					GetSubUnitTabNames(sub, sParentTabName, lTabs);
				}
			}
		}

		private class WindowTab
		{
			public string TabName;
			public Guid WindowID;

			public WindowTab( Guid WindowID , String TabName)
			{
				this.WindowID = WindowID;
				this.TabName = TabName;
			}
		}


		#endregion

		#region Component Designer generated code
		
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowQuestionControlA));
			this.tabOrLabelControl1 = new UI.TabOrLabelControl();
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
			// WindowQuestionControlA
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tabOrLabelControl1);
			this.Name = "WindowQuestionControlA";
			this.ResumeLayout(false);

		}
		#endregion


		#region event Handlers
		/// <summary>
		/// Index 0 holds the Common control; every other tab holds a window control.
		/// </summary>
		private void tabOrLabelControl1_RefreshTabControls(WeltaRia.UI.TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				if (tab.Index == 0)
				{
					((WindowQuestionCommonControlB)tab.ControlA).Refresh();
				}
				else
				{
					((WindowQuestionControlB)tab.ControlA).Refresh();
				}
			}
		}

		/// <summary>
		/// Nothing is done for index 0 because AddCommonTab already built that control. When
		/// ControlB is requested, a plain panel filling the tab is made. Otherwise the window is
		/// looked up first among the set's windows, then among its subunits.
		/// </summary>
		private void tabOrLabelControl1_CreateTabControl(WeltaRia.UI.TabOrLabelControl.TabInfo tab, bool ControlB)
		{
			if (tab.Index == 0)
				return;

			if (ControlB)
			{
				Panel p1 = new Panel();
				p1.BackColor = System.Drawing.SystemColors.Control;
				p1.Dock = DockStyle.Fill;
				tab.ControlB = p1;
			}
			else
			{
				if (m_oWS == null || tab.ID == Guid.Empty)
					return;

				AWindow oWin_SU;
				oWin_SU = m_oWS.Windows.FindWindowOrSubUnit(tab.ID);
				if (oWin_SU == null) 
					oWin_SU = m_oWS.SubUnits.FindWindowOrSubUnit(tab.ID);
				if (oWin_SU != null)
				{

					WindowQuestionControlB w1 = new WindowQuestionControlB();
					w1.Initialize(oWin_SU, m_oWS, oIDA, m_oNumericDisplayParameters, m_AppIcon ,
						AppConfig.LogoName , AppConfig.BannerName , this.oWG , AppConfig.AllowResizingOfStackedUnits ,
						AppConfig , m_oConfigApp );
					w1.Tag = oWin_SU.ID;		//To find out which subspace control is visible through the tabcontrol
					w1.PropertyChanged += new WindowQuestionControlB.OnPropertyChangeHandler(OnPropertyChanged);
					tab.ControlA = w1;
				}
			}
			// Set even when no control could be found for the tab ID.
			tab.NeedsRefreshing = true;
			
		}
		

		private void tabOrLabelControl1_ReleaseTabControls(WeltaRia.UI.TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				if (tab.Index == 0)
				{
					((WindowQuestionCommonControlB) tab.ControlA).PropertyChanged -= new WindowQuestionCommonControlB.OnPropertyChangeHandler(OnCommonPropertyChanged);
					tab.ControlA.Dispose();
				}
				else
				{
					WindowQuestionControlB w = (WindowQuestionControlB) tab.ControlA;
					// A kept control stays subscribed to PropertyChanged, because it is reinserted
					// under the same tab ID.
					if (tab.ID == m_gIDOfControlToKeep)
					{
						m_KeptControl = w;
					}
					else
					{
						w.PropertyChanged -= new WindowQuestionControlB.OnPropertyChangeHandler(OnPropertyChanged);
						tab.ControlA.Dispose();
					}
				}
			}
			if (tab.ControlB != null)
			{
				tab.ControlB.Dispose();
			}
		}



		/// <summary>
		/// Set only while UpdateOrRefresh swaps window tabs, so selection changes raised then do
		/// not reach TabChanged.
		/// </summary>
		bool m_IgnoreTabChange;
		private void tabOrLabelControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			ApplyTabSelect();
		}
		

		private void OnPropertyChanged( bool WindowDimension, bool ResetGrilleTruncation )
		{
			PropertyChanged( WindowDimension, ResetGrilleTruncation );
		}


		/// <summary>
		/// The Common control reports no window dimension, so false is sent for it.
		/// </summary>
		private void OnCommonPropertyChanged( bool ResetGrilleTruncation )
		{
			PropertyChanged( false, ResetGrilleTruncation );
		}


		/// <summary>
		/// Returns null on the Common tab, with no selection, or when the tab has no control yet or
		/// its control is being disposed.
		/// </summary>
		private WindowQuestionControlB GetSelectedControl()
		{
			if (tabOrLabelControl1.SelectedIndex > 0 && tabOrLabelControl1.SelectedTab.ControlA != null && !tabOrLabelControl1.SelectedTab.ControlA.Disposing)
			{
				return (WindowQuestionControlB)tabOrLabelControl1.SelectedTab.ControlA;
			}
			return null;
		}

		private WindowQuestionCommonControlB GetSelectedCommonControl()
		{
			if (tabOrLabelControl1.SelectedIndex == 0 && tabOrLabelControl1.SelectedTab.ControlA != null && !tabOrLabelControl1.SelectedTab.ControlA.Disposing)
			{
				return (WindowQuestionCommonControlB)tabOrLabelControl1.SelectedTab.ControlA;
			}
			return null;
		}

		#endregion

		
	}
}
