using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRia;
using WeltaRia.Data;
using CommonUI = WeltaRia.UI;
using CommonLibrary = ZALDETIA.CommonLibrary;

using WeltaRia.Wrap;
namespace WeltaRia.DEC
{
	/// <summary>
	/// Parent of all Windowset controls, encapsulates tabs.
	/// </summary>
	public class WindowsetControlA : System.Windows.Forms.UserControl
	{
		public delegate void OnPropertyChangeHandler();
		public event OnPropertyChangeHandler PropertyChanged;

		public delegate void OnMajorChangeHandler(System.Guid gID);
		public event OnMajorChangeHandler MajorChanged;

		public delegate void OnTabChangeHandler(string sText, System.Guid gID);
		public event OnTabChangeHandler TabChanged;
		public event OnTabChangeHandler TabChangedAfterSortWindowsets;
		private WeltaRia.AWindowGroup oWG;
		private WeltaRia.Data.IDataAccess oIDA;
		private bool m_ShowWindowGroupDimensions;
		private int m_iWGTabIndex;
		private WeltaRia.BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters;
		private ParadigmPlusAppConfig AppConfig;
		private WeltaRia.UI.TabOrLabelControl tabOrLabelControl1;
		private WeltaRia.ConfiguratorAppObject m_oConfigApp;

		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Constructor: WindowsetControlA
		/// </summary>
		public WindowsetControlA()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			this.tabOrLabelControl1.SelectedIndexChanged += new System.EventHandler(tabOrLabelControl1_SelectedIndexChanged);
			this.tabOrLabelControl1.ReleaseTabControls += new CommonUI.TabOrLabelControl.ReleaseTabControlsHandler(this.tabOrLabelControl1_ReleaseTabControls);
			this.tabOrLabelControl1.CreateTabControl += new CommonUI.TabOrLabelControl.CreateTabControlHandler(this.tabOrLabelControl1_CreateTabControl);
			this.tabOrLabelControl1.RefreshTabControls += new CommonUI.TabOrLabelControl.RefreshTabControlsHandler(this.tabOrLabelControl1_RefreshTabControls);
		}

		/// <summary>
		/// Initialize
		/// </summary>
		/// <param name="oWG"></param>
		/// <param name="oIDA"></param>
		public void Initialize(WeltaRia.AWindowGroup oWG, WeltaRia.Data.IDataAccess oIDA,
			BusinessLogic.NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig,
			bool HideTabs, bool ShowWindowGroupDimensions, ConfiguratorAppObject oConfigApp)
		{
			this.oWG = oWG;
			this.oIDA = oIDA;
			this.AppConfig = appConfig;
			this.m_oConfigApp = oConfigApp;

			m_ShowWindowGroupDimensions = ShowWindowGroupDimensions;

			// -99 marks "no overall tab"; it can never equal a real SelectedIndex, so
			// GetSelectedControl and SetActiveWindowSet treat every tab as a window-set tab until
			// AddTab returns a real index.
			m_iWGTabIndex = -99;

			m_oNumericDisplayParameters = NumericDisplayParameters;
			tabOrLabelControl1.Initialize(HideTabs, false, false);
		}

		/// <summary>
		/// If the windowgroup dimensions are currently being displayed in a tab then they
		/// are considered first to be the active dimensions. Then each windowset is checked
		/// until an window dimension with a question is found that requires answering.  If
		/// one is found then the windowset containing that dimension is selected.
		/// 
		/// This function is used when we are setting the parent control to this control.  
		/// </summary>
		public bool SelectFirstWindowSetThatNeedsDimensions()
		{
			//First test if the windowgroup dimensions are being displayed in a tab and 
			//if they need answering.
			if (this.m_ShowWindowGroupDimensions)
				if (HasActiveAndUnanswered(this.oWG.Dimensions))
				{
					SetActiveWindowSet(this.oWG.ID, true);
					return true;
				}

			//Check each windowset for active and unanswered dimensions
			foreach (AWindowset oWindowSet in oWG.WindowSets)
				if (HasActiveAndUnanswered(oWindowSet.Dimensions))
				{
					SetActiveWindowSet(oWindowSet.ID, true);
					return true;
				}

			//No active and unanswered dimensions found
			return false;
		}
		
		
		/// <summary>
		/// Tests the dimensionlist to deterime it containas an unansered dimension that is visible
		/// and editable.
		/// </summary>
		/// <param name="DL">dimensionlist to test</param>
		/// <returns>
		/// True - There is a dimension that needs answering
		/// False - No dimension needs answering
		/// </returns>
		private bool HasActiveAndUnanswered(DimensionList DL)
		{
			foreach (Dimension oDim in DL)
				if (oDim.Visible && !oDim.Locked)
				{
					switch (oDim.QuestionType)
					{
						case QuestionTypes.FreeNumeric:
							// For numeric questions a value of -1 counts as not yet answered.
							if (oDim.Value == -1)
								return true;
							break;
						case QuestionTypes.MultiChoiceNumeric:
							// A list question needs answering when it has no answer or only a
							// blank one.
							if (oDim.CurrentAnswer == null ||
								oDim.CurrentAnswer.IsBlankAnswer() == true)
								return true;
							break;
						default:
							break;
					}
				}

			return false;
		}

		public void FocusOnSelectedWindowset()
		{
			WindowsetControlB oWindowSetControlB = GetSelectedControl();
			if (oWindowSetControlB != null)
			{
				try
				{
					// Focus failures are ignored so a tab whose editor cannot take focus does not
					// break the caller.
					oWindowSetControlB.Focus();
				}
				catch { }
			}
			else
			{
				WindowGroupControlB oWGControlB = GetSelectedWGControl();
				if (oWGControlB != null)
					oWGControlB.Focus();
			}
		}

		/// <summary>
		/// Refresh
		/// </summary>
		public void Refresh(bool WindowDimension)
		{
			bool bNeedToUpdateTabs = true;
			int iWGOffset = (this.m_ShowWindowGroupDimensions ? 1 : 0);
			// The tab set is reused only when the count matches (window sets plus one "Overall"
			// tab when shown) and every window-set tab is at the same position as its window set;
			// otherwise UpdateMe rebuilds the tabs. Example: three window sets with the overall
			// tab shown need four tabs, and window set i sits at tab i + 1.
			if (oWG != null && oWG.WindowSets.Count + iWGOffset == this.tabOrLabelControl1.TabCount)
			{
				bNeedToUpdateTabs = false;
				//check to see if the tabs in the tab control are still in the same order
				for (int i = 0; i < oWG.WindowSets.Count; i++)
				{
					if (oWG.WindowSets[i].ID != this.tabOrLabelControl1.Tabs[i + iWGOffset].ID)
						bNeedToUpdateTabs = true;
				}
			}
			
			if (bNeedToUpdateTabs)
			{
				UpdateMe();
				//We need to simulate a tab click because the tabControlA is setup to prevent the selectedindex
				//changed from occurring in a sort order change, but we still need to set our status text.
				CommonUI.TabOrLabelControl.TabInfo tab = tabOrLabelControl1.SelectedTab;
				if (this.TabChangedAfterSortWindowsets != null && tab != null)
					this.TabChangedAfterSortWindowsets(tab.TabName, tab.ID);
			}
			else
			{
				this.tabOrLabelControl1.AllTabsNeedRefreshing();
			}
		}

		/// <summary>
		/// UpdateMe
		/// </summary>
		public void UpdateMe()
		{
			// The selected tab and its selected dimension are captured before Clear, because Clear
			// releases the tab editors and their selection would be lost.
			Guid gTabID = Guid.Empty;
			Guid DimID = Guid.Empty;

			if (this.tabOrLabelControl1.SelectedTab != null)
			{
				gTabID = this.tabOrLabelControl1.SelectedTab.ID;
				WindowsetControlB oWinCtrl = GetSelectedControl();
				if (oWinCtrl != null)
					DimID = oWinCtrl.GetSelectedPropertyID();
				else
				{
					WindowGroupControlB oWG = GetSelectedWGControl();
					if (oWG != null)
						DimID = oWG.GetSelectedPropertyID();
				}
			}

			this.tabOrLabelControl1.Clear();
			// Cleared together with the tabs so a stale index cannot match a window-set tab after
			// the rebuild.
			this.m_iWGTabIndex = -99;

			if (oWG != null)
			{
				if (this.m_ShowWindowGroupDimensions)
				{
					CommonUI.TabOrLabelControl.TabInfo oTabInfo = new CommonUI.TabOrLabelControl.TabInfo(null,
						"Overall", "Overall Dimensions for All Units", this.oWG.ID);
					this.m_iWGTabIndex = tabOrLabelControl1.AddTab(oTabInfo);
				}

				for (int i = 0; i < this.oWG.WindowSets.Count; i++)
				{
					AWindowset oWindowSet = oWG.WindowSets[i];
					// Instance numbers are 1-based tab positions, so two window sets with the same
					// name still get distinct captions, for example "Name - 1" and "Name - 2".
					string sInstance = (i + 1).ToString();
					CommonUI.TabOrLabelControl.TabInfo oTabInfo = new CommonUI.TabOrLabelControl.TabInfo(null,
						oWindowSet.Name + " - " + sInstance, "Dimensions for " + oWindowSet.Name + " - " + sInstance,
						oWindowSet.ID);
					tabOrLabelControl1.AddTab(oTabInfo);
				}
			}

			// The previous selection is restored by ID rather than index, because sorting can move
			// the same window set to a different position.
			if (gTabID != Guid.Empty)
				if (tabOrLabelControl1.SelectByID(gTabID))
					if (DimID != Guid.Empty)
					{
						WindowsetControlB oWinCtrl = GetSelectedControl();
						if (oWinCtrl != null)
							oWinCtrl.SelectProperty(DimID);
						else
						{
							WindowGroupControlB oWG = GetSelectedWGControl();
							if (oWG != null)
								oWG.SelectProperty(DimID);
						}
					}
		}

		/// <summary>
		/// Given a dimension object, activate the tab, and dimension control that contains it.
		/// </summary>
		/// <param name="d"></param>
		public void SelectDimension(Dimension d)
		{
			if (oWG == null || d == null) return;

			if (this.m_ShowWindowGroupDimensions)
			{
				// A negative index means the overall tab was not added, so the window sets are
				// searched instead.
				if (m_iWGTabIndex >= 0 && oWG.Dimensions.Contains(d))
				{
					tabOrLabelControl1.SelectedIndex = m_iWGTabIndex;
					WindowGroupControlB oWGControlB = GetSelectedWGControl();
					if (oWGControlB != null)
					{
						oWGControlB.SelectDimension(d);
						// Returns only when the overall editor exists; otherwise the search falls
						// through to the window sets.
						return; //If it is found, then we can stop because dimenions cannot be in multiple places
					}
				}
			}

			// Every window set containing the dimension is selected in turn, so with duplicates
			// the last one ends up selected.
			for (int i = 0; i < oWG.WindowSets.Count; i++)
			{
				if (oWG.WindowSets[i].Dimensions.Contains(d))
				{
					tabOrLabelControl1.SelectByID(oWG.WindowSets[i].ID);
					WindowsetControlB oWinCtrl = GetSelectedControl();
					if (oWinCtrl != null)
						oWinCtrl.SelectDimension(d);
				}
			}
		}

		/// <summary>
		/// SetActiveWindowSet
		/// </summary>
		/// <param name="gWSID"></param>
		/// <param name="SelectFirstUnansweredDimension"></param>
		public void SetActiveWindowSet(Guid gWSID, bool SelectFirstUnansweredDimension)
		{
			// While the overall tab is selected, requests to switch window sets are ignored so the
			// user is not moved away from the group dimensions.
			if (this.m_ShowWindowGroupDimensions)
				if (this.tabOrLabelControl1.SelectedIndex == this.m_iWGTabIndex)
					return; //if the active control is the WindowGroupDimensions then we do not want to select 

			if (tabOrLabelControl1.SelectByID(gWSID))
				if (SelectFirstUnansweredDimension)
				{
					WindowsetControlB oWinCtrl = GetSelectedControl();
					if (oWinCtrl != null)
					{
						// AutoAdvanceToAnyProperty chooses between moving to the first unlocked
						// control and moving to the first unanswered one.
						if (AppConfig.AutoAdvanceToAnyProperty == true)
							oWinCtrl.GotoFirstUnlockedControl();
						else
							oWinCtrl.GoToFirstUnansweredControl();
						return;
					}
					
					WindowGroupControlB oWG = GetSelectedWGControl();
					if (oWG != null)
					{
						if (AppConfig.AutoAdvanceToAnyProperty == true)
							oWG.GotoFirstUnlockedControl();
						else
							oWG.GoToFirstUnansweredControl();
					}
				}
		}

		/// <summary>
		/// SetActiveWindowSet
		/// </summary>
		/// <param name="gWSID"></param>
		public void SetActiveWindowSet(Guid gWSID)
		{
			SetActiveWindowSet(gWSID, false);
		}


		public Guid GetActiveWindowSetID()
		{
			Guid gRetVal = Guid.Empty;
			if (this.tabOrLabelControl1.SelectedTab != null)
				gRetVal = this.tabOrLabelControl1.SelectedTab.ID;
			return gRetVal;
		}
		/// <summary>
		/// Set Focus to First Item
		/// </summary>
		public void SetFocusToFirstItem()
		{
			WindowsetControlB oWinCtrl = GetSelectedControl();
			if (oWinCtrl != null)
			{
				oWinCtrl.SetFocusToFirstItem();
				return;
			}

			WindowGroupControlB oWG = GetSelectedWGControl();
			if (oWG != null)
			{
				oWG.SetFocusToFirstItem();
			}
		}

		/// <summary>
		/// Dispose
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				tabOrLabelControl1.RefreshTabControls -= new CommonUI.TabOrLabelControl.RefreshTabControlsHandler(this.tabOrLabelControl1_RefreshTabControls);
				tabOrLabelControl1.SelectedIndexChanged -= new System.EventHandler(tabOrLabelControl1_SelectedIndexChanged);
				tabOrLabelControl1.CreateTabControl -= new CommonUI.TabOrLabelControl.CreateTabControlHandler(this.tabOrLabelControl1_CreateTabControl);

				// Clear runs before ReleaseTabControls is unhooked, so every tab editor is still
				// released and disposed through the handler.
				tabOrLabelControl1.Clear();
				tabOrLabelControl1.ReleaseTabControls -= new CommonUI.TabOrLabelControl.ReleaseTabControlsHandler(this.tabOrLabelControl1_ReleaseTabControls);

				this.oWG = null;
				this.oIDA = null;

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

		}

		#region Private Functions

		private WindowsetControlB GetSelectedControl()
		{
			// The overall tab is excluded because its editor is a WindowGroupControlB, and the
			// cast below would fail on it. Editors that are being disposed are skipped too.
			if (tabOrLabelControl1.SelectedIndex >= 0 &&
				tabOrLabelControl1.SelectedTab.ControlA != null &&
				tabOrLabelControl1.SelectedTab.ControlA.Disposing == false &&
				tabOrLabelControl1.SelectedIndex != this.m_iWGTabIndex)
			{
				return (WindowsetControlB)tabOrLabelControl1.SelectedTab.ControlA;
			}
			return null;
		}

		private WindowGroupControlB GetSelectedWGControl()
		{
			// The SelectedIndex >= 0 check keeps the -99 marker from matching when no tab is
			// selected.
			if (this.m_ShowWindowGroupDimensions &&
				this.tabOrLabelControl1.SelectedIndex == this.m_iWGTabIndex &&
				tabOrLabelControl1.SelectedIndex >= 0 &&
				tabOrLabelControl1.SelectedTab.ControlA != null &&
				tabOrLabelControl1.SelectedTab.ControlA.Disposing == false)
			{
				return (WindowGroupControlB)tabOrLabelControl1.SelectedTab.ControlA;
			}
			return null;
		}

		#endregion

		/// <summary>
		/// Component Designer generated code
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowsetControlA));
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
            // WindowsetControlA
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabOrLabelControl1);
            this.Name = "WindowsetControlA";
            this.ResumeLayout(false);

		}

		/// <summary>
		/// Event to indicate when properties changed.
		/// </summary>
		private void OnPropertyChanged()
		{
			if (PropertyChanged != null)
				PropertyChanged();
		}

		/// <summary>
		/// Event to indicate that a 'major' value was changed, meaning that we need to refresh and find the next property to answer.
		/// </summary>
		/// <param name="gID">Dimension ID of the value that was changed.</param>
		private void OnMajorChanged(System.Guid gID)
		{
			// Raised with no null check, like PropertyChanged.
			MajorChanged(gID);
		}
		
		#region Tab Control Events

		/// <summary>
		/// tabOrLabelControl1 delegate.
		/// </summary>
		/// <param name="tab"></param>
		private void tabOrLabelControl1_RefreshTabControls(CommonUI.TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				if (tab.ControlA is WindowsetControlB)
				{
					((WindowsetControlB)tab.ControlA).UpdateMe();
				}
				else if (tab.ControlA is WindowGroupControlB)
				{
					((WindowGroupControlB)tab.ControlA).Update();
				}
			}
		}

		/// <summary>
		/// tabOrLabelControl1 delegate.
		/// </summary>
		/// <param name="tab"></param>
		/// <param name="ControlB"></param>
		private void tabOrLabelControl1_CreateTabControl(CommonUI.TabOrLabelControl.TabInfo tab, bool ControlB)
		{
			// This panel builds only the primary editor for each tab; requests for the secondary
			// editor are ignored.
			if (ControlB)
				return; //this control does not use control b
			
			if (oWG == null)
				return;

			// A tab ID is looked up as a window set first; if none matches, it is the overall tab
			// only when it equals the window group's ID.
			AWindowset oWS = oWG.WindowSets[tab.ID];
			if (oWS != null)
			{
				WindowsetControlB oCtrl = new WindowsetControlB();
				oCtrl.Initialize(oWS, oIDA, this.oWG, this.m_oNumericDisplayParameters, this.AppConfig, this.m_oConfigApp);
				oCtrl.Tag = oWS.ID;
				oCtrl.PropertyChanged += new WindowsetControlB.OnPropertyChangeHandler(this.OnPropertyChanged);
				oCtrl.MajorChanged += new WindowsetControlB.OnMajorChangeHandler(this.OnMajorChanged);
				tab.ControlA = oCtrl;
				// Marks the new editor so the tab control refreshes it before first display.
				tab.NeedsRefreshing = true;
			}
			else
			{
				if (oWG.ID == tab.ID)
				{
					WindowGroupControlB oCtrl = new WindowGroupControlB();
					// Only PropertyChanged is wired here; group-dimension edits never raise
					// MajorChanged from this editor.
					oCtrl.Initialize(ref this.oWG, this.oIDA, this.m_oNumericDisplayParameters, this.AppConfig, this.m_oConfigApp);
					oCtrl.Tag = this.oWG.ID;
					oCtrl.PropertyChanged += new WindowGroupControlB.OnPropertyChangeHandler(this.OnPropertyChanged);
					tab.ControlA = oCtrl;
					tab.NeedsRefreshing = true;
				}
			}
		}
		
		/// <summary>
		/// tabOrLabelControl1 delegate.
		/// </summary>
		/// <param name="tab"></param>
		private void tabOrLabelControl1_ReleaseTabControls(CommonUI.TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				// Handlers are removed before Dispose so a released editor keeps no reference back
				// to this panel.
				if (tab.ControlA is WindowsetControlB)
				{
					WindowsetControlB oWSCtrlB = (WindowsetControlB)tab.ControlA;
					oWSCtrlB.PropertyChanged -= 
						new WindowsetControlB.OnPropertyChangeHandler(this.OnPropertyChanged);
					oWSCtrlB.MajorChanged -= 
						new WindowsetControlB.OnMajorChangeHandler(this.OnMajorChanged);
					tab.ControlA.Dispose();
				}
				else if (tab.ControlA is WindowGroupControlB)
				{
					WindowGroupControlB oWGCtrlB = (WindowGroupControlB)tab.ControlA;
					oWGCtrlB.PropertyChanged -= 
						new WindowGroupControlB.OnPropertyChangeHandler(this.OnPropertyChanged);
					tab.ControlA.Dispose();
				}
			}
			if (tab.ControlB != null)
			{
				tab.ControlB.Dispose();
			}
		}

		/// <summary>
		/// tabOrLabelControl1_SelectedIndexChanged
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tabOrLabelControl1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// TabChanged is not raised when no tab is selected.
			if (this.TabChanged != null && tabOrLabelControl1.SelectedIndex >= 0)
			{
				CommonUI.TabOrLabelControl.TabInfo tab = tabOrLabelControl1.SelectedTab;
				this.TabChanged(tab.TabName, tab.ID);
			}
		}
		public void FireTabChanged()
		{
			// Raises TabChanged for the current tab without the selection changing.
			this.tabOrLabelControl1_SelectedIndexChanged(null, null);
		}


		#endregion
	}
}
