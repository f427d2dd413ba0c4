/*
 * Hosts a tab whose content comes from a plug-in region loaded through the custom UI framework.
 * The constructor packs the window group, app object, user and tab type into CustomTabParameters
 * and lets the framework load the region into TabCustomGrid. It then reads back the tab name and
 * visibility the plug-in may have set. Refresh forwards to the region by publishing
 * CustomConfiguratorTabRefreshEvent with the window group, and only does so when HasSubscribers
 * finds a listener.
 */
using System.Windows.Controls;
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia.DECGraphic.CustomUI;
using WeltaRia.DECGraphic.CustomUIEvents;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabCustom.xaml
    /// </summary>
    public partial class TabCustom : UserControl, IUXConfiguratorTab
    {
        #region Members
        // The region to be manipulated by plugin module.
        private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_oCustomRegion = null;
        private AProgrammingPoints          m_oProgrammingPoints;
        private ConfiguratorAppObject       m_oConfiguratorAppObject;
        private ParadigmPlusAppConfig       m_oConfiguratorAppConfig;
        private clsUser                     m_oUser;
        private GraphicDecDefaultTabOptions m_oTabType;
        #endregion

        #region Properties
        public AWindowGroup WindowGroup { get; set; }
        #endregion

        #region Constructors
        /// <summary>
        /// Only windowGroup and programmingPoints are dereferenced, each after a null check. The
        /// region is set up only when programmingPoints is given and returns a framework.
        /// </summary>
        public TabCustom(AWindowGroup windowGroup, ConfiguratorAppObject appObject, clsUser user, AProgrammingPoints programmingPoints, GraphicDecDefaultTabOptions tabType)
        {
            this.InitializeComponent();

            this.m_oProgrammingPoints = programmingPoints;
            this.WindowGroup = windowGroup;
            this.m_oConfiguratorAppObject = appObject;
            if (windowGroup != null)
            { 
                // Without a window group the app config stays null.
                this.m_oConfiguratorAppConfig = windowGroup.ParadigmPlusAppConfig;
            }
            this.m_oUser = user;
            this.m_oTabType = tabType;
	
			//Initialize tab name and tab visible  
            this.TabName = string.Empty;
            // These defaults stand when there are no programming points or no framework, so such a
            // tab is unnamed and hidden.
            this.TabIsVisible = false;
			
			//Here will set up the custom UI region.	
            if (this.m_oCustomRegion == null && this.m_oProgrammingPoints != null)
	    { 
                ZALDETIA.CustomUIFramework.ABootstrapper customFramework = this.m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                if (customFramework != null)
                { 
                    //set up IConfigurator data transfer object
                    var tabParameters = new CustomTabParameters();
                    tabParameters.WindowGroup = this.WindowGroup;
                    tabParameters.ConfigAppObject = this.m_oConfiguratorAppObject;
                    tabParameters.User = this.m_oUser;
                    tabParameters.TabType = this.m_oTabType;
                    //Initialize the parameter modifiers
                    tabParameters.TabName = string.Empty;
                    tabParameters.Visible = false;
                    this.m_oCustomRegion = customFramework.LoadCustomRegion(this.TabCustomGrid, "TabCustomGrid", tabParameters);
                    // Read only after LoadCustomRegion returns, since that call is where the
                    // region fills in the name and visibility.
                    this.TabName = tabParameters.TabName;
                    this.TabIsVisible = tabParameters.Visible;
                }
            }
        }
        #endregion

        #region Methods
        #region IUXConfiguratorTab Members

        public string TabName { get; set; }

        public bool TabIsVisible { get; set; }

        /// <summary>
        /// Not assigned by the constructor; it stays null until a caller sets it.
        /// </summary>
        public Data.IAppDataAccess AppDataAccess { get; set; }

        public void Refresh()
        {
            // The subscriber check also covers a missing region or aggregator, which keeps the
            // publish below from dereferencing null.
            if (this.HasSubscribers)
            { 
                //Publish the refresh event.
                this.m_oCustomRegion.RegionEventAggregator.GetEvent<CustomConfiguratorTabRefreshEvent>().Publish(this.WindowGroup);
            }
        }

        public bool HasSubscribers
        {
            get
            {
                var retVal = false;
                // When custom tab title is not set, the region object is not created. Checking null instance as a quick fix. 
                if (this.m_oCustomRegion != null && this.m_oCustomRegion.RegionEventAggregator != null)
                {
                    retVal = this.m_oCustomRegion.RegionEventAggregator.GetEvent<CustomConfiguratorTabRefreshEvent>().HasSubscribers;
                }
                return retVal;
            }
        }

        /// <summary>
        /// Nothing is released here; the region is not unloaded.
        /// </summary>
        public void Destroy()
        {
        }

        public void SetStyles(System.Windows.ResourceDictionary Styles)
        {
            //No Styles to Set.
        }

        public void ClearStyles()
        {
            //No Styles to Clear.
        }
        #endregion
        #endregion

    }
}
