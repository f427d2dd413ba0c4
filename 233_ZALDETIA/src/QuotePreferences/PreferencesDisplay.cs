/*
 * Shows and edits quoting preferences in one tab control: product-knowledge answers by preference
 * group, pricing as general values or as a pricing profile, per-brand discount codes and customer
 * list price codes, a disclaimer and touch-time prices. A caller constructs the control and then
 * calls an Initialize overload. Initialize copies the inputs into fields, builds the allowed-brand
 * list, fills each tab and removes the tabs that configuration, security or the show-only flags
 * rule out. Edits are kept in working state until GetUpdatedPreferences validates them and writes
 * them onto the caller's QuotingPreferences. That working state is the cloned preference list, the
 * discount code list views and the current pricing profile. The m_bLoading flag is held true
 * around changes made by code, so the profile combo box and override check box handlers do not
 * treat them as user edits.
 */
using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using DorroTo.PropControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.PrefsGlobalChanges.CustomUI;
using System.Collections.Generic;

namespace ZALDETIA.QuotePreferences
{
  /// <summary>
  /// Most members read fields that only Initialize assigns, so Initialize must run before the tabs
  /// are used or GetUpdatedPreferences is called.
  /// </summary>
  public class PreferencesDisplay : System.Windows.Forms.UserControl
  {
    private User.clsUser m_oUser;
    private CommonLibrary.Quotation.clsQuotation m_oQuote;
    private ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
    private ApplicationObject.clsApplicationObject m_oAppObj;
    /// <summary>
    /// Decides which tabs and pricing rules apply; ParentQuote, ChildQuote and Product are each
    /// handled differently in initialization, profile permissions and saving.
    /// </summary>
    private CommonLibrary.PreferenceTypes m_ePrefType;
    /// <summary>
    /// The caller's preferences object; initialization reads it, and LoadPricingProfiles and
    /// SetMarkupType write its MarkupType.
    /// </summary>
    private CommonLibrary.Preferences.QuotingPreferences m_oPreferences;
    private System.Windows.Forms.ColumnHeader colDiscountCode;
    private System.Windows.Forms.ColumnHeader colDiscountCodeDescription;
    private System.Windows.Forms.ListView lvDiscountCodes;
    private System.Windows.Forms.ColumnHeader colDiscountCodePercentage;
    /// <summary>
    /// Computed once in Initialize; gates validation and saving of the touch-time data in
    /// GetUpdatedPreferences.
    /// </summary>
    private bool m_bTouchTimesVisible;
    private System.Windows.Forms.Button btnDeleteDiscountCode;
    private System.Windows.Forms.Button btnEditDiscountCode;
    private System.Windows.Forms.Panel pnlDiscountCodesBottom;
    private System.Windows.Forms.Panel pnlDiscountCodesTop;
    private System.Windows.Forms.Panel pnlDiscountCodesTab;
    private System.Windows.Forms.TabPage tabPreferences;
    private System.Windows.Forms.TabPage tabDiscountCodes;
    private System.Windows.Forms.TabPage tabCustomerListPriceCodes;
    private System.Windows.Forms.Panel pnlCustomerListPriceCodesTab;
    private System.Windows.Forms.Panel pnlCustomerListPriceCodesTop;
    private System.Windows.Forms.ListView lvCustomerListPriceCodes;
    private System.Windows.Forms.ColumnHeader colCustomerListPriceDiscountCode;
    private System.Windows.Forms.ColumnHeader colCustomerListPriceDiscountCodeDescription;
    private System.Windows.Forms.ColumnHeader colCustomerListPriceDiscountCodePercentage;
    private System.Windows.Forms.Panel pnlCustomerListPriceCodesBottom;
    private System.Windows.Forms.Button btnDeleteCustomerListPriceCode;
    private System.Windows.Forms.Button btnEditCustomerListPriceCode;
    private System.Windows.Forms.HelpProvider helpProvider1;
    private System.Windows.Forms.TabControl tcPrefs;
    private System.Windows.Forms.TabPage tpPrefDefault;
    private DorroTo.PropControl.PropControl propControl1;
    /// <summary>
    /// Brands the user may see, filtered by BrandsAllowed, plus a synthetic all-brands entry with
    /// BrandID -1 that is appended last.
    /// </summary>
    private ZALDETIA.CommonLibrary.Brands.CPBrandList m_lsAllowedBrands;
    /// <summary>
    /// False when the user has the DiscountCodesReadOnly right; the edit and delete handlers then
    /// return at once and their buttons are hidden.
    /// </summary>
    private bool m_bCanEditDiscountCode;
    private System.Windows.Forms.TabPage tabPricing;
    /// <summary>
    /// True while fields and controls are set by code; cmbProfile_SelectedIndexChanged and
    /// chkOverride_CheckedChanged return early while it is set.
    /// </summary>
    private bool m_bLoading;
    /// <summary>
    /// Set when a profile is chosen or the override box is toggled; PricingDataIsDirty reports it
    /// only in profile mode.
    /// </summary>
    private bool m_bPricingDirty;
    private bool m_UseProductGroupDates;
    private ZALDETIA.CommonLibrary.ConfiguratorStruct m_oCS;
    private System.Windows.Forms.ImageList imageList1;
    /// <summary>
    /// Working list of configurator preferences; answers chosen in the property control add,
    /// replace or remove entries here, and GetUpdatedPreferences assigns the list to
    /// ConfiguratorPreferences.
    /// </summary>
    private ZALDETIA.CommonLibrary.Preferences.clsPreferencesList m_alPreferences;
    private System.Collections.ArrayList m_alAvailableColors;
    private System.String m_sCurrentGroupName;
    private System.String m_sCurrentBackendGroupName;
    /// <summary>
    /// Groups loaded for the product-knowledge tab; index i matches tcPrefs tab i, which
    /// tcPrefs_SelectedIndexChanged and RefreshPreferences rely on.
    /// </summary>
    private ZALDETIA.CommonLibrary.PreferenceGroupList m_oGroups;
    /// <summary>
    /// Headers of the group whose tab is selected; InitializeProplist, IsNotFiltered and
    /// OnPropChanged all read this list.
    /// </summary>
    private ZALDETIA.CommonLibrary.clsPrefHeaderList m_lHeaders;
    private System.Collections.Hashtable m_hANameToAVal;
    /// <summary>
    /// Maps each preference object in m_alPreferences to the answer name that is written back to
    /// AnswerName on save; every preference added to the list must also get an entry here.
    /// </summary>
    private System.Collections.Generic.Dictionary<ZALDETIA.CommonLibrary.Preferences.clsPreferences, string> m_oPreferenceActualAnswers;
    private System.Guid m_gClientID;
    /// <summary>
    /// Brand IDs passed in by the caller; null means every brand returned by GetAllBrands is
    /// allowed.
    /// </summary>
    private System.Collections.Generic.List<int> m_lBrandsAllowed;
    private int m_iCurrentBrandID;
    private const string SEC_USER_CPCUSER = "CPCUser";
    private const string SEC_USER_CORPORATEACCOUNTUSER = "CorporateAccountUser";
    private System.Windows.Forms.TabPage tabPageDisclaimer;
    private System.Windows.Forms.TextBox textBoxDisclaimer;
    private System.String m_sDisclaimer;
    /// <summary>
    /// Both permissions are set only when pricing profiles are enabled and otherwise stay false.
    /// </summary>
    private bool m_bCanAssignPricingProfiles;
    private bool m_bCanOverridePricingProfileValues;
    /// <summary>
    /// All enabled profiles of the user, or an empty list when the user may not assign profiles.
    /// </summary>
    private System.Collections.Generic.List<ZALDETIA.CommonLibrary.Preferences.PricingProfile> m_oAllUserPricingProfiles;
    /// <summary>
    /// The subset of m_oAllUserPricingProfiles with the current markup type, possibly plus the
    /// current profile, sorted by name and bound to cmbProfile.
    /// </summary>
    private System.Collections.Generic.List<ZALDETIA.CommonLibrary.Preferences.PricingProfile> m_oPricingProfiles;
    /// <summary>
    /// Profile applied to these preferences; null means none, and Overridden marks values edited
    /// away from the stored profile.
    /// </summary>
    private ZALDETIA.CommonLibrary.Preferences.PricingProfile m_oCurrentPricingProfile;
    private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
    private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_oCustomRegion;
    /// <summary>
    /// ID of a current profile that FilterPricingProfilesByType had to append to the list; choosing
    /// it again in the combo box keeps the in-memory object instead of reloading it.
    /// </summary>
    private int m_iOriginalPricingProfileID;
    private System.Windows.Forms.TabPage tabPageTouchTimes;
    private ZALDETIA.GeneralUI.TouchTimePricingControl touchTimePricingControl1;
    private System.Windows.Forms.TabControl tcDiscountCodes;
    private System.Windows.Forms.TabPage tbpDCDefault;
    private System.Windows.Forms.TabControl tcCustomerListPriceCodes;
    private System.Windows.Forms.TabPage tbpDefault;
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Panel pnlOption;
    private System.Windows.Forms.RadioButton radioYes;
    private System.Windows.Forms.Label lblPricingProfile;
    private System.Windows.Forms.RadioButton radioNo;
    private System.Windows.Forms.ErrorProvider errorProviderPrefs;
    private System.Windows.Forms.Panel pnlProfileSelectOverride;
    private System.Windows.Forms.CheckBox chkOverride;
    private System.Windows.Forms.ComboBox cmbProfile;
    private System.Windows.Forms.Label lblProfile;
    private System.Windows.Forms.Panel pnlProfileDetail;
    private System.Windows.Forms.Panel pnlProfileSelect;
    private System.Windows.Forms.Panel pnlOverride;
    private PricingProfileGroupsControl pricingProfileGroupsControl;
    private GeneralPricingPreferencesControl generalPricingPreferencesControl;
    public System.Windows.Forms.TabControl tcPreferencesAll;
    private System.Windows.Forms.Panel pnlCustomButtons;

    #region TabPage Events
    /// <summary>
    /// Both discount-code tabs share m_lvDiscountCodes, so entering either tab re-runs its sub-tab
    /// handler to point that field at the visible list view before edit or delete is used.
    /// </summary>
    private void tcPreferencesAll_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (this.tcPreferencesAll.SelectedTab != null)
      {
        if (this.tcPreferencesAll.SelectedTab.Equals(tabCustomerListPriceCodes))
        {
          this.tcCustomerListPriceCodes_SelectedIndexChanged(null, new EventArgs());
        }
        else if (this.tcPreferencesAll.SelectedTab.Equals(tabDiscountCodes))
        {
          this.tcDiscountCodes_SelectedIndexChanged(null, new EventArgs());
        }
        else if (this.tcPreferencesAll.SelectedTab.Equals(tabPricing))
        {
          // Only a warning: an expired current profile stays assigned, and
          // RefreshPricingProfilesUI has already shown radioNo for it.
          if (m_oCurrentPricingProfile != null && !m_oCurrentPricingProfile.IsActiveToday())
          {
            // The caption comes from ParentForm, so the control must be hosted on a form when the
            // pricing tab is selected.
            ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.TheCurrentPricingProfileIsExpired, this.ParentForm.Text, MessageBoxButtons.OK);
          }
        }
      }
    }
    #endregion

    #region Pricing Profile Events
    private void radioYes_CheckedChanged(object sender, EventArgs e)
    {
      UpdateUIForProfileYesNoSelection();
    }

    private void radioNo_CheckedChanged(object sender, EventArgs e)
    {
      UpdateUIForProfileYesNoSelection();
    }

    /// <summary>
    /// Yes shows the profile groups control and hides the general values; the select/override panel
    /// appears only when there is a profile to pick or the current profile may be overridden. No
    /// shows the general pricing control and hides the profile panels. With neither radio checked
    /// nothing changes.
    /// </summary>
    private void UpdateUIForProfileYesNoSelection()
    {
      if (radioYes.Checked)
      {
        // Example: no profiles of this markup type, a current profile, but no override right gives
        // false, so the panel is hidden.
        pnlProfileSelectOverride.Visible = (m_oPricingProfiles.Count > 0 || (m_oCurrentPricingProfile != null && m_bCanOverridePricingProfileValues));
        generalPricingPreferencesControl.Visible = false;
        pricingProfileGroupsControl.Visible = true;
      }
      else if (radioNo.Checked)
      {
        //Hide the profile select and override pnl
        pnlProfileSelectOverride.Visible = false;

        //Hide the profile values pnl
        generalPricingPreferencesControl.Visible = true;
        pricingProfileGroupsControl.Visible = false;
      }
    }

    /// <summary>
    /// Applies a profile the user picked. If the current profile is overridden or not in the
    /// filtered list, the user must confirm losing it; declining resets the selection. Setting
    /// SelectedIndex to -1 re-enters this handler, which then stops at the index check.
    /// </summary>
    private void cmbProfile_SelectedIndexChanged(object sender, EventArgs e)
    {
      if (!m_bLoading)
      {
        if (cmbProfile.SelectedIndex > -1)
        {
          //Need to confirm the override if the current pricing profile is overriden
          bool bConfirmedConfirmLoss = false;

          // Example: current profile ID 12 not overridden and absent from m_oPricingProfiles gives
          // a Count of 0, so confirmation is asked even though nothing was overridden.
          if (m_oCurrentPricingProfile != null && ((m_oCurrentPricingProfile.Overridden == true) || (m_oPricingProfiles.Count(x => x.ProfileID == m_oCurrentPricingProfile.ProfileID) == 0)))
          {
            if (ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.SelectingANewPricingProfileWillOverrideTheCurrent, this.ParentForm.Text, MessageBoxButtons.YesNo, null, false, this.ParentForm) == DialogResult.No)
            {
              //Clear the profile combobox selection
              cmbProfile.SelectedIndex = -1;

              return;
            }

            bConfirmedConfirmLoss = true;
          }

          //Uncheck the override checkbox
          chkOverride.Checked = false;

          //Set the new pricing profile
          PricingProfile oNewProfile = cmbProfile.SelectedItem as PricingProfile;

          // A ProfileID of 0 is never applied.
          if ((oNewProfile != null) && (oNewProfile.ProfileID != 0))
          {
            // Reselecting the same, not overridden profile without a confirmation changes nothing;
            // any other case replaces the current profile.
            if ((bConfirmedConfirmLoss == true) || (m_oCurrentPricingProfile == null)
              || ((m_oCurrentPricingProfile.Overridden == true) || (oNewProfile.ProfileID != m_oCurrentPricingProfile.ProfileID)))
            {
              m_oCurrentPricingProfile = oNewProfile;

              // Profiles other than the one appended during filtering are fetched again from the
              // data store by ID, so m_oCurrentPricingProfile then holds the returned object, not
              // the list item.
              if (m_oCurrentPricingProfile.ProfileID != m_iOriginalPricingProfileID)
              {
                m_oCurrentPricingProfile = m_oAppObj.DataAccess.GetPricingProfile(oNewProfile.ProfileID);
              }
              // The groups control is rebuilt from the new profile's groups and markup type; the
              // override box was cleared above, so its handler has already made the values
              // read-only.
              pricingProfileGroupsControl.Visible = true;

              //Build the values with the new profile and revert to overriden false
              pricingProfileGroupsControl.Initialize(m_oAppObj, m_oUser, m_lsAllowedBrands, m_oCurrentPricingProfile.ProfilePreferenceGroups, true);
              pricingProfileGroupsControl.SetMarkupType(m_oCurrentPricingProfile.MarkupType);
              // Marks the change so PricingDataIsDirty reports it in profile mode.
              m_bPricingDirty = true;
            }
          }
        }
      }
    }

    /// <summary>
    /// Checked makes the profile values editable and unchecked makes them read-only; either way the
    /// pricing is marked dirty. It is ignored while loading, so RefreshPricingProfilesUI can set
    /// the box without dirtying.
    /// </summary>
    private void chkOverride_CheckedChanged(object sender, EventArgs e)
    {
      //do nothing if we're loading
      if (m_bLoading) { return; }

      if (chkOverride.Checked)
      {
        //Allow the values to be editable and ready to save if necessary
        pricingProfileGroupsControl.SetReadOnlyState(false);
      }
      else
      {
        //Set the values to be read-only
        pricingProfileGroupsControl.SetReadOnlyState(true);
      }
      m_bPricingDirty = true;
    }

    /// <summary>
    /// Any value edit in the profile groups control turns the current profile into an overridden
    /// one and clears the combo selection. ClearPricingProfile reads m_oCurrentPricingProfile
    /// directly, so a current profile must be set when this fires.
    /// </summary>
    private void profileControl_ValueChanged(object sender, EventArgs e)
    {
      ClearPricingProfile();
    }
    #endregion Pricing Profile Events


    public PreferencesDisplay()
    {
      // This call is required by the Windows.Forms Designer.
      InitializeComponent();
    }

    /// <summary>
    /// Uses the full overload with both show-only flags off and no programming points, so no custom
    /// buttons region is loaded.
    /// </summary>
    public void Initialize(ApplicationObject.clsApplicationObject AppObject, ZALDETIA.CommonLibrary.ConfiguratorStruct oCS, CommonLibrary.PreferenceTypes PrefType, CommonLibrary.Quotation.clsQuotation Quote, bool ShowCustomerListPriceCodes, CommonLibrary.Preferences.QuotingPreferences Preferences, CommonLibrary.NameValue.DiscountCodeList AllDiscountCodes, System.Guid ClientID, System.Collections.Generic.List<int> BrandsAllowed)
    {
      this.Initialize(AppObject, oCS, PrefType, Quote, ShowCustomerListPriceCodes, Preferences, AllDiscountCodes, ClientID, BrandsAllowed, false, false, null);
    }

    /// <summary>
    /// Runs the full overload with a null quote whatever the object argument holds, so the
    /// touch-time tab is removed and the custom region gets no quote.
    /// </summary>
    public void Initialize(ApplicationObject.clsApplicationObject AppObject, ZALDETIA.CommonLibrary.ConfiguratorStruct oCS, CommonLibrary.PreferenceTypes PrefType, object p, bool ShowCustomerListPriceCodes, CommonLibrary.Preferences.QuotingPreferences Preferences, CommonLibrary.NameValue.DiscountCodeList AllDiscountCodes, System.Guid ClientID, System.Collections.Generic.List<int> BrandsAllowed, AProgrammingPoints programmingPoints)
    {
      this.Initialize(AppObject, oCS, PrefType, null, ShowCustomerListPriceCodes, Preferences, AllDiscountCodes, ClientID, BrandsAllowed, false, false, programmingPoints);
    }

    /// <summary>
    /// Keeps m_bLoading true throughout. Fields are assigned first, then permissions and brands,
    /// then the product-knowledge, pricing and discount code tabs are filled. After that, tabs are
    /// removed and the custom region is loaded. The pricing tab setup reads the permissions and the
    /// discount code setup reads m_lsAllowedBrands, so this order is needed.
    /// </summary>
    public void Initialize(ApplicationObject.clsApplicationObject AppObject, ZALDETIA.CommonLibrary.ConfiguratorStruct oCS, CommonLibrary.PreferenceTypes PrefType, CommonLibrary.Quotation.clsQuotation Quote, bool ShowCustomerListPriceCodes, CommonLibrary.Preferences.QuotingPreferences Preferences, CommonLibrary.NameValue.DiscountCodeList AllDiscountCodes, System.Guid ClientID, System.Collections.Generic.List<int> BrandsAllowed, bool bShowPKPrefsOnly, bool bShowPricingPrefsOnly, AProgrammingPoints programmingPoints)
    {
      m_bLoading = true;

      m_oPreferences = Preferences;
      m_oAppObj = AppObject;
      m_oCS = oCS;
      m_ePrefType = PrefType;
      m_oQuote = Quote;
      // User and AppConfig come from the application object, so AppObject must not be null.
      m_oUser = m_oAppObj.User;
      m_oAppConfig = m_oAppObj.AppConfig;
      m_gClientID = ClientID;
      m_lBrandsAllowed = BrandsAllowed;

      m_lsAllowedBrands = new CPBrandList();
      // Example: a ParentQuote gets assign rights even without the CanAssignPricingProfiles right,
      // unless the user is a manufacturer; override rights exist only for ChildQuote with
      // CanOverridePricingProfileValues.
      if (EnablePricingProfiles)
      {
        //Set some bool values
        m_bCanAssignPricingProfiles = (m_ePrefType == CommonLibrary.PreferenceTypes.ParentQuote || m_oUser.ValidateSecurity("CanAssignPricingProfiles")) && !m_oUser.Manufacturer;
        m_bCanOverridePricingProfileValues = (m_ePrefType == CommonLibrary.PreferenceTypes.ChildQuote) && m_oUser.ValidateSecurity("CanOverridePricingProfileValues");
      }

      m_oProgrammingPoints = programmingPoints;

      // Null BrandsAllowed takes every brand; otherwise only brands whose BrandID is in the list
      // are kept, in GetAllBrands order.
      if (m_lBrandsAllowed == null)
      {
        m_lsAllowedBrands = m_oAppObj.DataAccess.GetAllBrands(true);
      }
      else
      {
        foreach (CPBrand oBrand in m_oAppObj.DataAccess.GetAllBrands(true))
        {
          if (m_lBrandsAllowed.Contains(oBrand.BrandID))
          {
            m_lsAllowedBrands.Add(oBrand);
          }
        }
      }

      //Used to add an all brands value
      m_lsAllowedBrands.Add(new CPBrand() { BrandID = -1, DisplayName = PrefsGlobalChangesResources.Strings.AllBrands, Status = BrandStatus.Active });

      //loads the tabs of the Quoting Preferences form
      this.InitializePKPreferencesTab(true);
      // Pricing runs after the product-knowledge tab and before discount codes.
      // InitializeDiscountCodesTab walks m_lsAllowedBrands including the -1 entry, which gets a
      // tab only if AllDiscountCodes.ContainsBrand(-1) is true.
      this.InitializePricingTab();
      this.InitializeDiscountCodesTab(ShowCustomerListPriceCodes, AllDiscountCodes);

      //These are the three cases for special prefs
      if (bShowPKPrefsOnly)
      {
        // Product-knowledge-only mode keeps just the preferences tab, even if pricing and discount
        // code setup above left their tabs in place.
        this.tcPreferencesAll.TabPages.Remove(tabPricing);
        this.tcPreferencesAll.TabPages.Remove(tabDiscountCodes);
        this.tcPreferencesAll.TabPages.Remove(tabCustomerListPriceCodes);
        this.tcPreferencesAll.TabPages.Remove(tabPageDisclaimer);
        this.tcPreferencesAll.TabPages.Remove(tabPageTouchTimes);
      }
      else if (bShowPricingPrefsOnly)
      {
        // Pricing-only mode keeps just the pricing tab, if InitializePricingTab did not already
        // remove it.
        this.tcPreferencesAll.TabPages.Remove(tabPreferences);
        this.tcPreferencesAll.TabPages.Remove(tabDiscountCodes);
        this.tcPreferencesAll.TabPages.Remove(tabCustomerListPriceCodes);
        this.tcPreferencesAll.TabPages.Remove(tabPageDisclaimer);
        this.tcPreferencesAll.TabPages.Remove(tabPageTouchTimes);
      }
      else
      {
        // The customer list price tab is hidden by this setting for every type except ParentQuote;
        // InitializeDiscountCodesTab may already have removed it.
        if (m_oAppConfig.HidePreferencesCustomerListPriceCodes && (PrefType != CommonLibrary.PreferenceTypes.ParentQuote))
        {
          this.tcPreferencesAll.TabPages.Remove(this.tabCustomerListPriceCodes);
        }

        // With client disclaimers in use the disclaimer tab is dropped here, whatever the pricing
        // tab setup decided.
        if (m_oAppConfig.UseClientDisclaimers)
        {
          this.tcPreferencesAll.TabPages.Remove(this.tabPageDisclaimer);
        }

        // Touch-time prices show only for a Pad child quote when touch times are configured and
        // enabled, a security right is named, and the user holds that right.
        m_bTouchTimesVisible = m_oQuote != null
                      && m_oQuote.ChildType == CommonLibrary.Quotation.ChildQuoteTypes.Pad
                      && m_oAppObj.AppConfig.TouchTimeConfiguration != null
                      && m_oAppObj.AppConfig.TouchTimeConfiguration.Enabled
                      && !string.IsNullOrEmpty(m_oAppObj.AppConfig.TouchTimeConfiguration.Security)
                      && m_oAppObj.User.ValidateSecurity(m_oAppObj.AppConfig.TouchTimeConfiguration.Security);

        #region Load Touch Time Prices Tab
        if (!m_bTouchTimesVisible)
        {
          this.tcPreferencesAll.TabPages.Remove(this.tabPageTouchTimes);
        }
        else
        {
          if (m_oQuote != null)
          {
            int iLicenseID = 0;

            // The license is looked up only in the User context; any other context passes 0.
            if (AppObject.User.UserContext == CommonLibrary.UserContexts.User)
            {
              iLicenseID = m_oAppObj.DataAccess.GetLicenseIDForClient(m_oQuote.ClientID, CommonLibrary.LicensedModules.TouchTime.ToString());
            }

            this.touchTimePricingControl1.Initialize(null, m_oQuote, m_oAppObj, false, false, false, iLicenseID, false, false);
          }
        }
        #endregion
      }

      #region Custom Buttons
      // The custom region is loaded into pnlCustomButtons and shares the quote, the preferences
      // and the main tab control. When it raises PreferencesChangedByCustomEvent,
      // RefreshPreferences reloads the affected tab.
      if (programmingPoints != null)
      {
        ABootstrapper bootstrapper = programmingPoints.GetCustomUIFrameworkInstance();
        if (bootstrapper != null)
        {
          this.pnlCustomButtons.Controls.Clear();
          PreferencesChangedByCustomParameters PreferencesChangedByCustomParameters = new PreferencesChangedByCustomParameters(m_oQuote, m_oPreferences, this.tcPreferencesAll);
          m_oCustomRegion = bootstrapper.LoadCustomRegion(this.pnlCustomButtons, "CustomPreferencesDisplay", PreferencesChangedByCustomParameters);
          m_oCustomRegion.RegionEventAggregator.GetEvent<PreferencesChangedByCustomEvent>().Subscribe(this.RefreshPreferences);
        }
      }
      #endregion

      // Cleared only after every tab is built, so handlers fired by the setup above ran in loading
      // mode.
      m_bLoading = false;
    }

    /// <summary>
    /// Reloads only the tab that is selected when the custom region reports a change, matched by
    /// its visible text. Product Knowledge reloads groups and answers without adding sub-tabs.
    /// Pricing rebuilds the pricing tab and applies the markup type from the parameters.
    /// </summary>
    public void RefreshPreferences(PreferencesChangedByCustomParameters param)
    {
      if (param.PreferencesChanged)
      {
        string name = param.PrefTabControl.SelectedTab.Text;

        if (name == "Product Knowledge")
        {
          // With bLoadTabs false the groups and working preferences are reloaded but the property
          // control is not refilled; the lines below do that for the selected sub-tab.
          this.InitializePKPreferencesTab(false);

          // InitializePKPreferencesTab resets the current group to the first one, so the group of
          // the selected sub-tab is restored before InitializeProplist.
          m_lHeaders = m_oGroups[this.tcPrefs.SelectedIndex].Headers;
          m_sCurrentGroupName = m_oGroups[this.tcPrefs.SelectedIndex].GroupName;
          m_iCurrentBrandID = m_oGroups[this.tcPrefs.SelectedIndex].BrandID;
          m_sCurrentBackendGroupName = m_oGroups[this.tcPrefs.SelectedIndex].BackendName;

          this.InitializeProplist();
        }
        else if (name == "Pricing")
        {
          this.InitializePricingTab();
          this.SetMarkupType(param.Preferences.MarkupType);
        }
      }
    }

    /// <summary>
    /// Validates and then writes everything back to oPreferences. It returns false with
    /// sErrorMessage set and the failing tab selected when the pricing values or touch times are
    /// invalid. Pricing values are written into oPreferences by the active pricing control during
    /// validation.
    /// </summary>
    public bool GetUpdatedPreferences(ref QuotingPreferences oPreferences, ref string sErrorMessage) 
    {
      sErrorMessage = string.Empty;

      //Validate general pricing preferences and assign them
      if (!this.GetGeneralPricingPreferences(oPreferences, ref sErrorMessage))
      {
        this.tcPreferencesAll.SelectedTab = this.tabPricing;
        return false;
      }

      //Validate and assign the touch time data
      if (m_bTouchTimesVisible)
      {
        if (!this.touchTimePricingControl1.ValidateData(ref sErrorMessage))
        {
          this.tcPreferencesAll.SelectedTab = this.tabPageTouchTimes;
          return false;
        }
      }

      //Assign the price preferences and ensure the existing markup type is set
      if (m_ePrefType == ZALDETIA.CommonLibrary.PreferenceTypes.Product)
      {
        // For Product and ChildQuote each AnswerName is replaced by the answer name stored in
        // m_oPreferenceActualAnswers; other types keep the display text set by OnPropChanged. The
        // indexer throws if a preference has no entry there.
        foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences item in m_alPreferences)
        {
          item.AnswerName = m_oPreferenceActualAnswers[item];
        }        
      }
      else if (m_ePrefType == PreferenceTypes.ChildQuote)
      {
        foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences item in m_alPreferences)
        {
          item.AnswerName = m_oPreferenceActualAnswers[item];
        }
        if (m_bTouchTimesVisible)
        {
          this.touchTimePricingControl1.SaveData(oPreferences);
        }

        if (m_oQuote != null)
        {
          // A child quote keeps the markup type that came from the quote's dealer point.
          oPreferences.MarkupTypeFromDealerPoint = m_oQuote.MarkupTypeFromDealerPoint;
        }
      }

      // The disclaimer text box is read on every save, trimmed, even when the disclaimer tab was
      // removed.
      m_sDisclaimer = this.textBoxDisclaimer.Text.Trim();


      // The discount lists are assigned before GenerateDiscountCodes runs, which clears and
      // refills these same list objects in place. oPreferences therefore ends up with the codes
      // currently shown in the list views.
      oPreferences.ConfiguratorPreferences = m_alPreferences;
      oPreferences.DiscountCodes = m_alDiscountCodes;
      oPreferences.CustomerListPriceCodes = m_alCustomerListPriceCodes;
      oPreferences.Disclaimer = m_sDisclaimer;

      this.GenerateDiscountCodes();

      return true;
    }

    /// <summary>
    /// Gets the updated preferences from the quote and the pricing profile (if set)
    /// </summary>
    /// <param name="updatedPreferences">The updatedPreferences</param>
    /// <param name="errorMessage">Returns error message if applicable</param>
    /// <param name="pricingProfile">The pricing profile if set</param>
    public bool GetUpdatedPreferences(ref QuotingPreferences updatedPreferences, ref string errorMessage, out PricingProfile pricingProfile)
    {
      // A new profile object is always returned; the code below fills it from the current profile
      // and the edited values.
      pricingProfile = new PricingProfile();

      // Profile rules apply only when the pricing tab survived the tab removals and the user may
      // assign or override profiles.
      bool bCanEditProfile = this.HasPricingTab && (m_bCanAssignPricingProfiles || m_bCanOverridePricingProfileValues);

      // You can't save if the current profile is not set
      if (bCanEditProfile)
      {
        if (m_oCurrentPricingProfile == null)
        {
          errorMessage = PrefsGlobalChangesResources.Strings.YouMustChooseAPricingProfile;
          return false;
        }

        // Overridden values can be kept only with the override box checked. The message tells the
        // user to pick a profile when one can be chosen, otherwise to tick the override.
        if ((m_oCurrentPricingProfile.Overridden == true) && (chkOverride.Checked == false) && m_bCanOverridePricingProfileValues)
        {
          if ((m_bCanAssignPricingProfiles == true) || cmbProfile.Enabled && (m_oPricingProfiles.Count > 0))
          {
            //the profile values are overridden but the override option is not checked
            errorMessage = PrefsGlobalChangesResources.Strings.YouMustChooseAPricingProfileOrSelectOverridePricingProfileValues;
          }
          else
          {
            errorMessage = PrefsGlobalChangesResources.Strings.YouMustSelectTheOverridePricingProfileValues;
          }
          return false;
        }
      }

      //Keep the caller's preferences object, or take the new profile's general preferences
      updatedPreferences = updatedPreferences ?? pricingProfile.ProfilePreferenceGroups.GeneralPreferences;

      //Get the updated preferences
      if (!this.GetUpdatedPreferences(ref updatedPreferences, ref errorMessage))
      {
        // errorMessage is set by the other overload in this case.
        return false;
      }

      //Verify the pricing type (if it switched while they where doing stuff)
      if (updatedPreferences.MarkupType != m_oCurrentPricingProfile.MarkupType)
      {
        errorMessage = PrefsGlobalChangesResources.Strings.YouMustChooseAPricingProfileThatIsTheSamePricingTypeAsTheResourceItsBeingAssignedTo;
        return false;
      }

      //Set the profile groups -- if there are some and the user can do override stuff while the overrides are set
      if (bCanEditProfile && m_oCurrentPricingProfile.Overridden)
      {
        PricingProfilePreferenceGroups profileGroups = pricingProfileGroupsControl.GetProfilePreferenceGroups();
        if (profileGroups == null) return false;
        pricingProfile.ProfilePreferenceGroups = profileGroups;
      }

      //Set the profile id
      if (!this.HasPricingTab || !m_oCurrentPricingProfile.Overridden)
      {
        pricingProfile.ProfileID = m_oCurrentPricingProfile.ProfileID;
        updatedPreferences.PricingProfileID = m_oCurrentPricingProfile.ProfileID;
        pricingProfile.ProfilePreferenceGroups = m_oCurrentPricingProfile.ProfilePreferenceGroups;
      }

      //Set some basic values
      pricingProfile.Name = m_oCurrentPricingProfile.Name;
      pricingProfile.MarkupType = m_oCurrentPricingProfile.MarkupType;
      pricingProfile.StartDate = m_oCurrentPricingProfile.StartDate;
      pricingProfile.EndDate = m_oCurrentPricingProfile.EndDate;

      //Setup the preferences object -- set it again so any changes to the updatedPreferences object are set
      pricingProfile.ProfilePreferenceGroups.GeneralPreferences = updatedPreferences;

      //Set the overridden status
      pricingProfile.Overridden = m_oCurrentPricingProfile.Overridden;

      // The returned profile always carries the current profile's name, markup type, dates and
      // overridden flag, with updatedPreferences as its general preferences.
      return true;
    }

    /// <summary>
    /// True only when profiles are enabled for this preference type and the Yes radio is checked;
    /// this decides which pricing control is read and which dirty flag is reported.
    /// </summary>
    public bool IsPricingProfile()
    {
      return this.EnablePricingProfiles && radioYes.Checked;
    }

    /// <summary>
    /// Delegates validation and assignment to the pricing control that is active, passing whether
    /// the pricing tab is present.
    /// </summary>
    bool GetGeneralPricingPreferences(ZALDETIA.CommonLibrary.Preferences.QuotingPreferences oPreferences, ref string sErrorMessage)
    {
      if (!IsPricingProfile())
      {
        return generalPricingPreferencesControl.GetUpdatedPricingPreferences(oPreferences, ref sErrorMessage, HasPricingTab);
      }
      else
      {
        return pricingProfileGroupsControl.GetUpdatedQuotePreferences(oPreferences, ref sErrorMessage, HasPricingTab);
      }
    }

    /// <summary>
    /// Reports whether the pricing tab is still in the main tab control after the removals during
    /// initialization.
    /// </summary>
    bool HasPricingTab
    {
      get { return tcPreferencesAll.TabPages.Contains(this.tabPricing); }
    }

    /// <summary>
    /// False before Initialize, since m_oAppConfig is null, and for any type other than ParentQuote
    /// or ChildQuote.
    /// </summary>
    bool EnablePricingProfiles
    {
      get { return ((m_oAppConfig == null) ? false : m_oAppConfig.EnablePricingProfiles) && ((m_ePrefType == CommonLibrary.PreferenceTypes.ChildQuote) || (m_ePrefType == CommonLibrary.PreferenceTypes.ParentQuote)); }
    }

    public int TabCount
    {
      get { return this.tcPreferencesAll.TabCount; }
    }

    /// <summary>
    /// In general mode the general control's flag is reported. In profile mode a profile pick or
    /// override toggle counts as well as edits in the groups control.
    /// </summary>
    public bool PricingDataIsDirty
    {
      get
      {
        if (!IsPricingProfile())
        {
          return generalPricingPreferencesControl.PricingDataIsDirty;
        }
        else
        {
          return m_bPricingDirty || pricingProfileGroupsControl.IsDirty;
        }
      }
    }

    /// <summary>
    /// The key is the tab page's Name; an unknown key is ignored.
    /// </summary>
    public void RemoveTabPage(string tabPageKey)
    {
      if (tcPreferencesAll.TabPages.ContainsKey(tabPageKey))
      {
        tcPreferencesAll.TabPages.RemoveByKey(tabPageKey);
      }
    }

    #region Pricing Profile
    /// <summary>
    /// Loads the user's profiles and finds the current one. A ChildQuote takes the quote's profile;
    /// other types load the profile whose ID is saved in the preferences, if any. It then filters
    /// by markup type.
    /// </summary>
    private void LoadPricingProfiles()
    {
      //Retrieve all of the enabled user pricing profiles (from the datastore)
      if (m_bCanAssignPricingProfiles)
      {
        // A null result from the data store becomes an empty list, so the later null checks on
        // m_oAllUserPricingProfiles pass.
        m_oAllUserPricingProfiles = m_oAppObj.DataAccess.GetUserPricingProfiles(m_oUser.UserID, true) ?? new PricingProfiles();
      }
      else
      {
        m_oAllUserPricingProfiles = new PricingProfiles();
      }

      //Find the current pricing profile ID, if there was one
      if (m_ePrefType == CommonLibrary.PreferenceTypes.ChildQuote)
      {
        // A ChildQuote reads m_oQuote here, so child-quote preferences need a quote when profiles
        // are enabled.
        m_oCurrentPricingProfile = m_oQuote.PricingProfile;
      }
      else if (m_oPreferences.PricingProfileID != null)
      {
        m_oCurrentPricingProfile = m_oAppObj.DataAccess.GetPricingProfile(m_oPreferences.PricingProfileID.Value);
      }

      //Set the pricing type filter
      MarkupTypes ePricingType = m_oPreferences.MarkupType;

      // Amount markup is filtered with the Percent profiles
      if (ePricingType == MarkupTypes.Amount)
        ePricingType = MarkupTypes.Percent;

      // Use the markup type already assigned to the quote
      if (m_ePrefType == CommonLibrary.PreferenceTypes.ChildQuote && m_oQuote != null)
      {
        // Example: preferences saved as Amount filter as Percent, but a child quote whose
        // MarkupType is Difference filters as Difference.
        ePricingType = m_oQuote.MarkupType;
      }

      // The chosen filter type is written back, so Amount preferences become Percent after
      // loading.
      m_oPreferences.MarkupType = ePricingType;
      this.FilterPricingProfilesByType(ePricingType);
    }
    
    /// <summary>
    /// Sets the profile section from the loaded state. The combo box is enabled only with profiles
    /// and a right to assign or override, and Yes is checked only for a current profile active
    /// today. The radio and check box changes fire their handlers; callers hold m_bLoading true so
    /// the override box does not mark pricing dirty.
    /// </summary>
    private void RefreshPricingProfilesUI()
    {
      //make sure all the profiles are loaded
      if (m_oAllUserPricingProfiles == null) { return; }

      //Do some stuff for the dropdown lists
      cmbProfile.Enabled = (m_oPricingProfiles.Count > 0) && (m_bCanAssignPricingProfiles || m_bCanOverridePricingProfileValues);
      pnlProfileSelectOverride.Visible = (m_oPricingProfiles.Count > 0 || (m_oCurrentPricingProfile != null && m_bCanOverridePricingProfileValues));
      pnlOption.Visible = m_oPricingProfiles.Count > 0 || m_oCurrentPricingProfile != null;

      //Check to see if there is an active profile for this quote
      if ((m_oCurrentPricingProfile != null) && m_oCurrentPricingProfile.IsActiveToday())
      {
        // Checking this radio unchecks radioNo, and both handlers call
        // UpdateUIForProfileYesNoSelection.
        radioYes.Checked = true;

        //Initialize the profile group settings from the current profile
        pricingProfileGroupsControl.Initialize(m_oAppObj, m_oUser, m_lsAllowedBrands, m_oCurrentPricingProfile.ProfilePreferenceGroups, true);
        pricingProfileGroupsControl.SetMarkupType(m_oCurrentPricingProfile.MarkupType);

        chkOverride.Checked = m_oCurrentPricingProfile.Overridden;
      }
      else
      {
        radioNo.Checked = true;
        chkOverride.Checked = false;
      }


      //Update the UI depending on what selection was made
      this.UpdateUIForProfileYesNoSelection();

      // Values stay read-only unless the user may override and the override box is checked.
      pricingProfileGroupsControl.SetReadOnlyState(!m_bCanOverridePricingProfileValues || !chkOverride.Checked);

      // Users with the HideCustomerPriceButton right see the profile section disabled and the
      // values locked, whatever the permissions above allowed.
      if (m_oUser.ValidateSecurity("HideCustomerPriceButton"))
      {
        this.pnlOption.Enabled
          = this.pnlProfileSelect.Enabled
          = this.pnlProfileSelectOverride.Enabled = false;
        this.pricingProfileGroupsControl.SetReadOnlyState(true);
      }
    }

    /// <summary>
    /// Rebuilds m_oPricingProfiles for one markup type and binds it to cmbProfile. A current
    /// profile missing from the user's list is appended if it has the same type and is active
    /// today. If it has another type, it is cleared.
    /// </summary>
    private void FilterPricingProfilesByType( MarkupTypes markupType)
    {
      //Make sure all the profiles are loaded
      if (m_oAllUserPricingProfiles == null) { return; }

      m_oPricingProfiles = m_oAllUserPricingProfiles.Where(x => x.MarkupType == markupType).ToList();


      //Apply selected/displayed profile stuff
      if (m_oCurrentPricingProfile != null)
      {
        //Check to see if the current pricing profile is actually in this list; otherwise, we need to add it manually
        if ((m_oCurrentPricingProfile.ProfileID != 0) && !m_oPricingProfiles.Exists(x => x.ProfileID == m_oCurrentPricingProfile.ProfileID))
        {
          //Force the current profile to null if the markup type does not match the current
          if ((m_oCurrentPricingProfile != null) && (m_oCurrentPricingProfile.MarkupType != markupType))
          {
            m_oCurrentPricingProfile = null;
          }

          if ((m_oCurrentPricingProfile != null) && m_oCurrentPricingProfile.IsActiveToday())
          {
            m_oPricingProfiles.Add(m_oCurrentPricingProfile);
            m_iOriginalPricingProfileID = m_oCurrentPricingProfile.ProfileID; //Used to determine if the profile has been changed since loading the page
          }
        }

        //Set the custom PreferencesObject for the PricingProfile in case it has been overridden
        if (m_oCurrentPricingProfile != null)
        {
          // The current profile's general preferences become this control's preferences object, so
          // edits on the pricing tab apply to it.
          m_oCurrentPricingProfile.ProfilePreferenceGroups.GeneralPreferences = m_oPreferences;
        }
      }

      // With an empty filtered list the combo box binding is left as it was;
      // RefreshPricingProfilesUI disables the box in that case.
      if (m_oPricingProfiles.Count > 0)
      {
        // Profiles are sorted by name with string.Compare, which uses the current culture.
        m_oPricingProfiles.Sort((a, b) => string.Compare(a.Name, b.Name));
        // Changing the data source can raise SelectedIndexChanged; the callers hold m_bLoading
        // true so cmbProfile_SelectedIndexChanged ignores it.
        this.cmbProfile.DataSource = m_oPricingProfiles;
        this.cmbProfile.DisplayMember = "Name";
        this.cmbProfile.ValueMember = "ProfileID";

        //If not cleared out, set the profile
        if ((m_oCurrentPricingProfile != null) && !m_oCurrentPricingProfile.Overridden
         && m_oCurrentPricingProfile.ProfileID != 0 && m_oPricingProfiles.Exists(x => x.ProfileID == m_oCurrentPricingProfile.ProfileID))
        {
          // SelectedValue matches on ProfileID, the ValueMember; an overridden current profile is
          // shown with no selection instead.
          this.cmbProfile.SelectedValue = m_oCurrentPricingProfile.ProfileID;
        }
        else
        {
          this.cmbProfile.SelectedIndex = -1;
        }
      }
    }
    #endregion

    #region Discount Codes Tab

    #region Fields
    /// <summary>
    /// Set by the edit and delete handlers and read by callers through DiscountCodesChanged;
    /// nothing in this control clears them.
    /// </summary>
    private bool m_bDiscountCodesChanged = false;
    private bool m_bCustomerListPriceCodesChanged = false;
    /// <summary>
    /// List view of the sub-tab selected in whichever discount code tab was entered last; the edit
    /// and delete handlers act on its selected row.
    /// </summary>
    private System.Windows.Forms.ListView m_lvDiscountCodes;
    /// <summary>
    /// Both lists come from the preferences object, and GenerateDiscountCodes clears and refills
    /// them in place.
    /// </summary>
    private CommonLibrary.NameValue.DiscountCodeList m_alDiscountCodes = null;
    private CommonLibrary.NameValue.DiscountCodeList m_alCustomerListPriceCodes = null;
    /// <summary>
    /// Brand tab list views keyed by GetBrandsToListViewDictionaryKey; created on the first brand
    /// tab, so it stays null when no brand tabs exist.
    /// </summary>
    private Dictionary<String, ListView> m_dicBrandsToListView;
    #endregion

    #region Event Handlers
    /// <summary>
    /// Edits the percentage of the single selected row in a modal dialog. Sub-item 2 is the
    /// percentage column in both the designer and the created list views.
    /// </summary>
    private void btnEditDiscountCodes_Click(object sender, System.EventArgs e)
    {
      if (!m_bCanEditDiscountCode) { return; }

      // True only when the sender is the customer list price edit button; it picks Percent over
      // Difference for the dialog and decides which changed flag is set.
      bool bIsCustomerListPriceCode = (sender == this.btnEditCustomerListPriceCode);

      if (m_lvDiscountCodes.SelectedItems.Count.Equals(1))
      {
        FormEditDiscount oFormEditDiscount = new FormEditDiscount(m_oAppConfig.ApplicationIconActual, m_lvDiscountCodes.SelectedItems[0].SubItems[2].Text, (bIsCustomerListPriceCode ? CommonLibrary.Quotation.MarkupTypes.Percent : CommonLibrary.Quotation.MarkupTypes.Difference));

        if (oFormEditDiscount.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
        {
          // The dialog value is stored as text; GenerateDiscountCodes parses it and divides by 100
          // when saving.
          m_lvDiscountCodes.SelectedItems[0].SubItems[2].Text = oFormEditDiscount.Precentage.ToString();

          if (bIsCustomerListPriceCode)
          {
            m_bCustomerListPriceCodesChanged = true;
          }
          else
          {
            m_bDiscountCodesChanged = true;
          }
        }

      }
    }

    /// <summary>
    /// After confirmation the selected row goes back to the not-set text that
    /// PopulatedListViewWithDiscountCodes uses for codes without a value. GenerateDiscountCodes
    /// saves only rows whose percentage cell parses as a number.
    /// </summary>
    private void btnDeleteDiscountCodes_Click(object sender, EventArgs e)
    {
      if (!m_bCanEditDiscountCode) { return; }

      bool bIsCustomerListPriceCode = (sender == this.btnDeleteCustomerListPriceCode);

      if (m_lvDiscountCodes.SelectedItems.Count == 1)
      {
        if (ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.DeleteThisSetting, this.ParentForm.Text, MessageBoxButtons.YesNo, null, false, this.ParentForm) == System.Windows.Forms.DialogResult.Yes)
        {
          m_lvDiscountCodes.SelectedItems[0].SubItems[2].Text = PrefsGlobalChangesResources.Strings.NotSet;

          if (bIsCustomerListPriceCode)
          {
            m_bCustomerListPriceCodesChanged = true;
          }
          else
          {
            m_bDiscountCodesChanged = true;
          }
        }
      }
    }

    /// <summary>
    /// A sub-tab with no Tag is the designer's default tab with lvDiscountCodes. Any other sub-tab
    /// holds a BrandID in its Tag and is found in the dictionary under the Preferences context.
    /// </summary>
    private void tcDiscountCodes_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (tcDiscountCodes.SelectedTab != null)
      {
        m_lvDiscountCodes = (tcDiscountCodes.SelectedTab.Tag == null) ? lvDiscountCodes : m_dicBrandsToListView[GetBrandsToListViewDictionaryKey((int)tcDiscountCodes.SelectedTab.Tag, CommonLibrary.DiscountCodesContext.Preferences)];
      }
    }

    private void tcCustomerListPriceCodes_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (tcCustomerListPriceCodes.SelectedTab != null)
      {
        // Same lookup as for discount codes, using the CustomListPrice context for brand tabs.
        m_lvDiscountCodes = (tcCustomerListPriceCodes.SelectedTab.Tag == null) ? lvCustomerListPriceCodes : m_dicBrandsToListView[GetBrandsToListViewDictionaryKey((int)tcCustomerListPriceCodes.SelectedTab.Tag, CommonLibrary.DiscountCodesContext.CustomListPrice)];
      }
    }
    #endregion

    #region Methods
    /// <summary>
    /// Builds the discount code tabs. For each allowed brand other than 0 that has codes, one tab
    /// is added per context, then every list view is filled. A default tab left empty is removed.
    /// Tabs hidden by configuration, security or the flag are dropped.
    /// </summary>
    private void InitializeDiscountCodesTab(bool ShowCustomerListPriceCodes, CommonLibrary.NameValue.DiscountCodeList AllDiscountCodes)
    {
      m_alDiscountCodes = m_oPreferences.DiscountCodes;
      m_alCustomerListPriceCodes = m_oPreferences.CustomerListPriceCodes;
      m_bCanEditDiscountCode = !m_oUser.ValidateSecurity("DiscountCodesReadOnly");

      // With no codes at all no brand tabs are made and the default list views stay empty but are
      // not removed.
      if ((AllDiscountCodes != null) && (((System.Collections.ArrayList)AllDiscountCodes).Count > 0))
      {
        //Create one tab for each Brand if there are one or more discount code associated to it.
        foreach (CPBrand oBrand in m_lsAllowedBrands)
        {
          //Create a list for every Brand that contains one or more discount codes.
          //Only create the other tab just in case there is at least one discount code created
          //for that brand.
          if (AllDiscountCodes.ContainsBrand(oBrand.BrandID))
          {
            //Since we already created the default list first, skip the default BrandID.
            if (!oBrand.BrandID.Equals(0))
            {
              CreateDiscountCodeTab(oBrand, CommonLibrary.DiscountCodesContext.Preferences);

              if (ShowCustomerListPriceCodes)
              {
                CreateDiscountCodeTab(oBrand, CommonLibrary.DiscountCodesContext.CustomListPrice);
              }
            }
          }
        }

        // Both contexts are filled even when customer list price codes are hidden; that tab is
        // removed further down.
        InitializeDiscountCodes(CommonLibrary.DiscountCodesContext.Preferences, AllDiscountCodes);
        InitializeDiscountCodes(CommonLibrary.DiscountCodesContext.CustomListPrice, AllDiscountCodes);

        if (lvDiscountCodes.Items.Count.Equals(0))
        {
          // The default tab is index 0 because brand tabs were appended after it.
          tcDiscountCodes.TabPages.RemoveAt(0);
        }
        else
        {
          // Double-click editing on the default list views is wired only when they have rows;
          // brand list views wire it in CreateDiscountCodeTab.
          this.lvDiscountCodes.DoubleClick += new System.EventHandler(btnEditDiscountCodes_Click);
        }

        if (lvCustomerListPriceCodes.Items.Count.Equals(0))
        {
          tcCustomerListPriceCodes.TabPages.RemoveAt(0);
        }
        else
        {
          this.lvCustomerListPriceCodes.DoubleClick += new System.EventHandler(btnEditDiscountCodes_Click);
        }
      }

      // Sets m_lvDiscountCodes to the first remaining discount code sub-tab's list view before any
      // button is used.
      tcDiscountCodes_SelectedIndexChanged(tcDiscountCodes, new System.EventArgs());

      btnDeleteDiscountCode.Visible = m_bCanEditDiscountCode;
      btnEditDiscountCode.Visible = m_bCanEditDiscountCode;
      btnDeleteCustomerListPriceCode.Visible = m_bCanEditDiscountCode;
      btnEditCustomerListPriceCode.Visible = m_bCanEditDiscountCode;

      if (!ShowCustomerListPriceCodes)
      {
        this.tcPreferencesAll.TabPages.Remove(this.tabCustomerListPriceCodes);
      }

      if (!m_oAppConfig.DiscountCodesVisible)
      {
        this.tcPreferencesAll.TabPages.Remove(this.tabDiscountCodes);
      }
    }

    /// <summary>
    /// Fills every sub-tab of one context. The default tab gets brand 0 codes added to its designer
    /// list view without clearing. Brand tabs clear their list view and get that brand's codes.
    /// </summary>
    private void InitializeDiscountCodes(DiscountCodesContext DiscountCodesContext, DiscountCodeList AllDiscountCodes)
    {
      TabControl oTabControl = null;
      DiscountCodeList DiscountCodes = null;
      ListView oListView = null;

      if (DiscountCodesContext == CommonLibrary.DiscountCodesContext.Preferences)
      {
        oTabControl = this.tcDiscountCodes;
        DiscountCodes = m_alDiscountCodes;
        oListView = lvDiscountCodes;
      }
      else if (DiscountCodesContext == CommonLibrary.DiscountCodesContext.CustomListPrice)
      {
        oTabControl = this.tcCustomerListPriceCodes;
        DiscountCodes = m_alCustomerListPriceCodes;
        oListView = lvCustomerListPriceCodes;
      }

      foreach (TabPage oTabPage in oTabControl.TabPages)
      {
        if (oTabPage.Tag == null)
        {
          PopulatedListViewWithDiscountCodes(AllDiscountCodes.GetDiscountsByBrandID(0), DiscountCodes, oListView, false);
        }
        else
        {
          PopulatedListViewWithDiscountCodes(AllDiscountCodes.GetDiscountsByBrandID((int)oTabPage.Tag), DiscountCodes, m_dicBrandsToListView[GetBrandsToListViewDictionaryKey((int)oTabPage.Tag, DiscountCodesContext)], true);
        }
      }
    }

    /// <summary>
    /// Adds one row per available code: name, description, and a percentage shown as the not-set
    /// text unless a saved code has the same ID. The row Tag holds the code ID, which
    /// GenerateDiscountCodes reads back.
    /// </summary>
    private void PopulatedListViewWithDiscountCodes(CommonLibrary.NameValue.DiscountCodeList AllDiscountCodes, CommonLibrary.NameValue.DiscountCodeList DiscountCodes, ListView ListView, bool ClearListView)
    {
      System.Windows.Forms.ListViewItem oListViewItem = null;

      ListView.BeginUpdate();

      if (ClearListView)
      {
        ListView.Items.Clear();
      }

      foreach (DiscountCode oDiscNvp in AllDiscountCodes)
      {
        oListViewItem = new ListViewItem();
        oListViewItem.Text = oDiscNvp.Name;
        oListViewItem.SubItems.Add(oDiscNvp.Description);
        oListViewItem.SubItems.Add(PrefsGlobalChangesResources.Strings.NotSet);

        foreach (ZALDETIA.CommonLibrary.NameValue.DiscountCode oDiscount in DiscountCodes)
        {
          System.Guid _ID = oDiscount.ID;

          if (_ID.Equals(oDiscNvp.ID))
          {
            // Saved values are fractions; example: a Percent of 0.15 is shown as 15.
            oListViewItem.SubItems[2].Text = Convert.ToString((oDiscount.Percent * 100));
            break;
          }
        }

        oListViewItem.Tag = oDiscNvp.ID;
        ListView.Items.Add(oListViewItem);
      }

      ListView.EndUpdate();

    }

    /// <summary>
    /// Rebuilds both saved lists from the list views; GetUpdatedPreferences calls it after
    /// assigning the lists.
    /// </summary>
    private void GenerateDiscountCodes()
    {
      GenerateDiscountCodes(CommonLibrary.DiscountCodesContext.Preferences);
      GenerateDiscountCodes(CommonLibrary.DiscountCodesContext.CustomListPrice);
    }

    /// <summary>
    /// Clears the context's list, then adds the numeric rows from every sub-tab in tab order, with
    /// BrandID 0 for the default tab and the tab's Tag for brand tabs.
    /// </summary>
    private void GenerateDiscountCodes(DiscountCodesContext DiscountCodesContext)
    {
      TabControl oTabControl = null;
      DiscountCodeList DiscountCodes = null;
      ListView oListView = null;

      if (DiscountCodesContext == CommonLibrary.DiscountCodesContext.Preferences)
      {
        oTabControl = this.tcDiscountCodes;
        DiscountCodes = m_alDiscountCodes;
        oListView = lvDiscountCodes;
      }
      else if (DiscountCodesContext == CommonLibrary.DiscountCodesContext.CustomListPrice)
      {
        oTabControl = this.tcCustomerListPriceCodes;
        DiscountCodes = m_alCustomerListPriceCodes;
        oListView = lvCustomerListPriceCodes;
      }


      ((System.Collections.ArrayList)DiscountCodes).Clear();

      foreach (TabPage oTabPage in oTabControl.TabPages)
      {
        if (oTabPage.Tag == null)
        {
          GenerateDiscountCodes(DiscountCodes, oListView, true, 0);
        }
        else
        {
          GenerateDiscountCodes(DiscountCodes, m_dicBrandsToListView[GetBrandsToListViewDictionaryKey((int)oTabPage.Tag, DiscountCodesContext)], false, (int)oTabPage.Tag);
        }
      }
    }

    /// <summary>
    /// Example: a row showing 12.5 on the tab of brand 4 becomes a code with Percent 0.125 and
    /// BrandID 4; rows whose text does not parse are skipped.
    /// </summary>
    private void GenerateDiscountCodes(DiscountCodeList DiscountCodes, ListView ListView, bool ClearDiscountCodes, int BrandID)
    {
      if (ClearDiscountCodes)
      {
        ((System.Collections.ArrayList)DiscountCodes).Clear();
      }

      CommonLibrary.NameValue.DiscountCode oDiscNvp = null;
      double output;

      foreach (ListViewItem oListViewItem in ListView.Items)
      {
        // Parsing uses the current culture, the same one Convert.ToString used when the row was
        // filled.
        if (double.TryParse(oListViewItem.SubItems[2].Text, out output))
        {
          oDiscNvp = new CommonLibrary.NameValue.DiscountCode();
          oDiscNvp.ID = (System.Guid)oListViewItem.Tag;
          oDiscNvp.Name = oListViewItem.SubItems[0].Text;
          oDiscNvp.Percent = output / 100;
          oDiscNvp.BrandID = BrandID;

          ((System.Collections.ArrayList)DiscountCodes).Add(oDiscNvp);
        }
      }
    }

    /// <summary>
    /// Reports whether the user edited or cleared any code in each context since initialization.
    /// </summary>
    public void DiscountCodesChanged(out bool CustomerListPriceCodesChanged, out bool DiscountCodesChanged)
    {
      CustomerListPriceCodesChanged = m_bCustomerListPriceCodesChanged;
      DiscountCodesChanged = m_bDiscountCodesChanged;
    }

    /// <summary>
    /// Adds a brand tab with a docked three-column list view in the same column order as the
    /// designer list views. The tab's Tag holds the BrandID and the list view is recorded for later
    /// lookup. Dictionary.Add throws if the same brand and context are created twice.
    /// </summary>
    private void CreateDiscountCodeTab(CommonLibrary.Brands.CPBrand Brand, CommonLibrary.DiscountCodesContext DiscountCodesContext)
    {
      System.Windows.Forms.TabPage oTabPage = new TabPage(Brand.DisplayName);
      System.Windows.Forms.ListView oListView = new ListView();
      System.Windows.Forms.TabControl oTabControl = null;

      switch (DiscountCodesContext)
      {
        case CommonLibrary.DiscountCodesContext.Preferences:
          oTabControl = this.tcDiscountCodes;
          break;
        case CommonLibrary.DiscountCodesContext.CustomListPrice:
          oTabControl = tcCustomerListPriceCodes;
          break;
      }

      oTabPage.Tag = Brand.BrandID;

      oListView.Columns.Add(PrefsGlobalChangesResources.Strings.CodeColumn, 140);
      oListView.Columns.Add(PrefsGlobalChangesResources.Strings.DescriptionColumn, 180);
      oListView.Columns.Add(PrefsGlobalChangesResources.Strings.PercentageColumn, 130);
      oListView.FullRowSelect = true;
      oListView.View = System.Windows.Forms.View.Details;
      oListView.DoubleClick += new System.EventHandler(btnEditDiscountCodes_Click);

      oTabPage.Controls.Add(oListView);
      oListView.Dock = DockStyle.Fill;

      oTabControl.TabPages.Add(oTabPage);

      if (m_dicBrandsToListView == null)
      {
        m_dicBrandsToListView = new Dictionary<string, ListView>();
      }

      m_dicBrandsToListView.Add(GetBrandsToListViewDictionaryKey(Brand.BrandID, DiscountCodesContext), oListView);
    }

    /// <summary>
    /// Example key: brand 5 in the Preferences context gives "5 - Preferences".
    /// </summary>
    private string GetBrandsToListViewDictionaryKey(int BrandID, DiscountCodesContext DiscountCodesContext)
    {
      return (BrandID.ToString() + " - " + DiscountCodesContext.ToString());
    }
    #endregion

    #endregion

    private void generalPricingPreferencesControl_Load(object sender, EventArgs e)
    {

    }

    #region PropertyControlMethods

    /// <summary>
    /// Loads the preference groups and makes the first one current. With preference groups enabled
    /// each group gets a tcPrefs sub-tab, and an unnamed first group with no headers is dropped.
    /// Without them the property control is moved straight onto the preferences tab. It then takes
    /// a working copy of the configurator preferences with their answers. bLoadTabs false, used by
    /// RefreshPreferences, skips adding sub-tabs and filling the property control.
    /// </summary>
    private void InitializePKPreferencesTab(bool bLoadTabs)
    {

      this.m_UseProductGroupDates = this.m_oAppConfig.UseProductGroupDates;

      // The answer map is rebuilt from scratch on every call, together with m_alPreferences below.
      this.m_oPreferenceActualAnswers = new Dictionary<CommonLibrary.Preferences.clsPreferences, string>();
      m_hANameToAVal = new System.Collections.Hashtable();

      PreferenceGroup oPrefGroup = null;
      m_sCurrentGroupName = System.String.Empty;
      m_sCurrentBackendGroupName = System.String.Empty;
      m_iCurrentBrandID = 0;

      // The parent client ID is Guid.Empty when there is no quote.
      m_oGroups = ZALDETIA.ApplicationObject.PreferenceGroupHelper.LoadGroups(m_oAppObj,
                                                                          m_ePrefType,
                                                                          m_gClientID,
                                                                          (m_oQuote == null ? System.Guid.Empty : m_oQuote.ParentClientID),
                                                                          m_oUser,
                                                                          m_lBrandsAllowed,
                                                                          m_UseProductGroupDates,
                                                                          false);

      if (m_oGroups.Count > 0)
      {
        m_lHeaders = m_oGroups[0].Headers;
        oPrefGroup = m_oGroups[0];
        m_sCurrentGroupName = m_oGroups[0].GroupName;
        m_sCurrentBackendGroupName = m_oGroups[0].BackendName;
        m_iCurrentBrandID = m_oGroups[0].BrandID;


        if (bLoadTabs)
        {
          propControl1.Parent = tcPrefs.TabPages[0];
        }

        if (m_oAppConfig.UsePreferenceGroups)
        {
          bool bRemoveFirstGroup = false;
          // A named first group renames the designer's first sub-tab. An unnamed group with no
          // headers loses its tab and, below, its entry, so tab indexes still match m_oGroups.
          if (!string.IsNullOrEmpty(oPrefGroup.GroupName))
          {
            tcPrefs.TabPages[0].Text = oPrefGroup.GroupName;
          }
          else if (m_lHeaders.Count == 0)
          {
            bRemoveFirstGroup = true;
            tcPrefs.TabPages.RemoveAt(0);
          }

          if (bLoadTabs)
          {
            // Groups 1 and up get tabs appended after the first tab, so tab i shows m_oGroups[i].
            for (int i = 1; i < m_oGroups.Count; i++)
            {
              PreferenceGroup oGroup = m_oGroups[i];
              this.tcPrefs.TabPages.Add(oGroup.GroupName);
            }
          }


          if (bRemoveFirstGroup)
          {
            // After dropping the unnamed group the next one becomes current and the property
            // control moves to what is now tab 0.
            m_oGroups.RemoveAt(0);
            if (m_oGroups.Count > 0)
            {
              m_lHeaders = m_oGroups[0].Headers;
              m_sCurrentGroupName = m_oGroups[0].GroupName;
              m_sCurrentBackendGroupName = m_oGroups[0].BackendName;
              m_iCurrentBrandID = m_oGroups[0].BrandID;
              this.propControl1.Parent = this.tcPrefs.TabPages[0];
            }
            else
            {
              // With no groups left the whole preferences tab is removed.
              this.tcPreferencesAll.TabPages.Remove(this.tabPreferences);
            }
          }
        }
        else
        {
          // Without preference groups only the first group is used and the sub-tab strip is
          // hidden.
          this.tcPrefs.Visible = false;
          this.tcPrefs.Enabled = false;
          this.propControl1.Parent = this.tabPreferences;
        }
      }
      else
      {
        // An empty header list lets InitializeProplist run without adding any category.
        this.tcPreferencesAll.TabPages.Remove(this.tabPreferences);        
        m_lHeaders = new CommonLibrary.clsPrefHeaderList();
      }


      // GetUpdatedPreferences later assigns this copy to ConfiguratorPreferences, so edits reach
      // the caller only on save.
      m_alPreferences = m_oPreferences.ConfiguratorPreferences.CloneMe(false);
      foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences item in m_alPreferences)
      {
        m_oPreferenceActualAnswers.Add(item, item.AnswerName);
      }

      // The palette is reset here, so colors are assigned again from its start on each load.
      InitializeAvailableColors();

      if (bLoadTabs)
      {
        InitializeProplist();
      }


    }

    /// <summary>
    /// Palette for linking filtered questions to the question that filters them; GetNextColor hands
    /// the twelve colors out in this order.
    /// </summary>
    private void InitializeAvailableColors()
    {
      m_alAvailableColors = new System.Collections.ArrayList();
      m_alAvailableColors.Add(System.Drawing.Color.DarkGoldenrod);
      m_alAvailableColors.Add(System.Drawing.Color.Aqua);
      m_alAvailableColors.Add(System.Drawing.Color.Beige);
      m_alAvailableColors.Add(System.Drawing.Color.Brown);
      m_alAvailableColors.Add(System.Drawing.Color.Crimson);
      m_alAvailableColors.Add(System.Drawing.Color.DarkCyan);
      m_alAvailableColors.Add(System.Drawing.Color.Firebrick);
      m_alAvailableColors.Add(System.Drawing.Color.Gold);
      m_alAvailableColors.Add(System.Drawing.Color.Gray);
      m_alAvailableColors.Add(System.Drawing.Color.LawnGreen);
      m_alAvailableColors.Add(System.Drawing.Color.Lime);
      m_alAvailableColors.Add(System.Drawing.Color.Yellow);
    }

    /// <summary>
    /// Rebuilds the property control for the current group. The control's state is saved and it is
    /// cleared, and all question colors are reset to white. Then each header is added as a
    /// category, holding its questions that IsNotFiltered lets through. Saved answers win over
    /// defaults. Preferences of this group that were not shown are then removed from the working
    /// list.
    /// </summary>
    private void InitializeProplist()
    {
      ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alFilteredPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();


      this.propControl1.SaveState();

      this.propControl1.ClearMe();

      this.propControl1.SuspendLayout();

      //Reset colors to default
      foreach (ZALDETIA.CommonLibrary.clsPrefHeader oHeader in m_lHeaders)
      {
        foreach (ZALDETIA.CommonLibrary.clsPrefQuestion oQuestion in oHeader.Questions)
        {
          oQuestion.Color = System.Drawing.Color.White;
        }
      }


      DorroTo.PropControl.PropAttributeItem oProp;
      string sAnswerToUse;
      
      System.Collections.ArrayList alUsedColors = new System.Collections.ArrayList();
      foreach (ZALDETIA.CommonLibrary.clsPrefHeader oHeader in m_lHeaders)
      {

        System.Guid oCatCode = this.propControl1.AddCategory(oHeader.ToString());
        foreach (ZALDETIA.CommonLibrary.clsPrefQuestion oQuestion in oHeader.Questions)
        {
          if (IsNotFiltered(oQuestion, alUsedColors))
          {

            bool bPreferenceFound = false;

            // The default answer is used when set, otherwise the no-preference text.
            if (oQuestion.DefaultAnswer.Trim().Length > 0)
            {
              sAnswerToUse = oQuestion.DefaultAnswer;
            }
            else
            {
              sAnswerToUse = PrefsGlobalChangesResources.Strings.NoPreference;
            }

            foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref in m_alPreferences)
            {
              // A saved preference matches on question name and current group, and on its header:
              // either both the question's header and the preference's header are the WSDimension
              // header, or neither is. Example: a same-named preference saved under WSDimension is
              // skipped for a question under another header.
              if (oQuestion.Name == oPref.Name && m_sCurrentGroupName == oPref.GroupName)
              {
                bool bCondition = oHeader.Name == PrefsGlobalChangesResources.Strings.WSDimension;
                bool bPrefDimension = oPref.HeaderName == PrefsGlobalChangesResources.Strings.WSDimension;
                if ((!(bCondition && bPrefDimension) && !(!bCondition && !bPrefDimension)))
                {
                  continue; //last condition to identify windowset-dimension through headername
                }

                // A matched preference takes the current group's brand and backend group name, so
                // they are correct when saved.
                oPref.BrandID = m_iCurrentBrandID;
                oPref.BackendGroupName = m_sCurrentBackendGroupName;
                sAnswerToUse = oPref.AnswerName;
                bPreferenceFound = true;
                alFilteredPreferences.Add(oPref);
                break;
              }
            }

            // Hidden questions are still matched above, so their saved preferences stay in the
            // working list.
            if (oQuestion.Visible)
            {
              #region Convert from OverrideAName to AName for display if needed

              string sAnswerForDisplay = sAnswerToUse;
              // For a client-specific header the stored answer name is looked up among the
              // question's answers and shown with that answer's display text; with no match the
              // stored text is shown as is.
              if (oHeader.ClientID != System.Guid.Empty)
              {
                ZALDETIA.CommonLibrary.clsPrefAnswer pa = oQuestion.Answers.Find(a => a.Name == sAnswerToUse);
                if (pa != null)
                {
                  sAnswerForDisplay = pa.ToString();
                }
              }
              #endregion

              oProp = new DorroTo.PropControl.PropAttributeItem(((ZALDETIA.CommonLibrary.clsPrefQuestion)oQuestion).ToString(), sAnswerForDisplay);

              // Choice and Note questions pick from a list; other types use the editable list (DropDown).
              if (oQuestion.QuestionType == WeltaRia.QuestionTypes.Choice || oQuestion.QuestionType == WeltaRia.QuestionTypes.Note)
              {
                oProp.Type = DorroTo.PropControl.PropAttributeType.DropList;
              }
              else
              {
                oProp.Type = DorroTo.PropControl.PropAttributeType.DropDown;
              }

              // Color set by IsNotFiltered for this question, or white.
              oProp.BackGroundColor = oQuestion.Color;

              // With no default answer the no-preference entry is offered and nothing is saved
              // until the user picks an answer.
              if (oQuestion.DefaultAnswer.Trim().Length == 0)
              {
                oProp.Values.Add(PrefsGlobalChangesResources.Strings.NoPreference);
              }
              else if (!bPreferenceFound)
              {
                // A question with a default but no saved preference gets a new preference holding
                // the default, so the default is saved. It also goes into the answer map so saving
                // can read it.
                ZALDETIA.CommonLibrary.Preferences.clsPreferences oPreference = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
                oPreference.Name = ((ZALDETIA.CommonLibrary.clsPrefQuestion)oQuestion).ToString();
                oPreference.OverrideName = ((ZALDETIA.CommonLibrary.clsPrefQuestion)oQuestion).ToString();
                oPreference.AnswerName = sAnswerToUse;
                oPreference.OverrideQuestionAnswerName = sAnswerToUse;

                oPreference.AnswerValue = "";
                oPreference.GroupName = this.m_sCurrentGroupName;
                oPreference.HeaderName = oHeader.Name;
                oPreference.BrandID = m_iCurrentBrandID;
                oPreference.BackendGroupName = m_sCurrentBackendGroupName;
                m_alPreferences.Add(oPreference);
                alFilteredPreferences.Add(oPreference);

                this.m_oPreferenceActualAnswers.Add(oPreference, sAnswerToUse);

              }


              // Only visible answers with non-empty display text are offered.
              foreach (CommonLibrary.clsPrefAnswer oAnswer in oQuestion.Answers)
              {
                if (oAnswer.Visible && oAnswer.ToString().Trim().Length > 0)
                {
                  oProp.Values.Add(oAnswer.ToString());
                }
              }

              // The question is kept in Tag; OnPropChanged and SetPropertyColor read it back.
              oProp.Tag = oQuestion;
              this.propControl1.AddCategoryAttribute(oCatCode, ref oProp);
            }
          }
        }
      }

      propControl1.ResumeLayout();
      propControl1.UpdateMe();
      // RestoreState comes after UpdateMe, so the state saved before ClearMe is applied to the
      // rebuilt items.
      this.propControl1.RestoreState();

      // Walking backwards lets entries be removed without skipping the next one. Preferences of
      // this group that were not shown, such as those of filtered-out questions, are dropped.
      for (int i = m_alPreferences.Count - 1; i >= 0; i--)
      {
        ZALDETIA.CommonLibrary.Preferences.clsPreferences ooPref = this.m_alPreferences[i];
        if (ooPref.GroupName == this.m_sCurrentGroupName && !alFilteredPreferences.Contains(ooPref))
        {
          m_alPreferences.Remove(ooPref);
        }

      }
    }

    /// <summary>
    /// Decides whether a question is shown. For every answer in the current headers whose filter
    /// lists this question, that answer must be in effect and its question must itself be shown. In
    /// effect means the saved answer, or the default when nothing is saved. Any such answer not in
    /// effect hides the question. A shown pair shares a color from GetNextColor.
    /// </summary>
    private bool IsNotFiltered(ZALDETIA.CommonLibrary.clsPrefQuestion input, System.Collections.ArrayList alUsedColors)
    {
      bool bNotFiltered = true;


      foreach (ZALDETIA.CommonLibrary.clsPrefHeader oHeader in m_lHeaders)
      {
        foreach (ZALDETIA.CommonLibrary.clsPrefQuestion oQuestion in oHeader.Questions)
        {
          foreach (ZALDETIA.CommonLibrary.clsPrefAnswer oAnswer in oQuestion.Answers)
          {
            // Example: answers Yes and No of question A both list question B. If A is saved as
            // Yes, the No answer is not in effect and B is hidden. If only Yes lists B, saving A
            // as Yes shows B in A's color.
            if (oAnswer.AnswerFilter.Questions.Contains(input.ToString())) //does this question have a filter set that contains our question?
            {
              if (PreferenceHasThisAnswer(oQuestion, oAnswer))//if the user has selected this answer
              {
                // The filtering question is checked recursively, so a question filtered by a
                // hidden question is hidden too; a filter on the question's own answers hides it.
                if (!oQuestion.Equals(input) && IsNotFiltered(oQuestion, alUsedColors))
                {
                  if (oQuestion.Color == System.Drawing.Color.White)
                  {
                    // The filtering question gets a color on first use and keeps it for every
                    // question it filters.
                    oQuestion.Color = GetNextColor(alUsedColors);
                    SetPropertyColor(oQuestion);
                  }

                  input.Color = oQuestion.Color;
                  SetPropertyColor(input);
                }
                else
                {
                  bNotFiltered = false;
                }
              }
              else if (PreferenceNotSet(oQuestion))
              {
                if (oQuestion.DefaultAnswer == oAnswer.Name)
                {
                  if (!oQuestion.Equals(input) && IsNotFiltered(oQuestion, alUsedColors))
                  {
                    if (oQuestion.Color == System.Drawing.Color.White)
                    {
                      oQuestion.Color = GetNextColor(alUsedColors);
                      SetPropertyColor(oQuestion);
                    }

                    input.Color = oQuestion.Color;
                    SetPropertyColor(input);
                  }
                  else
                  {
                    bNotFiltered = false;
                  }
                }
                else
                {
                  bNotFiltered = false;
                }
              }
              else
              {
                bNotFiltered = false;
              }
            }
          }

          // Once hidden the result cannot change, so the loops stop at the end of the current
          // question.
          if (!bNotFiltered)
          {
            break;
          }
        }

        if (!bNotFiltered)
        {
          break;
        }
      }

      return bNotFiltered;
    }

    /// <summary>
    /// True when no preference in the current group has the question's display text as its name.
    /// </summary>
    private bool PreferenceNotSet(ZALDETIA.CommonLibrary.clsPrefQuestion oPQ)
    {
      bool bRetVal = true;

      foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences item in m_alPreferences)
      {
        if (oPQ.ToString() == item.Name && m_sCurrentGroupName == item.GroupName)
        {
          bRetVal = false;
          break;
        }

      }

      return bRetVal;
    }

    /// <summary>
    /// Only the first preference of the current group with this question's name is compared; its
    /// AnswerName must equal the answer's display text.
    /// </summary>
    private bool PreferenceHasThisAnswer(ZALDETIA.CommonLibrary.clsPrefQuestion oPQ, ZALDETIA.CommonLibrary.clsPrefAnswer oA)
    {
      bool bAnswer = false;

      foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences item in m_alPreferences)
      {
        if (oPQ.ToString() == item.Name && m_sCurrentGroupName == item.GroupName)
        {
          if (item.AnswerName == oA.ToString())
          {
            bAnswer = true;
          }
          break;
        }
      }

      return bAnswer;
    }

    /// <summary>
    /// Recolors the attribute already added for the question; a question not yet added gets its
    /// color from oQuestion.Color when InitializeProplist creates it.
    /// </summary>
    private void SetPropertyColor(ZALDETIA.CommonLibrary.clsPrefQuestion oPQ)
    {
      foreach (DorroTo.PropControl.PropCategoryItem oCategory in this.propControl1.Categories)
      {
        foreach (DorroTo.PropControl.PropAttributeItem oAttribute in oCategory.AttributePropItems)
        {
          if (oAttribute.Tag.Equals(oPQ))
          {
            oAttribute.BackGroundColor = oPQ.Color;
            break;
          }
        }
      }
    }

    /// <summary>
    /// Returns the first palette color not in alUsedColors and records it; after all twelve are
    /// used it returns white.
    /// </summary>
    private System.Drawing.Color GetNextColor(System.Collections.ArrayList alUsedColors)
    {
      System.Drawing.Color ColorToUse = System.Drawing.Color.White;
      foreach (System.Drawing.Color input in m_alAvailableColors)
      {
        if (!alUsedColors.Contains(input))
        {
          ColorToUse = input;
          alUsedColors.Add(input);
          break;
        }
      }

      return ColorToUse;
    }

    #endregion

    /// <summary>
    /// Handles an answer picked in the property control. The first preference for that question in
    /// the current group is removed. Unless no preference was chosen, a new one is built from the
    /// answer whose display text matches. The whole property list is then rebuilt so filters and
    /// colors follow the new answer.
    /// </summary>
    private void OnPropChanged(object o, DorroTo.PropControl.PropChangeEventArgs e)
    {
      bool bPreferenceFound = false;

      DorroTo.PropControl.PropAttributeItem oProp = e.Attribute;

      // A change without an answer is ignored and the existing preference is kept.
      if (e.Answer == null) { return; }

      ZALDETIA.CommonLibrary.clsPrefQuestion oQ = (ZALDETIA.CommonLibrary.clsPrefQuestion)oProp.Tag;
      for (int i = 0; i < m_alPreferences.Count; i++)
      {
        ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref = m_alPreferences[i];
        if (oPref.Name == oQ.Name && this.m_sCurrentGroupName == oPref.GroupName)
        {
          m_alPreferences.Remove(oPref);
          this.m_oPreferenceActualAnswers.Remove(oPref);
          break;
        }
      }


      if (oProp.Attribute != PrefsGlobalChangesResources.Strings.NoPreference)
      {
        #region Determine actual answer name and hdrname
        ZALDETIA.CommonLibrary.clsPrefAnswer actualAnswer = new ZALDETIA.CommonLibrary.clsPrefAnswer();
        ZALDETIA.CommonLibrary.Preferences.clsPreferences pref = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
        pref.Name = oQ.Name;
        pref.GroupName = this.m_sCurrentGroupName;
        pref.BrandID = this.m_iCurrentBrandID;
        pref.BackendGroupName = this.m_sCurrentBackendGroupName;
        pref.OverrideName = ((ZALDETIA.CommonLibrary.clsPrefQuestion)oQ).ToString();


        // The question is matched by name in any header of the current group; the first header
        // holding a matching answer supplies HeaderName.
        foreach (ZALDETIA.CommonLibrary.clsPrefHeader hdr in m_lHeaders)
        {
          foreach (CommonLibrary.clsPrefQuestion ques in hdr.Questions)
          {
            if (ques.Name == pref.Name)
            {
              foreach (CommonLibrary.clsPrefAnswer ans in ques.Answers)
              {
                if (ans.ToString() == oProp.Attribute)
                {
                  actualAnswer = ans;
                  bPreferenceFound = true;
                  break;
                }
              }
            }

            if (bPreferenceFound)
            {
              break;
            }
          }

          if (bPreferenceFound)
          {
            pref.HeaderName = hdr.Name;
            break;
          }
        }

        if (bPreferenceFound)
        {
          pref.AnswerName = actualAnswer.ToString();
          pref.AnswerValue = actualAnswer.Value;
          pref.OverrideQuestionAnswerName = actualAnswer.ToString();
          // AnswerName keeps the display text while the map stores the answer's Name, which
          // GetUpdatedPreferences writes back for Product and ChildQuote.
          this.m_oPreferenceActualAnswers.Add(pref, actualAnswer.Name);
        }
        else
        {
          // Text that matches no answer is saved as typed, as both answer name and value, with no
          // header name.
          pref.AnswerName = oProp.Attribute;
          pref.AnswerValue = oProp.Attribute;
          this.m_oPreferenceActualAnswers.Add(pref, pref.AnswerName);
        }
        #endregion Determine actual answer name and hdrname

        this.m_alPreferences.Add(pref);
      }

      this.InitializeProplist();
    }


    /// <summary>
    /// tcPrefs tab indexes match m_oGroups, so the selected index picks the group whose questions
    /// are shown; the property control then moves onto that tab.
    /// </summary>
    private void tcPrefs_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      this.m_lHeaders = this.m_oGroups[this.tcPrefs.SelectedIndex].Headers;
      m_sCurrentGroupName = this.m_oGroups[this.tcPrefs.SelectedIndex].GroupName;
      m_iCurrentBrandID = this.m_oGroups[this.tcPrefs.SelectedIndex].BrandID;
      m_sCurrentBackendGroupName = this.m_oGroups[this.tcPrefs.SelectedIndex].BackendName;
      this.InitializeProplist();
      this.propControl1.Parent = tcPrefs.TabPages[this.tcPrefs.SelectedIndex];
    }

    #region PricingPropertyControlMethods



    /// <summary>
    /// Sets up the pricing tab. It decides whether customer or corporate account prices are shown
    /// and removes the pricing and disclaimer tabs when nothing would be shown. It then initializes
    /// the general control, and the profile section when profiles are enabled, and loads the
    /// disclaimer text.
    /// </summary>
    private void InitializePricingTab()
    {
      bool bShowCustomerPrice = false;
      bool bShowCorporateAccountPrice = false;

      //The customer and corporate account prices are only shown for preference types other than the parent quote
      if (m_ePrefType != CommonLibrary.PreferenceTypes.ParentQuote)
      {
        // A ParentQuote never shows these prices; for other types either the CPC user right or the
        // configured contractor right shows customer prices.
        bShowCustomerPrice = m_oUser.ValidateSecurity(SEC_USER_CPCUSER) || m_oUser.ValidateSecurity(m_oAppConfig.ContractorSecuritySetting);
        bShowCorporateAccountPrice = m_oAppConfig.AllowCorporateAccountMarkupEdit && m_oUser.ValidateSecurity(SEC_USER_CORPORATEACCOUNTUSER);
      }

      //Hide the Pricing tab if we're not in the Customer or Corporate Account markup situations in retail
      if (!m_oAppConfig.ShowPricingTabOnPreferencesForm && !bShowCustomerPrice && !bShowCorporateAccountPrice)
      {
        // The disclaimer tab goes with the pricing tab here, even when it would otherwise stay.
        this.tcPreferencesAll.TabPages.Remove(this.tabPricing);
        this.tcPreferencesAll.TabPages.Remove(this.tabPageDisclaimer);
      }

      //This handles initializing the Pricing tab for non-Profile values based on PreferenceType
      generalPricingPreferencesControl.Initialize(m_oAppObj, m_ePrefType, m_oQuote, m_oPreferences, m_oProgrammingPoints, m_gClientID);

      //Custom delegates for value changing
      pricingProfileGroupsControl.ValueChanged += new EventHandler(profileControl_ValueChanged);

      //Initialize the Pricing Profiles, if enabled
      if (EnablePricingProfiles)
      {
        // Profiles are loaded and the profile section refreshed; while Initialize runs, m_bLoading
        // is already true.
        InitializePricingProfiles();
      }
      else
      {
        // Without profiles only the general pricing values are shown.
        pnlOption.Visible = false;
        pnlProfileSelectOverride.Visible = false;        
        generalPricingPreferencesControl.Visible = true;
        pricingProfileGroupsControl.Visible = false;
      }



      // The disclaimer is loaded even when its tab was removed, and GetUpdatedPreferences writes
      // the text box value back.
      m_sDisclaimer = m_oPreferences.Disclaimer;
      textBoxDisclaimer.Text = m_sDisclaimer;

    }

    /// <summary>
    /// Loads profiles, shows the select panel and shows the override box only to users who may
    /// override, then sets the rest of the section from the current profile.
    /// </summary>
    private void InitializePricingProfiles()
    {
      //Load the profiles from the data store
      this.LoadPricingProfiles();

      pnlProfileSelect.Visible = true;
      pnlOverride.Visible = m_bCanOverridePricingProfileValues;
      pnlOverride.Enabled = m_bCanOverridePricingProfileValues;

      //Assign the right state to the UI and refresh
      this.RefreshPricingProfilesUI();
    }

    /// <summary>
    /// Passes the same margin limits to both pricing controls, so the limits hold in either mode.
    /// </summary>
    public void SetMargins(float MinAmt, float MaxAmt, float MinPct, float MaxPct)
    {
      generalPricingPreferencesControl.SetMargins(MinAmt, MaxAmt, MinPct, MaxPct);
      pricingProfileGroupsControl.SetGeneralMargins(MinAmt, MaxAmt, MinPct, MaxPct);
    }

    /// <summary>
    /// Applies a markup type to both pricing controls and the preferences. When the type really
    /// changes and profiles are enabled, the list is filtered again and the section refreshed under
    /// m_bLoading. Example: Percent to Difference clears a Percent current profile, so radioNo ends
    /// up checked.
    /// </summary>
    public void SetMarkupType(CommonLibrary.Quotation.MarkupTypes eType)
    {
      CommonLibrary.Quotation.MarkupTypes? oldType = this.m_oPreferences?.MarkupType;

      generalPricingPreferencesControl.SetMarkupType(eType);
      pricingProfileGroupsControl.SetMarkupType(eType);      
      if (m_oPreferences != null)
      {
        m_oPreferences.MarkupType = eType;
      }

      // A null old type, meaning no preferences object, or an unchanged type skips filtering.
      if (oldType != null && oldType != eType)
      {
        if (EnablePricingProfiles)
        {
          m_bLoading = true;
          this.FilterPricingProfilesByType(eType);
          this.RefreshPricingProfilesUI();
          m_bLoading = false;
        }
      }
    }

    /// <summary>
    /// Passes the tax code to both pricing controls.
    /// </summary>
    public void SetTaxes(ZALDETIA.CommonLibrary.ClientTaxCode oTaxCode)
    {
      generalPricingPreferencesControl.SetTaxes(oTaxCode);
      pricingProfileGroupsControl.SetTaxes(oTaxCode);
    }

    /// <summary>
    /// Marks the current profile as overridden and clears the combo box under m_bLoading, so
    /// cmbProfile_SelectedIndexChanged ignores the change and asks for no confirmation.
    /// </summary>
    private void ClearPricingProfile()
    {
      m_bLoading = true;
      m_oCurrentPricingProfile.Overridden = true;
      cmbProfile.SelectedIndex = -1;
      cmbProfile.SelectedItem = null;

      m_bLoading = false;
    }
    #endregion PricingPropertyControlMethods
    
    private void propControl1_Load(object sender, System.EventArgs e)
    {
      
    }

    private void pnlCustomButtons_Paint(object sender, PaintEventArgs e)
    {

    }

    /// <summary>
    /// Disables each tab page that exists: main pages for pricing, disclaimer, touch times and
    /// preferences, and each sub-tab page of the discount code, customer list price and preference
    /// group tabs.
    /// </summary>
    public void MakeReadOnly()
    {
      if (this.tcDiscountCodes != null)
      {
        foreach (TabPage tp in this.tcDiscountCodes.TabPages)
        {
          tp.Enabled = false;
        }
      }

      if (this.tcCustomerListPriceCodes != null)
      {
        foreach (TabPage tp in this.tcCustomerListPriceCodes.TabPages)
        {
          tp.Enabled = false;
        }
      }

      if (this.tabPricing != null)
      {
        this.tabPricing.Enabled = false;
      }

      if (this.tabPageDisclaimer != null)
      {
        this.tabPageDisclaimer.Enabled = false;
      }

      if (this.tabPageTouchTimes != null)
      {
        this.tabPageTouchTimes.Enabled = false;
      }

      if (this.tcPrefs != null)
      {
        foreach (TabPage tp in this.tcPrefs.TabPages)
        {
          tp.Enabled = false;
        }
      }

      if (this.tabPreferences != null)
      {
        this.tabPreferences.Enabled = false;
      }
    }

    #region Component Designer generated code
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// This method is required for Windows Forms designer support.
    /// Do not change the method contents inside the source code editor. The Forms designer might
    /// not be able to load this method if it was changed manually.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.QuotePreferences.PreferencesDisplay));
      this.colDiscountCode = new System.Windows.Forms.ColumnHeader();
      this.colDiscountCodeDescription = new System.Windows.Forms.ColumnHeader();
      this.lvDiscountCodes = new System.Windows.Forms.ListView();
      this.colDiscountCodePercentage = new System.Windows.Forms.ColumnHeader();
      this.btnDeleteDiscountCode = new System.Windows.Forms.Button();
      this.btnEditDiscountCode = new System.Windows.Forms.Button();
      this.pnlDiscountCodesBottom = new System.Windows.Forms.Panel();
      this.pnlDiscountCodesTop = new System.Windows.Forms.Panel();
      this.tcDiscountCodes = new System.Windows.Forms.TabControl();
      this.tbpDCDefault = new System.Windows.Forms.TabPage();
      this.pnlDiscountCodesTab = new System.Windows.Forms.Panel();
      this.tabDiscountCodes = new System.Windows.Forms.TabPage();
      this.tabCustomerListPriceCodes = new System.Windows.Forms.TabPage();
      this.pnlCustomerListPriceCodesTab = new System.Windows.Forms.Panel();
      this.pnlCustomerListPriceCodesTop = new System.Windows.Forms.Panel();
      this.tcCustomerListPriceCodes = new System.Windows.Forms.TabControl();
      this.tbpDefault = new System.Windows.Forms.TabPage();
      this.lvCustomerListPriceCodes = new System.Windows.Forms.ListView();
      this.colCustomerListPriceDiscountCode = new System.Windows.Forms.ColumnHeader();
      this.colCustomerListPriceDiscountCodeDescription = new System.Windows.Forms.ColumnHeader();
      this.colCustomerListPriceDiscountCodePercentage = new System.Windows.Forms.ColumnHeader();
      this.pnlCustomerListPriceCodesBottom = new System.Windows.Forms.Panel();
      this.btnDeleteCustomerListPriceCode = new System.Windows.Forms.Button();
      this.btnEditCustomerListPriceCode = new System.Windows.Forms.Button();
      this.helpProvider1 = new System.Windows.Forms.HelpProvider();
      this.tcPrefs = new System.Windows.Forms.TabControl();
      this.tpPrefDefault = new System.Windows.Forms.TabPage();
      this.propControl1 = new DorroTo.PropControl.PropControl();
      this.pnlCustomButtons = new System.Windows.Forms.Panel();
      this.tabPreferences = new System.Windows.Forms.TabPage();
      this.tcPreferencesAll = new System.Windows.Forms.TabControl();
      this.tabPricing = new System.Windows.Forms.TabPage();
      this.pnlProfileDetail = new System.Windows.Forms.Panel();
      this.generalPricingPreferencesControl = new ZALDETIA.QuotePreferences.GeneralPricingPreferencesControl();
      this.pricingProfileGroupsControl = new ZALDETIA.QuotePreferences.PricingProfileGroupsControl();
      this.pnlProfileSelectOverride = new System.Windows.Forms.Panel();
      this.pnlOverride = new System.Windows.Forms.Panel();
      this.chkOverride = new System.Windows.Forms.CheckBox();
      this.pnlProfileSelect = new System.Windows.Forms.Panel();
      this.cmbProfile = new System.Windows.Forms.ComboBox();
      this.lblProfile = new System.Windows.Forms.Label();
      this.pnlOption = new System.Windows.Forms.Panel();
      this.radioNo = new System.Windows.Forms.RadioButton();
      this.radioYes = new System.Windows.Forms.RadioButton();
      this.lblPricingProfile = new System.Windows.Forms.Label();
      this.tabPageDisclaimer = new System.Windows.Forms.TabPage();
      this.textBoxDisclaimer = new System.Windows.Forms.TextBox();
      this.tabPageTouchTimes = new System.Windows.Forms.TabPage();
      this.touchTimePricingControl1 = new ZALDETIA.GeneralUI.TouchTimePricingControl();
      this.imageList1 = new System.Windows.Forms.ImageList(this.components);
      this.errorProviderPrefs = new System.Windows.Forms.ErrorProvider(this.components);
      this.pnlDiscountCodesBottom.SuspendLayout();
      this.pnlDiscountCodesTop.SuspendLayout();
      this.tcDiscountCodes.SuspendLayout();
      this.tbpDCDefault.SuspendLayout();
      this.pnlDiscountCodesTab.SuspendLayout();
      this.tabDiscountCodes.SuspendLayout();
      this.tabCustomerListPriceCodes.SuspendLayout();
      this.pnlCustomerListPriceCodesTab.SuspendLayout();
      this.pnlCustomerListPriceCodesTop.SuspendLayout();
      this.tcCustomerListPriceCodes.SuspendLayout();
      this.tbpDefault.SuspendLayout();
      this.pnlCustomerListPriceCodesBottom.SuspendLayout();
      this.tcPrefs.SuspendLayout();
      this.tpPrefDefault.SuspendLayout();
      this.tabPreferences.SuspendLayout();
      this.tcPreferencesAll.SuspendLayout();
      this.tabPricing.SuspendLayout();
      this.pnlProfileDetail.SuspendLayout();
      this.pnlProfileSelectOverride.SuspendLayout();
      this.pnlOverride.SuspendLayout();
      this.pnlProfileSelect.SuspendLayout();
      this.pnlOption.SuspendLayout();
      this.tabPageDisclaimer.SuspendLayout();
      this.tabPageTouchTimes.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderPrefs)).BeginInit();
      this.SuspendLayout();
      // 
      // colDiscountCode
      // 
      resources.ApplyResources(this.colDiscountCode, "colDiscountCode");
      // 
      // colDiscountCodeDescription
      // 
      resources.ApplyResources(this.colDiscountCodeDescription, "colDiscountCodeDescription");
      // 
      // lvDiscountCodes
      // 
      this.lvDiscountCodes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colDiscountCode,
            this.colDiscountCodeDescription,
            this.colDiscountCodePercentage});
      resources.ApplyResources(this.lvDiscountCodes, "lvDiscountCodes");
      this.lvDiscountCodes.FullRowSelect = true;
      this.lvDiscountCodes.Name = "lvDiscountCodes";
      this.helpProvider1.SetShowHelp(this.lvDiscountCodes, ((bool)(resources.GetObject("lvDiscountCodes.ShowHelp"))));
      this.lvDiscountCodes.UseCompatibleStateImageBehavior = false;
      this.lvDiscountCodes.View = System.Windows.Forms.View.Details;
      // 
      // colDiscountCodePercentage
      // 
      resources.ApplyResources(this.colDiscountCodePercentage, "colDiscountCodePercentage");
      // 
      // btnDeleteDiscountCode
      // 
      resources.ApplyResources(this.btnDeleteDiscountCode, "btnDeleteDiscountCode");
      this.btnDeleteDiscountCode.Name = "btnDeleteDiscountCode";
      this.helpProvider1.SetShowHelp(this.btnDeleteDiscountCode, ((bool)(resources.GetObject("btnDeleteDiscountCode.ShowHelp"))));
      this.btnDeleteDiscountCode.Click += new System.EventHandler(this.btnDeleteDiscountCodes_Click);
      // 
      // btnEditDiscountCode
      // 
      resources.ApplyResources(this.btnEditDiscountCode, "btnEditDiscountCode");
      this.btnEditDiscountCode.Name = "btnEditDiscountCode";
      this.helpProvider1.SetShowHelp(this.btnEditDiscountCode, ((bool)(resources.GetObject("btnEditDiscountCode.ShowHelp"))));
      this.btnEditDiscountCode.Click += new System.EventHandler(this.btnEditDiscountCodes_Click);
      // 
      // pnlDiscountCodesBottom
      // 
      this.pnlDiscountCodesBottom.Controls.Add(this.btnDeleteDiscountCode);
      this.pnlDiscountCodesBottom.Controls.Add(this.btnEditDiscountCode);
      resources.ApplyResources(this.pnlDiscountCodesBottom, "pnlDiscountCodesBottom");
      this.pnlDiscountCodesBottom.Name = "pnlDiscountCodesBottom";
      this.helpProvider1.SetShowHelp(this.pnlDiscountCodesBottom, ((bool)(resources.GetObject("pnlDiscountCodesBottom.ShowHelp"))));
      // 
      // pnlDiscountCodesTop
      // 
      this.pnlDiscountCodesTop.Controls.Add(this.tcDiscountCodes);
      resources.ApplyResources(this.pnlDiscountCodesTop, "pnlDiscountCodesTop");
      this.pnlDiscountCodesTop.Name = "pnlDiscountCodesTop";
      this.helpProvider1.SetShowHelp(this.pnlDiscountCodesTop, ((bool)(resources.GetObject("pnlDiscountCodesTop.ShowHelp"))));
      // 
      // tcDiscountCodes
      // 
      this.tcDiscountCodes.Controls.Add(this.tbpDCDefault);
      resources.ApplyResources(this.tcDiscountCodes, "tcDiscountCodes");
      this.tcDiscountCodes.Name = "tcDiscountCodes";
      this.tcDiscountCodes.SelectedIndex = 0;
      this.helpProvider1.SetShowHelp(this.tcDiscountCodes, ((bool)(resources.GetObject("tcDiscountCodes.ShowHelp"))));
      this.tcDiscountCodes.SelectedIndexChanged += new System.EventHandler(this.tcDiscountCodes_SelectedIndexChanged);
      // 
      // tbpDCDefault
      // 
      this.tbpDCDefault.Controls.Add(this.lvDiscountCodes);
      resources.ApplyResources(this.tbpDCDefault, "tbpDCDefault");
      this.tbpDCDefault.Name = "tbpDCDefault";
      this.helpProvider1.SetShowHelp(this.tbpDCDefault, ((bool)(resources.GetObject("tbpDCDefault.ShowHelp"))));
      this.tbpDCDefault.UseVisualStyleBackColor = true;
      // 
      // pnlDiscountCodesTab
      // 
      this.pnlDiscountCodesTab.Controls.Add(this.pnlDiscountCodesTop);
      this.pnlDiscountCodesTab.Controls.Add(this.pnlDiscountCodesBottom);
      resources.ApplyResources(this.pnlDiscountCodesTab, "pnlDiscountCodesTab");
      this.pnlDiscountCodesTab.Name = "pnlDiscountCodesTab";
      this.helpProvider1.SetShowHelp(this.pnlDiscountCodesTab, ((bool)(resources.GetObject("pnlDiscountCodesTab.ShowHelp"))));
      // 
      // tabDiscountCodes
      // 
      this.tabDiscountCodes.Controls.Add(this.pnlDiscountCodesTab);
      resources.ApplyResources(this.tabDiscountCodes, "tabDiscountCodes");
      this.tabDiscountCodes.Name = "tabDiscountCodes";
      this.helpProvider1.SetShowHelp(this.tabDiscountCodes, ((bool)(resources.GetObject("tabDiscountCodes.ShowHelp"))));
      this.tabDiscountCodes.UseVisualStyleBackColor = true;
      // 
      // tabCustomerListPriceCodes
      // 
      this.tabCustomerListPriceCodes.Controls.Add(this.pnlCustomerListPriceCodesTab);
      resources.ApplyResources(this.tabCustomerListPriceCodes, "tabCustomerListPriceCodes");
      this.tabCustomerListPriceCodes.Name = "tabCustomerListPriceCodes";
      this.helpProvider1.SetShowHelp(this.tabCustomerListPriceCodes, ((bool)(resources.GetObject("tabCustomerListPriceCodes.ShowHelp"))));
      this.tabCustomerListPriceCodes.UseVisualStyleBackColor = true;
      // 
      // pnlCustomerListPriceCodesTab
      // 
      this.pnlCustomerListPriceCodesTab.Controls.Add(this.pnlCustomerListPriceCodesTop);
      this.pnlCustomerListPriceCodesTab.Controls.Add(this.pnlCustomerListPriceCodesBottom);
      resources.ApplyResources(this.pnlCustomerListPriceCodesTab, "pnlCustomerListPriceCodesTab");
      this.pnlCustomerListPriceCodesTab.Name = "pnlCustomerListPriceCodesTab";
      this.helpProvider1.SetShowHelp(this.pnlCustomerListPriceCodesTab, ((bool)(resources.GetObject("pnlCustomerListPriceCodesTab.ShowHelp"))));
      // 
      // pnlCustomerListPriceCodesTop
      // 
      this.pnlCustomerListPriceCodesTop.Controls.Add(this.tcCustomerListPriceCodes);
      resources.ApplyResources(this.pnlCustomerListPriceCodesTop, "pnlCustomerListPriceCodesTop");
      this.pnlCustomerListPriceCodesTop.Name = "pnlCustomerListPriceCodesTop";
      this.helpProvider1.SetShowHelp(this.pnlCustomerListPriceCodesTop, ((bool)(resources.GetObject("pnlCustomerListPriceCodesTop.ShowHelp"))));
      // 
      // tcCustomerListPriceCodes
      // 
      this.tcCustomerListPriceCodes.Controls.Add(this.tbpDefault);
      resources.ApplyResources(this.tcCustomerListPriceCodes, "tcCustomerListPriceCodes");
      this.tcCustomerListPriceCodes.Name = "tcCustomerListPriceCodes";
      this.tcCustomerListPriceCodes.SelectedIndex = 0;
      this.helpProvider1.SetShowHelp(this.tcCustomerListPriceCodes, ((bool)(resources.GetObject("tcCustomerListPriceCodes.ShowHelp"))));
      this.tcCustomerListPriceCodes.SelectedIndexChanged += new System.EventHandler(this.tcCustomerListPriceCodes_SelectedIndexChanged);
      // 
      // tbpDefault
      // 
      this.tbpDefault.Controls.Add(this.lvCustomerListPriceCodes);
      resources.ApplyResources(this.tbpDefault, "tbpDefault");
      this.tbpDefault.Name = "tbpDefault";
      this.helpProvider1.SetShowHelp(this.tbpDefault, ((bool)(resources.GetObject("tbpDefault.ShowHelp"))));
      this.tbpDefault.UseVisualStyleBackColor = true;
      // 
      // lvCustomerListPriceCodes
      // 
      this.lvCustomerListPriceCodes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colCustomerListPriceDiscountCode,
            this.colCustomerListPriceDiscountCodeDescription,
            this.colCustomerListPriceDiscountCodePercentage});
      resources.ApplyResources(this.lvCustomerListPriceCodes, "lvCustomerListPriceCodes");
      this.lvCustomerListPriceCodes.FullRowSelect = true;
      this.lvCustomerListPriceCodes.Name = "lvCustomerListPriceCodes";
      this.helpProvider1.SetShowHelp(this.lvCustomerListPriceCodes, ((bool)(resources.GetObject("lvCustomerListPriceCodes.ShowHelp"))));
      this.lvCustomerListPriceCodes.UseCompatibleStateImageBehavior = false;
      this.lvCustomerListPriceCodes.View = System.Windows.Forms.View.Details;
      // 
      // colCustomerListPriceDiscountCode
      // 
      resources.ApplyResources(this.colCustomerListPriceDiscountCode, "colCustomerListPriceDiscountCode");
      // 
      // colCustomerListPriceDiscountCodeDescription
      // 
      resources.ApplyResources(this.colCustomerListPriceDiscountCodeDescription, "colCustomerListPriceDiscountCodeDescription");
      // 
      // colCustomerListPriceDiscountCodePercentage
      // 
      resources.ApplyResources(this.colCustomerListPriceDiscountCodePercentage, "colCustomerListPriceDiscountCodePercentage");
      // 
      // pnlCustomerListPriceCodesBottom
      // 
      this.pnlCustomerListPriceCodesBottom.Controls.Add(this.btnDeleteCustomerListPriceCode);
      this.pnlCustomerListPriceCodesBottom.Controls.Add(this.btnEditCustomerListPriceCode);
      resources.ApplyResources(this.pnlCustomerListPriceCodesBottom, "pnlCustomerListPriceCodesBottom");
      this.pnlCustomerListPriceCodesBottom.Name = "pnlCustomerListPriceCodesBottom";
      this.helpProvider1.SetShowHelp(this.pnlCustomerListPriceCodesBottom, ((bool)(resources.GetObject("pnlCustomerListPriceCodesBottom.ShowHelp"))));
      // 
      // btnDeleteCustomerListPriceCode
      // 
      resources.ApplyResources(this.btnDeleteCustomerListPriceCode, "btnDeleteCustomerListPriceCode");
      this.btnDeleteCustomerListPriceCode.Name = "btnDeleteCustomerListPriceCode";
      this.helpProvider1.SetShowHelp(this.btnDeleteCustomerListPriceCode, ((bool)(resources.GetObject("btnDeleteCustomerListPriceCode.ShowHelp"))));
      this.btnDeleteCustomerListPriceCode.Click += new System.EventHandler(this.btnDeleteDiscountCodes_Click);
      // 
      // btnEditCustomerListPriceCode
      // 
      resources.ApplyResources(this.btnEditCustomerListPriceCode, "btnEditCustomerListPriceCode");
      this.btnEditCustomerListPriceCode.Name = "btnEditCustomerListPriceCode";
      this.helpProvider1.SetShowHelp(this.btnEditCustomerListPriceCode, ((bool)(resources.GetObject("btnEditCustomerListPriceCode.ShowHelp"))));
      this.btnEditCustomerListPriceCode.Click += new System.EventHandler(this.btnEditDiscountCodes_Click);
      // 
      // tcPrefs
      // 
      this.tcPrefs.Controls.Add(this.tpPrefDefault);
      resources.ApplyResources(this.tcPrefs, "tcPrefs");
      this.tcPrefs.Name = "tcPrefs";
      this.tcPrefs.SelectedIndex = 0;
      this.helpProvider1.SetShowHelp(this.tcPrefs, ((bool)(resources.GetObject("tcPrefs.ShowHelp"))));
      this.tcPrefs.SelectedIndexChanged += new System.EventHandler(this.tcPrefs_SelectedIndexChanged);
      // 
      // tpPrefDefault
      // 
      this.tpPrefDefault.Controls.Add(this.propControl1);
      resources.ApplyResources(this.tpPrefDefault, "tpPrefDefault");
      this.tpPrefDefault.Name = "tpPrefDefault";
      this.helpProvider1.SetShowHelp(this.tpPrefDefault, ((bool)(resources.GetObject("tpPrefDefault.ShowHelp"))));
      this.tpPrefDefault.UseVisualStyleBackColor = true;
      // 
      // propControl1
      // 
      this.propControl1.AutoAdvanceToAnyProperty = false;
      this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
      resources.ApplyResources(this.propControl1, "propControl1");
      this.propControl1.EnableAutoAdvance = false;
      this.propControl1.GoToNextControlOnEnter = false;
      this.propControl1.HelpDisabled = false;
      this.propControl1.HideSelection = true;
      this.propControl1.Name = "propControl1";
      this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
      this.helpProvider1.SetShowHelp(this.propControl1, ((bool)(resources.GetObject("propControl1.ShowHelp"))));
      this.propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChanged);
      this.propControl1.Load += new System.EventHandler(this.propControl1_Load);
      // 
      // pnlCustomButtons
      // 
      resources.ApplyResources(this.pnlCustomButtons, "pnlCustomButtons");
      this.pnlCustomButtons.BackColor = System.Drawing.SystemColors.Control;
      this.pnlCustomButtons.Name = "pnlCustomButtons";
      this.helpProvider1.SetShowHelp(this.pnlCustomButtons, ((bool)(resources.GetObject("pnlCustomButtons.ShowHelp"))));
      this.pnlCustomButtons.Paint += new System.Windows.Forms.PaintEventHandler(this.pnlCustomButtons_Paint);
      // 
      // tabPreferences
      // 
      this.tabPreferences.Controls.Add(this.tcPrefs);
      resources.ApplyResources(this.tabPreferences, "tabPreferences");
      this.tabPreferences.Name = "tabPreferences";
      this.helpProvider1.SetShowHelp(this.tabPreferences, ((bool)(resources.GetObject("tabPreferences.ShowHelp"))));
      this.tabPreferences.UseVisualStyleBackColor = true;
      // 
      // tcPreferencesAll
      // 
      this.tcPreferencesAll.Controls.Add(this.tabPreferences);
      this.tcPreferencesAll.Controls.Add(this.tabPricing);
      this.tcPreferencesAll.Controls.Add(this.tabDiscountCodes);
      this.tcPreferencesAll.Controls.Add(this.tabCustomerListPriceCodes);
      this.tcPreferencesAll.Controls.Add(this.tabPageDisclaimer);
      this.tcPreferencesAll.Controls.Add(this.tabPageTouchTimes);
      resources.ApplyResources(this.tcPreferencesAll, "tcPreferencesAll");
      this.tcPreferencesAll.Name = "tcPreferencesAll";
      this.tcPreferencesAll.SelectedIndex = 0;
      this.helpProvider1.SetShowHelp(this.tcPreferencesAll, ((bool)(resources.GetObject("tcPreferencesAll.ShowHelp"))));
      this.tcPreferencesAll.SelectedIndexChanged += new System.EventHandler(this.tcPreferencesAll_SelectedIndexChanged);
      // 
      // tabPricing
      // 
      this.tabPricing.Controls.Add(this.pnlProfileDetail);
      this.tabPricing.Controls.Add(this.pnlProfileSelectOverride);
      this.tabPricing.Controls.Add(this.pnlOption);
      resources.ApplyResources(this.tabPricing, "tabPricing");
      this.tabPricing.Name = "tabPricing";
      this.helpProvider1.SetShowHelp(this.tabPricing, ((bool)(resources.GetObject("tabPricing.ShowHelp"))));
      this.tabPricing.UseVisualStyleBackColor = true;
      // 
      // pnlProfileDetail
      // 
      this.pnlProfileDetail.Controls.Add(this.generalPricingPreferencesControl);
      this.pnlProfileDetail.Controls.Add(this.pricingProfileGroupsControl);
      resources.ApplyResources(this.pnlProfileDetail, "pnlProfileDetail");
      this.pnlProfileDetail.Name = "pnlProfileDetail";
      this.helpProvider1.SetShowHelp(this.pnlProfileDetail, ((bool)(resources.GetObject("pnlProfileDetail.ShowHelp"))));
      // 
      // generalPricingPreferencesControl
      // 
      resources.ApplyResources(this.generalPricingPreferencesControl, "generalPricingPreferencesControl");
      this.generalPricingPreferencesControl.Name = "generalPricingPreferencesControl";
      this.helpProvider1.SetShowHelp(this.generalPricingPreferencesControl, ((bool)(resources.GetObject("generalPricingPreferencesControl.ShowHelp"))));
      this.generalPricingPreferencesControl.Load += new System.EventHandler(this.generalPricingPreferencesControl_Load);
      // 
      // pricingProfileGroupsControl
      // 
      resources.ApplyResources(this.pricingProfileGroupsControl, "pricingProfileGroupsControl");
      this.pricingProfileGroupsControl.Name = "pricingProfileGroupsControl";
      this.helpProvider1.SetShowHelp(this.pricingProfileGroupsControl, ((bool)(resources.GetObject("pricingProfileGroupsControl.ShowHelp"))));
      // 
      // pnlProfileSelectOverride
      // 
      this.pnlProfileSelectOverride.Controls.Add(this.pnlOverride);
      this.pnlProfileSelectOverride.Controls.Add(this.pnlProfileSelect);
      resources.ApplyResources(this.pnlProfileSelectOverride, "pnlProfileSelectOverride");
      this.pnlProfileSelectOverride.Name = "pnlProfileSelectOverride";
      this.helpProvider1.SetShowHelp(this.pnlProfileSelectOverride, ((bool)(resources.GetObject("pnlProfileSelectOverride.ShowHelp"))));
      // 
      // pnlOverride
      // 
      this.pnlOverride.Controls.Add(this.chkOverride);
      resources.ApplyResources(this.pnlOverride, "pnlOverride");
      this.pnlOverride.Name = "pnlOverride";
      this.helpProvider1.SetShowHelp(this.pnlOverride, ((bool)(resources.GetObject("pnlOverride.ShowHelp"))));
      // 
      // chkOverride
      // 
      resources.ApplyResources(this.chkOverride, "chkOverride");
      this.chkOverride.Name = "chkOverride";
      this.helpProvider1.SetShowHelp(this.chkOverride, ((bool)(resources.GetObject("chkOverride.ShowHelp"))));
      this.chkOverride.UseVisualStyleBackColor = true;
      this.chkOverride.CheckedChanged += new System.EventHandler(this.chkOverride_CheckedChanged);
      // 
      // pnlProfileSelect
      // 
      this.pnlProfileSelect.Controls.Add(this.cmbProfile);
      this.pnlProfileSelect.Controls.Add(this.lblProfile);
      resources.ApplyResources(this.pnlProfileSelect, "pnlProfileSelect");
      this.pnlProfileSelect.Name = "pnlProfileSelect";
      this.helpProvider1.SetShowHelp(this.pnlProfileSelect, ((bool)(resources.GetObject("pnlProfileSelect.ShowHelp"))));
      // 
      // cmbProfile
      // 
      this.cmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cmbProfile.FormattingEnabled = true;
      resources.ApplyResources(this.cmbProfile, "cmbProfile");
      this.cmbProfile.Name = "cmbProfile";
      this.helpProvider1.SetShowHelp(this.cmbProfile, ((bool)(resources.GetObject("cmbProfile.ShowHelp"))));
      this.cmbProfile.SelectedIndexChanged += new System.EventHandler(this.cmbProfile_SelectedIndexChanged);
      // 
      // lblProfile
      // 
      resources.ApplyResources(this.lblProfile, "lblProfile");
      this.lblProfile.Name = "lblProfile";
      this.helpProvider1.SetShowHelp(this.lblProfile, ((bool)(resources.GetObject("lblProfile.ShowHelp"))));
      // 
      // pnlOption
      // 
      this.pnlOption.Controls.Add(this.radioNo);
      this.pnlOption.Controls.Add(this.radioYes);
      this.pnlOption.Controls.Add(this.lblPricingProfile);
      resources.ApplyResources(this.pnlOption, "pnlOption");
      this.pnlOption.Name = "pnlOption";
      this.helpProvider1.SetShowHelp(this.pnlOption, ((bool)(resources.GetObject("pnlOption.ShowHelp"))));
      // 
      // radioNo
      // 
      resources.ApplyResources(this.radioNo, "radioNo");
      this.radioNo.Name = "radioNo";
      this.helpProvider1.SetShowHelp(this.radioNo, ((bool)(resources.GetObject("radioNo.ShowHelp"))));
      this.radioNo.TabStop = true;
      this.radioNo.UseVisualStyleBackColor = true;
      this.radioNo.CheckedChanged += new System.EventHandler(this.radioNo_CheckedChanged);
      // 
      // radioYes
      // 
      resources.ApplyResources(this.radioYes, "radioYes");
      this.radioYes.Name = "radioYes";
      this.helpProvider1.SetShowHelp(this.radioYes, ((bool)(resources.GetObject("radioYes.ShowHelp"))));
      this.radioYes.TabStop = true;
      this.radioYes.UseVisualStyleBackColor = true;
      this.radioYes.CheckedChanged += new System.EventHandler(this.radioYes_CheckedChanged);
      // 
      // lblPricingProfile
      // 
      resources.ApplyResources(this.lblPricingProfile, "lblPricingProfile");
      this.lblPricingProfile.Name = "lblPricingProfile";
      this.helpProvider1.SetShowHelp(this.lblPricingProfile, ((bool)(resources.GetObject("lblPricingProfile.ShowHelp"))));
      // 
      // tabPageDisclaimer
      // 
      this.tabPageDisclaimer.Controls.Add(this.textBoxDisclaimer);
      resources.ApplyResources(this.tabPageDisclaimer, "tabPageDisclaimer");
      this.tabPageDisclaimer.Name = "tabPageDisclaimer";
      this.helpProvider1.SetShowHelp(this.tabPageDisclaimer, ((bool)(resources.GetObject("tabPageDisclaimer.ShowHelp"))));
      this.tabPageDisclaimer.UseVisualStyleBackColor = true;
      // 
      // textBoxDisclaimer
      // 
      this.textBoxDisclaimer.AcceptsReturn = true;
      resources.ApplyResources(this.textBoxDisclaimer, "textBoxDisclaimer");
      this.textBoxDisclaimer.Name = "textBoxDisclaimer";
      this.helpProvider1.SetShowHelp(this.textBoxDisclaimer, ((bool)(resources.GetObject("textBoxDisclaimer.ShowHelp"))));
      // 
      // tabPageTouchTimes
      // 
      this.tabPageTouchTimes.Controls.Add(this.touchTimePricingControl1);
      resources.ApplyResources(this.tabPageTouchTimes, "tabPageTouchTimes");
      this.tabPageTouchTimes.Name = "tabPageTouchTimes";
      this.helpProvider1.SetShowHelp(this.tabPageTouchTimes, ((bool)(resources.GetObject("tabPageTouchTimes.ShowHelp"))));
      this.tabPageTouchTimes.UseVisualStyleBackColor = true;
      // 
      // touchTimePricingControl1
      // 
      resources.ApplyResources(this.touchTimePricingControl1, "touchTimePricingControl1");
      this.touchTimePricingControl1.Name = "touchTimePricingControl1";
      this.helpProvider1.SetShowHelp(this.touchTimePricingControl1, ((bool)(resources.GetObject("touchTimePricingControl1.ShowHelp"))));
      // 
      // imageList1
      // 
      this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
      this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
      this.imageList1.Images.SetKeyName(0, "");
      this.imageList1.Images.SetKeyName(1, "");
      // 
      // errorProviderPrefs
      // 
      this.errorProviderPrefs.ContainerControl = this;
      // 
      // PreferencesDisplay
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.tcPreferencesAll);
      this.Controls.Add(this.pnlCustomButtons);
      this.Name = "PreferencesDisplay";
      this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
      this.pnlDiscountCodesBottom.ResumeLayout(false);
      this.pnlDiscountCodesTop.ResumeLayout(false);
      this.tcDiscountCodes.ResumeLayout(false);
      this.tbpDCDefault.ResumeLayout(false);
      this.pnlDiscountCodesTab.ResumeLayout(false);
      this.tabDiscountCodes.ResumeLayout(false);
      this.tabCustomerListPriceCodes.ResumeLayout(false);
      this.pnlCustomerListPriceCodesTab.ResumeLayout(false);
      this.pnlCustomerListPriceCodesTop.ResumeLayout(false);
      this.tcCustomerListPriceCodes.ResumeLayout(false);
      this.tbpDefault.ResumeLayout(false);
      this.pnlCustomerListPriceCodesBottom.ResumeLayout(false);
      this.tcPrefs.ResumeLayout(false);
      this.tpPrefDefault.ResumeLayout(false);
      this.tabPreferences.ResumeLayout(false);
      this.tcPreferencesAll.ResumeLayout(false);
      this.tabPricing.ResumeLayout(false);
      this.pnlProfileDetail.ResumeLayout(false);
      this.pnlProfileSelectOverride.ResumeLayout(false);
      this.pnlOverride.ResumeLayout(false);
      this.pnlOverride.PerformLayout();
      this.pnlProfileSelect.ResumeLayout(false);
      this.pnlProfileSelect.PerformLayout();
      this.pnlOption.ResumeLayout(false);
      this.pnlOption.PerformLayout();
      this.tabPageDisclaimer.ResumeLayout(false);
      this.tabPageDisclaimer.PerformLayout();
      this.tabPageTouchTimes.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderPrefs)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion

  }
}
