/*
 * Decides which configurator tabs the current user and configuration allow, then hosts them in a
 * WPF user control and passes shared state on to them. Initialize stores its dependencies and
 * counts the visible tabs. That count sets Content to nothing, a GroupBoxTabHost or a
 * TabControlTabHost. Initialize then registers the tabs in a fixed order and picks a start tab.
 * CreateTabControl builds each tab from the fields Initialize stored, so Initialize has to run
 * first. The other public members reach the tabs through Content cast to ITabHost and do nothing
 * when there is no host.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia.DECGraphic
{
  /// <summary>
  /// Interaction logic for TabsForUXConfigurator.xaml
  /// </summary>
  public partial class TabsForUXConfigurator : UserControl
  {
    #region Fields

    /// <summary>
    /// Set by Initialize and passed into the tab constructors in CreateTabControl.
    /// </summary>
    ParadigmPlusAppConfig m_oConfiguratorConfiguration;
    clsUser m_oUser;
    ConfiguratorAppObject m_oConfiguratorApplication;
    AProgrammingPoints m_oProgrammingPoints;
    AWindowGroup m_oWindowGroup;
    IAppDataAccess m_oAppDataAccess;
    IDictionary<string, clsPreferences> m_oDimensionPreferences;
    IDictionary<string, clsPreferences> m_oNonDimensionPreferences;
    NumericDisplayParameters m_oNumericDisplayParameters;
    ApplicationPrefs m_oApplicationPrefs;
    /// <summary>
    /// Kept so that a TabPreferences created after SetStyles still receives the styles; ClearStyles
    /// resets it to null.
    /// </summary>
    ResourceDictionary m_oStyles;

    /// <summary>
    /// Set either when CreateTabControl builds the customer pricing tab or by the lazy lookup in
    /// CustomerPricingTab.
    /// </summary>
    TabCustomerPricing m_oCustomerPricingTab;
    TabPromotions m_oPromotionsTab;
    /// <summary>
    /// Cached so that tabs built after SetCustomerPricingOutput still get the current output in
    /// CreateTabControl.
    /// </summary>
    CustomerPricingOutput m_oCustomerPricingOutput;

    /// <summary>
    /// Built early in Initialize because visibility is only known from the built object; null when
    /// hidden, and CreateTabControl hands back these same instances.
    /// </summary>
    TabCustom m_oCustomTab1;
    TabCustom m_oCustomTab2;

    #endregion

    #region Construction

    public TabsForUXConfigurator()
    {
      InitializeComponent();
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Write-only: stores the group for tabs created later and pushes it to every tab the host
    /// already has.
    /// </summary>
    public AWindowGroup WindowGroup
    {
      set
      {
        m_oWindowGroup = value;

        ITabHost oTabHost = Content as ITabHost;
        if (oTabHost != null)
        {
          foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
          {
            oTab.WindowGroup = value;
          }
        }
      }
    }

    /// <summary>
    /// Same pattern as WindowGroup: stored for future tabs and forwarded to existing ones.
    /// </summary>
    public IAppDataAccess AppDataAccess
    {
      set
      {
        m_oAppDataAccess = value;

        ITabHost oTabHost = Content as ITabHost;
        if (oTabHost != null)
        {
          foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
          {
            oTab.AppDataAccess = value;
          }
        }
      }
    }

    /// <summary>
    /// Caches the first non-null result; if no customer pricing tab exists yet, it returns null and
    /// searches again on the next call.
    /// </summary>
    public TabCustomerPricing CustomerPricingTab
    {
      get
      {
        if (m_oCustomerPricingTab == null)
        {
          m_oCustomerPricingTab = GetCustomerPricingTab();
        }

        return m_oCustomerPricingTab;
      }
    }

    /// <summary>
    /// Forwards the output only to the pricing tabs that already exist; tabs made later pick up the
    /// stored value in CreateTabControl.
    /// </summary>
    internal void SetCustomerPricingOutput(CustomerPricingOutput output)
    {
      m_oCustomerPricingOutput = output;
      if (m_oCustomerPricingTab != null)
      {
        m_oCustomerPricingTab.SetCustomerPricingOutput(output);
      }
      if (m_oPromotionsTab != null)
      {
        m_oPromotionsTab.SetCustomerPricingOutput(output);
      }
    }

    /// <summary>
    /// Because promotional pricing requires customer pricing, Initialize effectively sets this to
    /// whether customer pricing is enabled.
    /// </summary>
    public bool IsUsingCustomerPricing
    {
      get;
      private set;
    }

    public void Initialize(ParadigmPlusAppConfig ConfiguratorConfiguration, clsUser User, ConfiguratorAppObject ConfiguratorApplication, AWindowGroup WindowGroup,
      IAppDataAccess AppDataAccess, IDictionary<string, clsPreferences> DimensionPreferences, IDictionary<string, clsPreferences> NonDimensionPreferences,
      NumericDisplayParameters NumericDisplayParameters, ApplicationPrefs AppPrefs, AProgrammingPoints programmingPoints)

    {
      m_oConfiguratorConfiguration = ConfiguratorConfiguration;
      m_oUser = User;
      m_oConfiguratorApplication = ConfiguratorApplication;
      m_oProgrammingPoints = programmingPoints;
      m_oWindowGroup = WindowGroup;
      m_oAppDataAccess = AppDataAccess;
      m_oDimensionPreferences = DimensionPreferences;
      m_oNonDimensionPreferences = NonDimensionPreferences;
      m_oNumericDisplayParameters = NumericDisplayParameters;
      m_oApplicationPrefs = AppPrefs;

      // A null user hides pricing, and so does a user holding the hide right.
      bool bShowPricing = m_oUser != null && !m_oUser.ValidateSecurity("HidePricingInWindowConfigurator");
      bool bShowCustomerPricing = BusinessLogicDEC.IsCustomerPricingEnabled(m_oUser, m_oConfiguratorConfiguration);

      bool bShowDescription = m_oUser != null && m_oUser.ValidateSecurity("ShowDescriptionInWindowConfigurator");
      // The configuration object is dereferenced here, so Initialize needs it non-null;
      // AppDataAccess on the next line must also implement IDataAccess or the cast throws.
      bool bShowPerforamnce = m_oConfiguratorConfiguration.UsePerformanceTabInGraphicDEC;
      bool bShowPreferences = m_oConfiguratorConfiguration.UsePreferencesTab && !((IDataAccess)AppDataAccess).InSunRoomConfigurator;
      bool bShowPromotionalCustomerPricing = bShowCustomerPricing && m_oConfiguratorConfiguration.ShowPromotionalCustomerPricing;

      IsUsingCustomerPricing = bShowCustomerPricing || bShowPromotionalCustomerPricing;

      // Only the count matters for the host choice. Pricing plus Description gives 2 and a
      // TabControlTabHost, pricing alone gives 1 and a GroupBoxTabHost, and none gives no host.
      int iTabCount = 0;
      if (bShowPricing)
        iTabCount++;
      if (bShowCustomerPricing)
        iTabCount++;
      if (bShowDescription)
        iTabCount++;
      if (bShowPerforamnce)
        iTabCount++;
      if (bShowPreferences)
        iTabCount++;
      if (bShowPromotionalCustomerPricing)
        iTabCount++;

      // The custom tab is built only to read TabIsVisible; a hidden one is dropped so later null
      // checks skip it.
      m_oCustomTab1 = new TabCustom(m_oWindowGroup, m_oConfiguratorApplication, m_oUser, m_oProgrammingPoints, GraphicDecDefaultTabOptions.Custom1Tab);
      if (m_oCustomTab1.TabIsVisible)
      {
        iTabCount++;
      }
      else
      {
        m_oCustomTab1 = null;
      }

      m_oCustomTab2 = new TabCustom(m_oWindowGroup, m_oConfiguratorApplication, m_oUser, m_oProgrammingPoints, GraphicDecDefaultTabOptions.Custom2Tab);
      if (m_oCustomTab2.TabIsVisible)
      {
        iTabCount++;
      }
      else
      {
        m_oCustomTab2 = null;
      }

      ITabHost oTabHost;
      // With zero tabs, Content becomes null. Every flag is then false and both custom tabs are
      // null, so none of the AddTab calls below runs against the null host.
      if (iTabCount == 0)
        oTabHost = null;
      else if (iTabCount == 1)
        oTabHost = new GroupBoxTabHost(this);
      else
        oTabHost = new TabControlTabHost(this);

      Content = oTabHost;

      GraphicDecDefaultTabOptions eDefaultTab = m_oConfiguratorConfiguration.DefaultTab;

      // The first tab added is the fallback start tab, and a tab matching the configured
      // DefaultTab overrides it. With Pricing and Description shown and default Description, mode
      // goes from PricingTab to DescriptionTab. With default Performance and that tab not shown,
      // it stays PricingTab.
      GraphicDecDefaultTabOptions? mode = null;

      // The order of these blocks sets tab order: Custom 1, Custom 2, Pricing, Customer Pricing,
      // Description, Performance, Preferences, Promotions.
      if (m_oCustomTab1 != null)
      {
        oTabHost.AddTab(m_oCustomTab1.TabName, GraphicDecDefaultTabOptions.Custom1Tab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.Custom1Tab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.Custom1Tab)
          mode = GraphicDecDefaultTabOptions.Custom1Tab;
      }

      if (m_oCustomTab2 != null)
      {
        oTabHost.AddTab(m_oCustomTab2.TabName, GraphicDecDefaultTabOptions.Custom2Tab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.Custom2Tab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.Custom2Tab)
          mode = GraphicDecDefaultTabOptions.Custom2Tab;
      }

      if (bShowPricing)
      {
        oTabHost.AddTab(DecGraphicResources.Strings.PricingTabName, GraphicDecDefaultTabOptions.PricingTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.PricingTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.PricingTab)
          mode = GraphicDecDefaultTabOptions.PricingTab;
      }

      if (bShowCustomerPricing)
      {
        // A non-empty configured name replaces the resource string for this tab's caption.
        string sTabName = m_oConfiguratorConfiguration.CustomerPricingTabName;
        if (String.IsNullOrEmpty(sTabName))
        {
          sTabName = DecGraphicResources.Strings.CustomerPricingTabName;
        }

        oTabHost.AddTab(sTabName, GraphicDecDefaultTabOptions.CustomerPricingTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.CustomerPricingTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.CustomerPricingTab)
          mode = GraphicDecDefaultTabOptions.CustomerPricingTab;
      }

      if (bShowDescription)
      {
        oTabHost.AddTab(DecGraphicResources.Strings.DescriptionTabName, GraphicDecDefaultTabOptions.DescriptionTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.DescriptionTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.DescriptionTab)
          mode = GraphicDecDefaultTabOptions.DescriptionTab;
      }

      if (bShowPerforamnce)
      {
        oTabHost.AddTab(DecGraphicResources.Strings.PerformanceTabName, GraphicDecDefaultTabOptions.PerformanceTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.PerformanceTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.PerformanceTab)
          mode = GraphicDecDefaultTabOptions.PerformanceTab;
      }

      if (bShowPreferences)
      {
        oTabHost.AddTab(DecGraphicResources.Strings.PreferencesTabName, GraphicDecDefaultTabOptions.PreferencesTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.PreferencesTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.PreferencesTab)
          mode = GraphicDecDefaultTabOptions.PreferencesTab;
      }

      if (bShowPromotionalCustomerPricing)
      {
        oTabHost.AddTab(DecGraphicResources.Strings.PromotionsTabName, GraphicDecDefaultTabOptions.PromotionsTab);
        if (mode == null)
          mode = GraphicDecDefaultTabOptions.PromotionsTab;
        if (eDefaultTab == GraphicDecDefaultTabOptions.PromotionsTab)
          mode = GraphicDecDefaultTabOptions.PromotionsTab;
      }

      // mode is null only when no tab was added, which is also the only case where the host is
      // null.
      if (mode != null)
        oTabHost.InitializeStartTab(mode.Value);
    }

    /// <summary>
    /// Hands teardown to the host; Content itself is left in place.
    /// </summary>
    public void Destroy()
    {
      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        oTabHost.Destroy();
      }
    }

    /// <summary>
    /// Only the tab the host reports as current is refreshed; nothing happens without a host or a
    /// current tab.
    /// </summary>
    public void RefreshCurrentTab()
    {
      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        IUXConfiguratorTab oTab = oTabHost.GetCurrentTab();
        if (oTab != null)
        {
          oTab.Refresh();
        }
      }
    }

    /// <summary>
    /// Pushes new preferences into each existing preferences tab. The m_oDimensionPreferences and
    /// m_oNonDimensionPreferences fields keep the values given to Initialize.
    /// </summary>
    public void SetPreferences(IDictionary<string, clsPreferences> DimensionPreferences, IDictionary<string, clsPreferences> NonDimensionPreferences)
    {
      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
        {
          if (oTab is TabPreferences)
          {
            ((TabPreferences) oTab).SetPreferences(DimensionPreferences, NonDimensionPreferences);
          }
        }
      }
    }

    /// <summary>
    /// Stored before forwarding so a preferences tab created afterwards is built with these styles.
    /// </summary>
    public void SetStyles(ResourceDictionary Styles)
    {
      m_oStyles = Styles;

      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        oTabHost.SetStyles(Styles);
      }
    }

    public void ClearStyles()
    {
      m_oStyles = null;

      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        oTabHost.ClearStyles();
      }
    }

    /// <summary>
    /// Returns null for a type with no case here, and for a custom tab that Initialize dropped as
    /// hidden.
    /// </summary>
    public UserControl CreateTabControl(GraphicDecDefaultTabOptions TabType)
    {
      UserControl oUXTab = null;

      switch (TabType)
      {
      case GraphicDecDefaultTabOptions.PricingTab:
        oUXTab = new TabPricing(m_oWindowGroup, m_oAppDataAccess, m_oConfiguratorApplication, m_oConfiguratorConfiguration, m_oUser);
        break;
      // Replaces the cached reference, so later SetCustomerPricingOutput calls reach this newest
      // instance; it is seeded with the cached output at once.
      case GraphicDecDefaultTabOptions.CustomerPricingTab:
        m_oCustomerPricingTab = new TabCustomerPricing(m_oWindowGroup, m_oAppDataAccess, m_oConfiguratorConfiguration);
        oUXTab = m_oCustomerPricingTab;
        m_oCustomerPricingTab.SetCustomerPricingOutput(m_oCustomerPricingOutput);
        break;
      case GraphicDecDefaultTabOptions.DescriptionTab:
        oUXTab = new TabDescription(m_oWindowGroup, m_oAppDataAccess, m_oConfiguratorApplication);
        break;
      case GraphicDecDefaultTabOptions.PerformanceTab:
        oUXTab = new TabPerformance(m_oWindowGroup, m_oAppDataAccess, m_oConfiguratorApplication);
        break;
      case GraphicDecDefaultTabOptions.PreferencesTab:
        oUXTab = new TabPreferences(m_oWindowGroup, m_oAppDataAccess, m_oConfiguratorConfiguration, m_oDimensionPreferences, m_oNonDimensionPreferences, m_oNumericDisplayParameters, m_oApplicationPrefs, m_oStyles);
        break;
      // Kept in a field for the same reason as the customer pricing tab, so pricing output can be
      // pushed to it later.
      case GraphicDecDefaultTabOptions.PromotionsTab:
        m_oPromotionsTab = new TabPromotions(m_oWindowGroup, m_oAppDataAccess);
        m_oPromotionsTab.SetCustomerPricingOutput(m_oCustomerPricingOutput);
        oUXTab = m_oPromotionsTab;
        break;
      // Custom tabs are not created here; the instances built in Initialize are returned.
      case GraphicDecDefaultTabOptions.Custom1Tab:
        oUXTab = m_oCustomTab1;  
        break;
      case GraphicDecDefaultTabOptions.Custom2Tab:
        oUXTab = m_oCustomTab2;
        break;
      }

      return oUXTab;
    }

    /// <summary>
    /// Asks each preferences tab to write its values back into the configurator preferences.
    /// </summary>
    public void UpdateConfiguratorPreferences()
    {
      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
        {
          if (oTab is TabPreferences)
          {
            ((TabPreferences) oTab).UpdateConfiguratorPreferences();
          }
        }
      }
    }

    /// <summary>
    /// Opposite direction to UpdateConfiguratorPreferences: each preferences tab reloads its
    /// display from the configurator preferences.
    /// </summary>
    public void UpdateFromConfiguratorPreferences()
    {
      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
        {
          if (oTab is TabPreferences)
          {
            ((TabPreferences) oTab).UpdateFromConfiguratorPreferences();
          }
        }
      }
    }

    /// <summary>
    /// Returns true only when a performance tab was found; the search stops at the first one.
    /// </summary>
    public bool ShowOrHidePerformanceTabForUnitConfigurator(bool Show)
    {
      bool bResult = false;

      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        foreach (IUXConfiguratorTab oTab in oTabHost.GetConstituentTabs())
        {
          if (oTab is TabPerformance)
          {
            ((TabPerformance) oTab).ShowOrHideForUnitConfigurator(Show);
            bResult = true;
            break;
          }
        }
      }
      return bResult;
    }

    #endregion

    #region Private Methods

    /// <summary>
    /// Scans the host's tabs for the first TabCustomerPricing; returns null when there is no host
    /// or no such tab.
    /// </summary>
    private TabCustomerPricing GetCustomerPricingTab()
    {
      TabCustomerPricing oTab = null;

      ITabHost oTabHost = Content as ITabHost;
      if (oTabHost != null)
      {
        foreach (IUXConfiguratorTab oUXTab in oTabHost.GetConstituentTabs())
        {
          if (oUXTab is TabCustomerPricing)
          {
            oTab = (TabCustomerPricing) oUXTab;
            break;
          }
        }

      }

      return oTab;
    }

    #endregion
  }
}
