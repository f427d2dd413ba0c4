/*
 * A UserControl tab host that shows one tab inside a group box instead of a set of tabs. The tab
 * control is built once by the TabsForUXConfigurator passed in, and it becomes the box's content.
 * Destroy, SetStyles and ClearStyles reach that tab through GetConstituentTabs. That method yields
 * nothing until InitializeStartTab has run, so before then these calls only touch the box and its
 * header.
 */
namespace WeltaRia.DECGraphic {
    using ZALDETIA.CommonLibrary;
    using System.Windows;
    using System.Windows.Controls;
    
    
    /// <summary>
    /// Interaction logic for GroupBoxTabHost.xaml
    /// </summary>
    public partial class GroupBoxTabHost : UserControl, ITabHost {
        
        private TabsForUXConfigurator Host {
            get;
            set;
        }
        
        public GroupBoxTabHost(TabsForUXConfigurator Host) {
            this.InitializeComponent();
            this.Host = Host;
        }
        
        /// <summary>
        /// Only the header text changes, and TabType is not used, so each call overwrites the
        /// previous name.
        /// </summary>
        public void AddTab(string TabName, GraphicDecDefaultTabOptions TabType) {
            this.tbGroupBoxTabHost.Text = TabName;
        }
        
        public void InitializeStartTab(GraphicDecDefaultTabOptions TabType) {
            // Content is created only on the first call, and later calls keep the existing tab
            // whatever TabType they pass.
            if ((this.gbHost.Content == null)) {
                this.gbHost.Content = Host.CreateTabControl(TabType);
            }
        }
        
        /// <summary>
        /// Yields zero or one tab.
        /// </summary>
        public System.Collections.Generic.IEnumerable<IUXConfiguratorTab> GetConstituentTabs() {
            if ((this.gbHost.Content != null)) {
                yield return ((IUXConfiguratorTab)(this.gbHost.Content));
            }
        }
        
        public IUXConfiguratorTab GetCurrentTab() {
            // Returns null while the box is empty.
            return ((IUXConfiguratorTab)(this.gbHost.Content));
        }
        
        public void Destroy() {
            foreach (IUXConfiguratorTab tab in this.GetConstituentTabs()) {
                tab.Destroy();
            }
        }
        
        public void SetStyles(ResourceDictionary Styles) {
            this.gbHost.Style = UIHelper.GetStyle(StyleTarget.GroupBox, "TabHost", Styles);
            this.tbGroupBoxTabHost.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "GroupBoxTabHost", Styles);
            foreach (IUXConfiguratorTab tab in this.GetConstituentTabs()) {
                tab.SetStyles(Styles);
            }
        }
        
        public void ClearStyles() {
            this.gbHost.Style = null;
            this.tbGroupBoxTabHost.Style = null;
            foreach (IUXConfiguratorTab tab in this.GetConstituentTabs()) {
                tab.ClearStyles();
            }
        }
    }
}
