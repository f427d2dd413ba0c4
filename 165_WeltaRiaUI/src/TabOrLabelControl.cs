/*IMPORTANT NOTE:*/
/*The m_lTabs list is just used for keeping track of the tabs... it is NOT intended to be a representation
 * of the tabs within the TabControl's TabPages collection at any given time. The TabControl manages its TabPages itself,
 * by either moving the TabPages to the right (when adding to the end) or copying (when inserting into the middle). These actions
 * mean that the m_lTabs list will fall out of sync with the actual tabs in the TabControl without any special bookkeeping code, and
 * that would add even more complexity to this already difficult-to-follow structure, so the code does not do any of that.
 */

using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;

namespace WeltaRia.UI
{
	/// <summary>
    /// This class is an alternative to using a tabControl control for applications that only need one control per page.
    /// The idea was that the tab control allocates way too much space for the tabs, and was therefore being misused as simply a way to
    /// display an optional title underneath the one control on that page.
	/// </summary>
	public class TabOrLabelControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.Label lblSelected;
        private System.Windows.Forms.Panel panel1;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Tab pages and m_lTabs are indexed together. AddTab and RemoveTabAt always change both at
        /// the same position.
        /// </summary>
        List<TabInfo> m_lTabs;
        /// <summary>
        /// Set only by Initialize. It decides whether controls are parented by panel1 or by their
        /// tab page, so Initialize must come before AddTab.
        /// </summary>
        bool m_HideTabs;

        public delegate void CreateTabControlHandler(TabInfo tab, bool ControlB);
        public delegate void RefreshTabControlsHandler(TabInfo tab);
        public delegate void ReleaseTabControlsHandler(TabInfo tab);

        public event CreateTabControlHandler CreateTabControl;
        public event RefreshTabControlsHandler RefreshTabControls;
        public event ReleaseTabControlsHandler ReleaseTabControls;
        public event EventHandler SelectedIndexChanged;

        public TabOrLabelControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
            m_lTabs = new List<TabInfo>();
		}

        public void Initialize(bool HideTabs, bool HideLabel, bool TabsOnBottom)
        {
            m_HideTabs = HideTabs;
            if (HideTabs)
            {
                tabControl1.Visible = false;
                panel1.Visible = true;
                if (HideLabel)
                {
                    lblSelected.Visible = false;
                    panel1.Top = 0;
                    // The hidden label's height is given to the panel so that the panel fills the
                    // space.
                    panel1.Height += lblSelected.Height;
                }
                else
                {
                    lblSelected.Visible = true;
                }
            }
            else
            {
                lblSelected.Visible = false;
                panel1.Visible = false;
                if (TabsOnBottom)
                {
                    tabControl1.Alignment = TabAlignment.Bottom;
                    tabControl1.Appearance = TabAppearance.Buttons;
                }
                tabControl1.Visible = true;
            }
        }

        bool m_ShowControlB;

        /// <summary>
        /// Switches between showing ControlA and ControlB for all tabs
        /// </summary>
        public bool ShowAlternateControls
        {
            get { return m_ShowControlB; }
            set
            {
                if (m_ShowControlB != value)
                {
                    // Re-runs the handler to show the other control for the same tab. The flag
                    // keeps SelectedIndexChanged from being raised, since the selection did not
                    // change.
                    m_SwitchingControls = true;
                    m_ShowControlB = value;
                    tabControl1_SelectedIndexChanged(null, null);
                    m_SwitchingControls = false;
                }
            }
        }

        /// <summary>
        /// Gets/returns a snapshot array of the tabs contained within this control.
        /// </summary>
        public TabInfo[] Tabs
        {
            get { return m_lTabs.ToArray(); }
        }
        public int TabCount
        {
            get { return m_lTabs.Count; }
        }

        /// <summary>
        /// Clears all tabs in this control and releases the controls
        /// </summary>
        public void Clear()
        {
            m_ClearingTabs = true;
            // Removing from the end keeps the remaining indexes valid.
            for(int n=m_lTabs.Count-1; n>=0; n--)
            {
                RemoveTabAt(n);
            }
            // m_ClearingTabs makes the handler return early if this raises the change event.
            tabControl1.SelectedIndex = -1; //calls the changed event maybe
            m_ClearingTabs = false;
        }

        /// <summary>
        /// Removes the indicated index
        /// </summary>
        /// <param name="iTab"></param>
        public void RemoveTabAt(int iTab)
        {
            int iOldSel = tabControl1.SelectedIndex;
            // m_IndexChangeRan records whether the TabControl raised its change event during the
            // removal. The outer value is saved and restored for callers such as the SelectedIndex
            // setter.
            bool bOldEvent = m_IndexChangeRan;
            m_IndexChangeRan = false;
            TabInfo ti = m_lTabs[iTab];
            // Needed when tabs are hidden: the controls live in panel1, so removing the page would
            // leave them behind.
            RemoveControls(ti, tabControl1.TabPages[iTab]);
            tabControl1.TabPages.RemoveAt(iTab);
            m_lTabs.RemoveAt(iTab);
            bool bNewEvent = m_IndexChangeRan;
            m_IndexChangeRan = bOldEvent;
            // The handler runs manually only if the selection moved and the TabControl did not
            // raise the event itself.
            if (iOldSel != tabControl1.SelectedIndex)
            {
                //Note: fire this off so that the focus code can be run if the new control has focus...
                if (!bNewEvent)
                {
                    tabControl1_SelectedIndexChanged(null, null);
                }
            }
            // Without a ReleaseTabControls handler this control disposes both controls; otherwise
            // the handler owns them.
            if (ReleaseTabControls == null)
            {
                if (ti.ControlA != null) { ti.ControlA.Dispose(); }
                if (ti.ControlB != null) { ti.ControlB.Dispose(); }
            }
            else
            {
                ReleaseTabControls(ti);
            }
        }

        bool m_IndexChangeRan;
        bool m_ClearingTabs;

        /// <summary>
        /// Adds a tab at the end of the TabPages collection in the tabControl
        /// </summary>
        /// <param name="ti"></param>
        /// <returns></returns>
        public int AddTab(TabInfo ti)
        {
            m_lTabs.Add(ti);
            // Index is the position at add time. It is not renumbered when earlier tabs are
            // removed.
            ti.Index = m_lTabs.Count-1;
            tabControl1.TabPages.Add(ti.TabName);
            TabPage tabp = tabControl1.TabPages[ti.Index];
            tabp.Tag = ti;
            AddControl(ti.ControlA, tabp);
            if (ti.SupportsControlB) { AddControl(ti.ControlB, tabp); }
            // The first tab goes through SelectedIndex so that its control is created and shown
            // even if no change event fires.
            if (ti.Index == 0)
            {
                SelectedIndex = 0;
            }
            return ti.Index;
        }

        private void AddControl(Control c, TabPage tp)
        {
            if (c != null)
            {
                // Controls start hidden; the selection handler shows the one for the current tab.
                c.Visible = false;
                c.Dock = DockStyle.Fill;
                if (m_HideTabs)
                {
                    panel1.Controls.Add(c);
                }
                else
                {
                    tp.Controls.Add(c);
                }
            }
        }

        private void RemoveControls(TabInfo ti, TabPage tp)
        {
            ControlCollection cc;
            if (m_HideTabs)
            {
                cc = panel1.Controls;
            }
            else
            {
                cc = tp.Controls;
            }
            if (ti.ControlA != null) { cc.Remove(ti.ControlA); }
            // ControlB is removed only when SupportsControlB is set, mirroring AddTab, which only
            // adds it then.
            if (ti.SupportsControlB && ti.ControlB != null) { cc.Remove(ti.ControlB); }
        }

        /// <summary>
        /// Causes all the tabs to want redrawing (if they are visible now, they'll do it now; otherwise they'll do it later).
        /// </summary>
        public void AllTabsNeedRefreshing()
        {
            foreach (TabInfo ti in m_lTabs)
            {
                ti.NeedsRefreshing = true;
            }
            // Only the selected tab refreshes now. The others refresh when the handler next
            // selects them.
            if (tabControl1.SelectedIndex >= 0 && RefreshTabControls != null)
            {
                TabInfo ti = SelectedTab;
                RefreshTabControls(ti);
                ti.NeedsRefreshing = false;
            }
        }

        private bool m_SwitchingControls;

        private void tabControl1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Set before the early returns so that callers watching the flag still see that the
            // handler ran.
            m_IndexChangeRan = true;
            if (tabControl1.SelectedIndex < 0) { return; }
            if (m_ClearingTabs) { return; }
            TabInfo ti = (TabInfo)tabControl1.SelectedTab.Tag;
            Control ctrl;
            if (m_HideTabs)
            {
                // With hidden tabs every control shares panel1, so all of them are hidden.
                // Otherwise the tab page hides the other tabs' controls.
                foreach (TabInfo ti2 in m_lTabs)
                {
                    if (ti2.ControlA != null) { ti2.ControlA.Visible = false; }
                    if (ti2.ControlB != null) { ti2.ControlB.Visible = false; }
                }
            }
            else
            {
                if (ti.ControlA != null) { ti.ControlA.Visible = false; }
                if (ti.ControlB != null) { ti.ControlB.Visible = false; }
            }
            if (m_ShowControlB && ti.SupportsControlB)
            {
                // Controls missing at this point are created on demand through CreateTabControl
                // and placed on the selected page.
                if (ti.ControlB == null && CreateTabControl != null)
                {
                    CreateTabControl(ti, true);
                    AddControl(ti.ControlB, tabControl1.SelectedTab);
                }
                ctrl = ti.ControlB;
            }
            else
            {
                if (ti.ControlA == null && CreateTabControl != null)
                {
                    CreateTabControl(ti, false);
                    AddControl(ti.ControlA, tabControl1.SelectedTab);
                }
                ctrl = ti.ControlA;
            }
            if (ti.NeedsRefreshing && RefreshTabControls != null)
            {
                RefreshTabControls(ti);
                ti.NeedsRefreshing = false;
            }
            if (ctrl != null) { ctrl.Visible = true; }
            lblSelected.Text = ti.LabelText;
            if (SelectedIndexChanged != null && !m_SwitchingControls)
            {
                SelectedIndexChanged(this, new EventArgs());
            }
        }

        public int SelectedIndex
        {
            get { return tabControl1.SelectedIndex; }
            set
            {
                bool bOldOverride = m_IndexChangeRan;
                m_IndexChangeRan = false;
                tabControl1.SelectedIndex = value;
                bool bNewOverride = m_IndexChangeRan;
                m_IndexChangeRan = bOldOverride;
                if (!bNewOverride)
                {
                    tabControl1_SelectedIndexChanged(null, null);
                }
                // Focus moves to the shown control only if this control already contained focus.
                if (tabControl1.SelectedIndex >= 0 && this.ContainsFocus)
                {
                    TabInfo ti = SelectedTab;
                    Control ctrl;
                    if (m_ShowControlB && ti.SupportsControlB)
                    {
                        ctrl = ti.ControlB;
                    }
                    else
                    {
                        ctrl = ti.ControlA;
                    }
                    if (ctrl != null && ctrl.Visible && !ctrl.ContainsFocus)
                    {
                        ctrl.Focus();
                    }
                }
            }
        }

        public TabInfo SelectedTab
        {
            get
            {
                if (tabControl1.SelectedIndex < 0) { return null; }
                // Relies on m_lTabs sharing its indexes with the tab pages.
                return m_lTabs[tabControl1.SelectedIndex];
            }
            set
            {
                int iIndex = m_lTabs.IndexOf(value);
                if (iIndex >= 0)
                {
                    SelectedIndex = iIndex;
                }
            }
        }

        public bool SelectByID(Guid TabID)
        {
            int iIndex = IndexOf(TabID);
            if (iIndex != -1)
            {
                SelectedIndex = iIndex;
                return true;
            }
            return false;
        }

        public int IndexOf(Guid TabID)
        {
            for (int n = 0; n < m_lTabs.Count; n++)
            {
                // The first tab with the ID wins; -1 means no match.
                if (m_lTabs[n].ID == TabID) { return n; }
            }
            return -1;
        }

        /// <summary>
        /// A class that defines a tab for display. The guid identifies the tab.
        /// </summary>
        public class TabInfo
        {
            public int Index;
            public string TabName;
            public string LabelText;
            public object Tag;
            public Guid ID;
            public Control ControlA;
            public Control ControlB;
            public bool SupportsControlB;
            public bool NeedsRefreshing;

            /// <summary>
            /// A single-control tab, so ControlB is never shown or created.
            /// </summary>
            public TabInfo(Control c, string TabName, string LabelText, Guid ID)
            {
                ControlA = c;
                this.TabName = TabName;
                this.LabelText = LabelText;
                this.ID = ID;
                SupportsControlB = false;
            }
            /// <summary>
            /// CB may be null; it is then created on first display through CreateTabControl(ti,
            /// true).
            /// </summary>
            public TabInfo(Control CA, Control CB, string TabName, string LabelText, Guid ID)
            {
                ControlA = CA;
                ControlB = CB;
                this.TabName = TabName;
                this.LabelText = LabelText;
                this.ID = ID;
                SupportsControlB = true;
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                    components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TabOrLabelControl));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.lblSelected = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // lblSelected
            // 
            resources.ApplyResources(this.lblSelected, "lblSelected");
            this.lblSelected.BackColor = System.Drawing.SystemColors.Highlight;
            this.lblSelected.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.lblSelected.Name = "lblSelected";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // TabOrLabelControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblSelected);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.panel1);
            this.Name = "TabOrLabelControl";
            this.ResumeLayout(false);

        }
		#endregion
	}
}
