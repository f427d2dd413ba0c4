using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabControlTabHost.xaml
    /// </summary>
    public partial class TabControlTabHost : UserControl, ITabHost
    {
        #region Members
        /// <summary>
        /// Suppresses the SelectionChanged refresh while code, not the user, changes the selected
        /// tab.
        /// </summary>
        private bool m_bSystemTriggeringEvents = false; //to be set to true when the system is programatically idnetifying the tab being viewed.
        private GraphicDecDefaultTabOptions? SelectedTabType;
        #endregion

        #region Properties
        public TabsForUXConfigurator Host { get; set;}
        #endregion

        #region Constructor
        public TabControlTabHost(TabsForUXConfigurator Host)
        {
            this.InitializeComponent();

            this.Host = Host;

            this.tcHost.SelectionChanged +=new SelectionChangedEventHandler(TabControlTabHost_SelectionChanged);
        }
        #endregion

        #region Methods
        /// <summary>
        /// The tab type is kept in Tag and cast back on selection, so every item added must carry a
        /// GraphicDecDefaultTabOptions value.
        /// </summary>
        public void AddTab(string TabName, GraphicDecDefaultTabOptions TabType)
        {
            TabItem t = new TabItem();
            t.Header = TabName;
            t.Tag = TabType;
            tcHost.Items.Add(t);
        }

        /// <summary>
        /// Tab content is created lazily; only the start tab is built here, and it is selected
        /// without being refreshed.
        /// </summary>
        public void InitializeStartTab(GraphicDecDefaultTabOptions TabType)
        {
            //Loop through all the tabs and find the one with the correct type.
            foreach (TabItem t in tcHost.Items)
            {
                GraphicDecDefaultTabOptions type = (GraphicDecDefaultTabOptions)t.Tag;
                if (type == TabType)
                {
                    // Recording the type first means a later SelectionChanged for this same tab
                    // does not refresh it again.
                    this.SelectedTabType = type;
                    if (t.Content == null)
                    { 
                        t.Content = Host.CreateTabControl(TabType);
                    }

                    //This causes the start tab to get the refresh.
                    //Since we're initializing, the user has typically not been looking at another tab.
                    //So when the system programatically selects this tab, we don't want to trigger the refresh procedures.
                    //We're typically doing that anyway through the AppRestart button, which is defaulted to only appear when
                    //the user is using the non-default start tab.
                    m_bSystemTriggeringEvents = true; 
                    // The flag must wrap this assignment, since setting SelectedItem raises
                    // SelectionChanged synchronously.
                    tcHost.SelectedItem = t;
                    m_bSystemTriggeringEvents = false;
                }
            }
        }

        /// <summary>
        /// Only tabs whose content has already been created are returned, so styling and Destroy
        /// skip tabs never opened.
        /// </summary>
        public IEnumerable<IUXConfiguratorTab> GetConstituentTabs()
        {
            foreach (TabItem t in tcHost.Items)
            {
                if (t.Content != null)
                { 
                    yield return (IUXConfiguratorTab)t.Content;
                }
            }
        }

        /// <summary>
        /// Returns null when nothing is selected or the selected tab has not been built yet.
        /// </summary>
        public IUXConfiguratorTab GetCurrentTab()
        {
            IUXConfiguratorTab tab = null;
            TabItem t = (TabItem)tcHost.SelectedItem;
            if (t != null)
            {
                tab = (IUXConfiguratorTab)t.Content;
            }

            return tab;
        }

        /// <summary>
        /// Unhooks the handler before destroying tabs so teardown cannot trigger lazy creation or
        /// refreshes.
        /// </summary>
        public void Destroy()
        {
            this.tcHost.SelectionChanged -= new SelectionChangedEventHandler(TabControlTabHost_SelectionChanged);

            foreach (IUXConfiguratorTab tab in this.GetConstituentTabs())
            {
                tab.Destroy();
            }
        }
        #endregion

        #region Event Handlers
        private void TabControlTabHost_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (m_bSystemTriggeringEvents == false)
            {
                TabItem tSelect = (TabItem)tcHost.SelectedItem;
                if (tSelect != null)
                { 
                    GraphicDecDefaultTabOptions type = (GraphicDecDefaultTabOptions)tSelect.Tag;
                    // Refreshes only when the type actually changes, so reselecting the current
                    // tab does nothing.
                    if ((SelectedTabType == null) || (SelectedTabType.Value != type))
                    {
                        this.SelectedTabType = type;

                        // First visit builds the tab through the host; later visits reuse the same
                        // content.
                        if (tSelect.Content == null)
                        {
                            tSelect.Content = this.Host.CreateTabControl(type);
                        }

                        IUXConfiguratorTab iTab = (IUXConfiguratorTab)tSelect.Content;
                        iTab.Refresh();
                    }
                }
            }
        }
        #endregion

        #region Styles
        /// <summary>
        /// Uses GetStyle and applies custom styles to this control.
        /// </summary>
        /// <param name="Styles">ResourceDictionary containing other Styles</param>
        public void SetStyles(ResourceDictionary Styles)
        {
            this.tcHost.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TabControl, "TabHost", Styles);
            this.tcHost.ItemContainerStyle = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TabItem, "TabHostTab", Styles);

            foreach (IUXConfiguratorTab oTab in GetConstituentTabs())
            {
                oTab.SetStyles(Styles);
            }
        }

        /// <summary>
        /// Clears all set custom styles.
        /// </summary>
        public void ClearStyles()
        {
            this.tcHost.Style = null;
            this.tcHost.ItemContainerStyle = null;
            foreach (IUXConfiguratorTab oTab in GetConstituentTabs())
            {
                oTab.ClearStyles();
            }
        }
        #endregion
    }
}
