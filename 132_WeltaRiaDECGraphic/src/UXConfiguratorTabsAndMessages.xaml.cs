/*
 * WPF user control that combines a tabs control and a messages panel, separated by a grid
 * splitter, with a toggle button for expanding and collapsing. Most public members pass straight
 * through to the tabs control (ctlTabs) or the messages control (ctlMessages). The constructor
 * fully initializes the tabs from its configuration, preferences and data access. Toggle clicks
 * and limitation double-clicks are re-raised as this control's own events so the hosting
 * configurator can react to them.
 */
using System.Xaml;
using System.Windows;
using System.Collections;
using System.Windows.Controls;
using System.Xml.Serialization;
using System.Windows.Interop;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.ProgrammingPoints;
using WeltaRia.BusinessLogic;

using DecGraphicResources = WeltaRia.DECGraphic.DecGraphicResources;
using Data = WeltaRia.Data;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorTabsAndMessages.xaml
    /// </summary>
	public partial class UXConfiguratorTabsAndMessages : UserControl
	{
        /// <summary>
        /// Set only as the last step of the constructor. Until then, clicks on the toggle are not
        /// forwarded to TabsVisibilityToggled.
        /// </summary>
        private bool m_bInitialized = false;

        public UXConfiguratorTabsAndMessages(ParadigmPlusAppConfig ConfiguratorConfiguration, ZALDETIA.User.clsUser User, ConfiguratorAppObject ConfiguratorApplication, AWindowGroup WindowGroup, Data.IAppDataAccess AppDataAccess, ResourceDictionary CurrentStyles, bool ExpandCollapseToggleChecked, double TabsRelativeWidth, double MessagesRelativeWidth, IDictionary<string, clsPreferences> DimensionPreferences, IDictionary<string, clsPreferences> NonDimensionPreferences, NumericDisplayParameters NumericDisplayParameters, ApplicationPrefs AppPrefs, AProgrammingPoints programmingPoints)
        {
            // Must run first, because it creates the named child controls that every later line
            // uses.
            InitializeComponent();

            ctlTabs.Initialize(ConfiguratorConfiguration, User, ConfiguratorApplication, WindowGroup, AppDataAccess, DimensionPreferences, NonDimensionPreferences, NumericDisplayParameters, AppPrefs, programmingPoints);

            // Styles are optional at construction. Without them, the children keep their default
            // styles until SetStyles is called.
            if (CurrentStyles != null)
            {
                SetStyles(CurrentStyles);
            }

            SetExpandCollapseToggleChecked(ExpandCollapseToggleChecked);

            // Star units split the space by proportion. For example, widths of 2 and 1 give the
            // tabs two thirds and the messages one third.
            windowsFormsHostColumn.Width = new System.Windows.GridLength(TabsRelativeWidth, GridUnitType.Star);
            rowLimitations.Width = new System.Windows.GridLength(MessagesRelativeWidth, GridUnitType.Star);
            m_bInitialized = true;
        }

        public event RoutedEventHandler TabsVisibilityToggled;
        public event MessageEventHandlerWPF LimitationDoubleClick;


        /// <summary>
        /// Applies styles to the messages control, the splitter, the toggle button and then the
        /// tabs. ClearStyles reverses the same set of controls.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            ctlMessages.SetStyles(Styles);
            splTabsMessages.Style = UIHelper.GetStyle(StyleTarget.GridSplitter, "TabsMessages", Styles);
            butTabControl.Style = UIHelper.GetStyle(StyleTarget.TogglePlay, "ExpandCollapse", Styles);

            ctlTabs.SetStyles(Styles);
        }

        public void ClearStyles()
        {
            ctlMessages.ClearStyles();
            splTabsMessages.Style = null;
            butTabControl.Style = null;

            ctlTabs.ClearStyles();
        }

        /// <summary>
        /// IsCollapsed true checks the button and shows a tooltip offering to display the panels.
        /// False leaves it unchecked, and the tooltip offers to collapse them.
        /// </summary>
        public void SetExpandCollapseToggleChecked(bool IsCollapsed)
        {
            butTabControl.IsChecked = IsCollapsed;
            butTabControl.ToolTip = IsCollapsed ? DecGraphicResources.Strings.DisplayTheTabsAndMessages : DecGraphicResources.Strings.CollapseTheTabsAndMessages;
        }

        /// <summary>
        /// Only the tabs control is torn down. The messages control needs no cleanup call here.
        /// </summary>
        public void Destroy()
        {
            ctlTabs.Destroy();
        }

        /// <summary>
        /// Write-only. The value goes straight to the tabs control and is not kept here.
        /// </summary>
        public Data.IAppDataAccess AppDataAccess
        {
            set { ctlTabs.AppDataAccess = value; }
        }

        public AWindowGroup WindowGroup
        {
            set { ctlTabs.WindowGroup = value; }
        }

        /// <summary>
        /// Read from the tabs control each time, so it reflects the tabs' current state.
        /// </summary>
        public TabCustomerPricing CustomerPricingTab
        {
            get { return ctlTabs.CustomerPricingTab; }
        }

        internal void SetCustomerPricingOutput(CustomerPricingOutput output)
        {
            ctlTabs.SetCustomerPricingOutput(output);
        }

        public bool IsUsingCustomerPricing
        {
            get { return ctlTabs.IsUsingCustomerPricing; }
        }

        /// <summary>
        /// The list is handed to the messages control, which decides how to display it.
        /// </summary>
        public void RefreshMessages(ArrayList Messages)
        {
            ctlMessages.RefreshMessages(Messages);
        }

        public void RefreshCurrentTab()
        {
            ctlTabs.RefreshCurrentTab();
        }

        public void SetPreferences(IDictionary<string, clsPreferences> DimensionPreferences, IDictionary<string, clsPreferences> NonDimensionPreferences)
        {
            ctlTabs.SetPreferences(DimensionPreferences, NonDimensionPreferences);
        }

        /// <summary>
        /// With no subscriber to TabsVisibilityToggled, the click does nothing here beyond the
        /// button's own checked change.
        /// </summary>
        private void butTabControl_Click(object sender, RoutedEventArgs e)
        {
            if (m_bInitialized && TabsVisibilityToggled != null)
            {
                TabsVisibilityToggled(sender, e);
            }
        }

        /// <summary>
        /// Re-raised with the same limitations source so hosts of this control can respond without
        /// reaching into ctlMessages.
        /// </summary>
        private void ctlMessages_LimitationDoubleClick(Limitations MessageSource)
        {
            if (LimitationDoubleClick != null)
            {
                LimitationDoubleClick(MessageSource);
            }
        }

		/// <summary>
		/// The two preference calls sync in opposite directions, and both work entirely inside the
		/// tabs control.
		/// </summary>
		public void UpdateConfiguratorPreferences()
		{
			ctlTabs.UpdateConfiguratorPreferences();
		}

		public void UpdateFromConfiguratorPreferences()
		{
			ctlTabs.UpdateFromConfiguratorPreferences();
		}

		#region unit configurator dynamically adding and removing the performance tab

		/// <summary>
		/// This will remove the performance tab and add a new disabled performance tab.
		/// </summary>
		/// <returns>Returns a boolean identifying if the tab was switched.</returns>
		public bool ShowOrHidePerformanceTabForUnitConfigurator(bool Show)
		{
			// The result comes straight from the tabs control.
			return ctlTabs.ShowOrHidePerformanceTabForUnitConfigurator(Show);
		}

		#endregion
	}
}
