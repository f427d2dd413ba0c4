/*
 * Acts as a configurator for custom line items. It reads its settings from encrypted configuration
 * files and user security XML, takes serialized parameters from the host, and shows a modal
 * AddForm to add or edit a line item master, then serializes the result back into the ref
 * parameters. Configuration parsing, property setters (UserObj, AppConfig, AvailableDiscounts,
 * AppIconImage) and Initialize all fill shared private fields that AddOrEditLineItemMaster later
 * hands to the form, so those should be set before a line is added or edited. Many interface
 * members only store a value, return a fixed result or throw. When DestoryControlsInDispose is
 * set, Dispose disposes the WinForms windows of the calling thread through native window
 * enumeration.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LineItemConfigurator.UI;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using WeltaRia;
using ZALDETIA.ApplicationConfiguration;
using System.Reflection;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.PerformanceData;
using System.Collections.Generic;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.LineItemConfigurator {
  /// <summary>
  /// Deriving from MarshalByRefObject lets a host in another application domain call this instance
  /// through a proxy, which is why members exchange serialized strings rather than rich objects.
  /// </summary>
  public class LineItemConfigurator : MarshalByRefObject, IConfigurator, IConfiguratorNoDomainExtentions {

    #region Variable Declarations

    /// <summary>
    /// When true, Dispose goes through WinFormsHelper.Cleanup and disposes every WinForms top-level
    /// window of the calling thread, not just the form this class opened.
    /// </summary>
    private bool bDestoryControlsInDispose = false;
    private Guid currentVer;
    private int versionnum;
    private string operatingPath;
    private Guid configuratorID = Guid.Empty;
    private int pkversionnum;
    private string sprivatepath;
    private bool bdebug;
    private Icon iconAppIcon;

    private bool bKeepOverRidePricing = false;
    /// <summary>
    /// Passed to AddForm on each add or edit, while bKeepOverRidePricing is only stored and
    /// returned by its property.
    /// </summary>
    private bool m_bKeepOverriddenCustomerPricing = false;

    private bool bReadOnly;
    /// <summary>
    /// Starts as an empty list and is replaced wholesale by the AvailableDiscounts setter, so it is
    /// not null unless the list type's own loading changes that; AddOrEditLineItemMaster scans it
    /// for the default discount and custom product code discounts.
    /// </summary>
    private clsNamefValueList m_oDiscounts = new clsNamefValueList();
    private int m_iLatestVersionNumber = 1;
    private bool m_bIsDealerQuoteLine = false;
    private DateTime m_dtMarkupDate = DateTime.MinValue;

    /// <summary>
    /// Built lazily from m_sAppConfigCP by PrepareAppConfigCP; once built it is not rebuilt, even
    /// if AppConfig is set again.
    /// </summary>
    private ApplicationConfiguration.clsApplicationConfiguration m_oAppConfigCP;
    private string m_sAppConfigCP;
    private string sUserXML;
    private String sUserObj;

    /// <summary>
    /// Taken from the Manufacturer flag of the user deserialized in the UserObj setter; stays false
    /// until a non-empty UserObj is set.
    /// </summary>
    private bool m_bManufacturer = false;

    /// <summary>
    /// The fields from here to m_sDefaultDiscountToApply are filled by ProcessNode from
    /// configuration attributes and then handed to AddForm.
    /// </summary>
    private bool bLeadTimeVisible;
    private bool bUseMultiLevelBom;
    private bool bAllowPickListOnly;
    private string leadTimeValue;
    private bool m_DisallowNegativeQuantity = false;
    private bool m_bAllowNegativePrices = false;
    private LocalDataAccessTypes eLocalDataAccessType = LocalDataAccessTypes.Access;
    private bool m_bHideProductCode = false;
    private string m_sDefaultDiscountToApply = string.Empty;

    /// <summary>
    /// Stays null unless configuration holds a non-empty CustomLineProductCodes element; null turns
    /// off the product code matching in AddOrEditLineItemMaster.
    /// </summary>
    private CustomLineProductCodeList m_oCustomLineProductCodes = null;

    private string m_sManufacturerPriceName = "Manufacturer Price";
    private string m_sDealerPriceName = "Dealer Price";
    private bool m_bShowDealerPrice = true;

    private bool m_bKeepLineNumbersOnCopy = false;
    private bool m_bAllowPerformanceDataToBeWritten = false;
    private bool m_bShowInstallableFlag = false;
    private string spkpath = "";

    /// <summary>
    /// Write-only through NextMinorLineNumber and passed unchanged to AddForm.
    /// </summary>
    private int m_iNextMinorLineNumber = 1;

    /// <summary>
    /// Created by the AppConfig setter; until AppConfig is set, AddForm receives null here.
    /// </summary>
    private DataAccess m_oDataAccess;
    private bool m_DescriptionVisible = true;
    private bool m_BOMVisible = true;
    private bool m_MfgPriceVisible = true;
    private bool m_MfgCostVisible = true;
    /// <summary>
    /// Both brand dictionaries are created on the first Add call and hold one entry per brand ID,
    /// the latest value winning.
    /// </summary>
    private Dictionary<int, Guid> m_brandConfiguratorVersions = null;
    private Dictionary<int, int> m_brandPKversions = null;
    private CommonLibrary.NomenclaturePKTestResultData m_oNomenclaturePKTestData = null;

    #endregion

    public string GetAssessmentGridConfigurationSerialized(int[] brands) {
      return string.Empty;
    }

    public LineItemConfigurator() {
    }
    /// <summary>
    /// Returning null gives the remote object an infinite lease, so the proxy stays usable for as
    /// long as the host holds it instead of expiring after the default lease time.
    /// </summary>
    public override object InitializeLifetimeService() {
      return null;
    }

    public string ProdNodeImageOverlayRepositorySerialized { protected get; set; }

    public bool AllowPerformanceDataToBeWritten {
      get { return m_bAllowPerformanceDataToBeWritten; }
      set { m_bAllowPerformanceDataToBeWritten = value; }
    }

    public WebConfiguratorContext WebContext { get; set; }

    public CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }

    public WeltaRia.Log.LogUtility CallerVerboseDebugLog { get; set; }

    public string CentralizedProductFilterRules { get; set; }

    public string PreferenceGroupsConfigurationXML { get; set; }

    public string WarrantiesAvailableSerialized { get { return null; } set { } }

    public List<int> BrandsAllowed { get { return null; } set { } }
    public int CurrentBrandID { get { return 0; } set { } }
    /// <summary>
    /// Returns the stored value as is; nothing here requires Initialize to have run first.
    /// </summary>
    public int GetLatestVersionNumberWithoutInitialize() {
      return LatestVersionNumber;
    }

    /// <summary>
    /// Echoes the input list unchanged; AllowPKModifications has no effect.
    /// </summary>
    public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications) {
      return sBrandListSerialized;
    }

    public int NextMinorLineNumber {
      set { m_iNextMinorLineNumber = value; }
    }

    // need to implement some interface functions
    #region IConfigurator Members

    public Guid CurrentVersion {
      get { return this.currentVer; }
      set { this.currentVer = value; }
    }

    public int CurrentVersionNumber {
      get { return this.versionnum; }
      set { this.versionnum = value; }
    }

    public string ManufacturerPriceName {
      get { return m_sManufacturerPriceName; }
      set { m_sManufacturerPriceName = value; }
    }

    public string DealerPriceName {
      get { return m_sDealerPriceName; }
      set { m_sDealerPriceName = value; }
    }

    public bool ShowDealerPrice {
      get { return m_bShowDealerPrice; }
      set { m_bShowDealerPrice = value; }
    }

    public int LatestVersionNumber {
      get { return this.m_iLatestVersionNumber; }
      set { m_iLatestVersionNumber = value; }
    }

    public string PKVersionXML
    {
      set {
      }
    }

    public bool UseRaptorDBForTestPK { get; set; }

    public System.Collections.ArrayList GetPrimeContainers(string olomm, int DrawSection)
    {
      return new System.Collections.ArrayList();
    }

    public System.Collections.ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection) {
      return new System.Collections.ArrayList();
    }

    /// <summary>
    /// Deserializes the master, lets MultilevelBom.LoadCustomLineBOM fill it, and writes the
    /// reserialized master back into lom whether or not a BOM was generated.
    /// </summary>
    public bool GenerateBOM(ref string lom) {
      CommonLibrary.Quotation.clsLineItemMaster li = new CommonLibrary.Quotation.clsLineItemMaster();
      li.LoadSerialization(lom);

      bool bGenerated = MultilevelBom.LoadCustomLineBOM(li);
      lom = li.GetSerialization();
      return bGenerated;
    }

    public int CompiledPKDLLType {
      set { }
    }

    public bool IsDealerQuoteLine {
      set {
        m_bIsDealerQuoteLine = value;
      }
    }

    #region Email
    public string EmailMessages {
      // Each read builds a new empty group, so no messages ever accumulate.
      get { return new CommonLibrary.EmailMessageGroup().GetSerialization(); }
    }
    #endregion

    public bool DestoryControlsInDispose {
      get {
        return this.bDestoryControlsInDispose;
      }
      set {
        this.bDestoryControlsInDispose = value;
      }
    }

    public bool GetLineItemMaster(ref string lom) {
      // implemented in DotNet configurator
      return true;
    }

    public bool ValidItemCode(string Code) {
      // implemented in DotNet configurator
      return false;
    }

    public bool LockMullType {
      set { }
    }

    public Guid ConfiguratorID {
      get { return this.configuratorID; }
      set { this.configuratorID = value; }
    }

    public string Token
    {
      set { }
    }

    public string UserXML
    {
      get { return this.sUserXML; }
      set { this.sUserXML = value; }
    }

    public bool CalculateDPRatings
    {
      set { }
    }

    public bool KeepOverRidePricing {
      get { return bKeepOverRidePricing; }
      set { bKeepOverRidePricing = value; }
    }

    public bool KeepOverriddenCustomerPricing {
      get { return m_bKeepOverriddenCustomerPricing; }
      set { m_bKeepOverriddenCustomerPricing = value; }
    }

    public String UserObj {
      get { return this.sUserObj; }
      set {
        this.sUserObj = value;
        if(!String.IsNullOrEmpty(this.sUserObj)) {
					// An empty or null value leaves m_bManufacturer at its previous value rather
					// than resetting it.
					User.clsUser theUser = new User.clsUser();
          theUser.LoadSerialization(sUserObj);
          this.m_bManufacturer = theUser.Manufacturer;
        }
      }
    }

    public int PKVersionNumber {
      get { return this.pkversionnum; }
      set { this.pkversionnum = value; }
    }

    /// <summary>
    /// Adds the specified version to a dictionary.
    /// </summary>
    /// <param name="brandID">The brand ID.</param>
    /// <param name="version">The version.</param>
    public void AddBrandConfiguraotrVersion(int brandID, Guid version) {
      // Lazily creates the dictionary; adding a brand again overwrites its earlier version instead
      // of throwing on the duplicate key.
      if (m_brandConfiguratorVersions == null) {
        m_brandConfiguratorVersions = new Dictionary<int, Guid>();
      }

      if (m_brandConfiguratorVersions.ContainsKey(brandID)) {
        m_brandConfiguratorVersions[brandID] = version;
      } else {
        m_brandConfiguratorVersions.Add(brandID, version);
      }
    }

    /// <summary>
    /// Gets or sets the icon used for the left corner of the configurator
    /// </summary>
    public Icon AppIcon
    {
      set
      {
        throw new System.Exception("AppIcon property should no longer be used.  Use AppIconImage instead.  This property is not compatiable with appDomains");
      }
    }

    public string AppIconImage
    {
      set
      {
        // The value must be base64 text of icon data; invalid base64 makes
        // Convert.FromBase64String throw FormatException and the previous icon is kept.
        MemoryStream ms = new MemoryStream(Convert.FromBase64String(value));

        this.iconAppIcon = new Icon(ms);
      }
    }

    public string AvailableDiscounts
    {
      get
      {
        // The serialized list reflects the last value set, or an empty list if nothing was set.
        return m_oDiscounts.GetSerialization();
      }
      set
      {
        // Setting always discards the old list first, so a null or empty value clears all
        // discounts instead of keeping the previous ones.
        m_oDiscounts = new clsNamefValueList();
        if(!String.IsNullOrEmpty(value)) {
          m_oDiscounts.LoadSerialization(value);
        }
      }
    }

    public string AvailablePromotions {
      get {
        return null;
      }
      set {
      }
    }

    public void SetPKVendorConfiguratorData(string vendorBackendName, string ConfiguratorData) {
    }

    public void Initialize(string preferences)
    {
      // A null override makes LoadConfiguration read the config files from the directory of this
      // assembly.
      Initialize(preferences, null);
    }

    public void Initialize(string preferences, string configFileOverridePath)
    {
      // Configuration must load first so that the security checks below can narrow what it set.
      // Because of the m_BOMVisible test, security can only hide the BOM and never show it. For
      // example, BOMVisible="false" in config stays false, while true plus the HideCustomLineBOM
      // right gives false.
      this.LoadConfiguration(configFileOverridePath);
      if (m_BOMVisible && !string.IsNullOrEmpty(this.sUserXML)) {
        m_BOMVisible = !User.UserSecurityParser.ValidateSecurity(this.sUserXML, "HideCustomLineBOM");
      }

      if (!string.IsNullOrEmpty(this.sUserXML)) {
        // Without UserXML this flag keeps its default of false, so the installable flag is only
        // shown when the user's security grants it.
        m_bShowInstallableFlag = User.UserSecurityParser.ValidateSecurity(this.sUserXML, "CustomLineShowInstallableFlag");
      }
    }

    public string OperatingPath
    {
      get { return this.operatingPath; }
      set { this.operatingPath = value; }
    }

    public string PKPath
    {
      get { return spkpath; }
      set { spkpath = value; }
    }

    public string PrivatePath
    {
      get { return this.sprivatepath; }
      set
      {
        this.sprivatepath = value;
        // Each assignment also registers the path with PrivateBinPathManager, so setting it
        // repeatedly registers it again.
        PrivateBinPathManager.AddPrivateBinPath(sprivatepath);
      }
    }
    public ConfiguratorDataAccessModes DataAccessMode { get; set; }

    public Boolean DebugMode
    {
      get { return bdebug; }
      set { this.bdebug = value; }
    }

    public int ManufacturerMeasurementType
    {
      set { }
    }

    public int UserMeasurementType
    {
      set { }
    }

    public bool ModifyBom(ref string BomXML, Guid LineItemID)
    {
      return false;  //not implemented
    }


    public bool ShowPKErrorDialog
    {
      set { }
    }

    public bool ReadOnly
    {
      set { this.bReadOnly = value; }
    }

    public string ClientInfo {
      get { return null; }
      set { }
    }

    public string AppConfig {
      set {
        this.m_sAppConfigCP = value;
        this.PrepareAppConfigCP();
        // The DataAccess first argument is the text after the last '=' in the connection string;
        // for "...;Database=Q1" it is "Q1", and with no '=' LastIndexOf gives -1, so the whole
        // string is used. PrepareAppConfigCP only builds the configuration if none exists yet.
        this.m_oDataAccess = new UI.DataAccess(this.m_oAppConfigCP.SQLServerConnectionString.Substring(this.m_oAppConfigCP.SQLServerConnectionString.LastIndexOf("=") + 1), m_oAppConfigCP.SQLServerConnectionString, false);

      }
    }

    public string ApplicationObjectSerialized { protected get; set; }

    public bool SpecialOrderUnit
    {
      get { return false; }
      set { }
    }


    public LocalDataAccessTypes LocalDataAccessType
    {
      get { return this.eLocalDataAccessType; }
      set { this.eLocalDataAccessType = value; }
    }

    public bool NewEDILineItemMaster(ref string olom,
                                     string EdiData,
                                     ref string ErrorMessage) {
      return false;
    }

    public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
    {
      return null;
    }


    public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results) {
      throw new NotImplementedException();
    }
    //DotNetConfigurator is not designed to implement common "window"configurator functionality
    public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
    {
      throw new NotImplementedException();
    }
    public bool GetWindowsetsForPKTesting(ref string windowsets)
    {
      throw new NotImplementedException();
    }
    public bool GetAttributeListForPKTesting(ref string attributes)
    {
      throw new NotImplementedException();
    }

    public int FractionTolerance
    {
      set { }
    }

    public void Dispose() {
      // Without the flag, Dispose does nothing, leaving any forms and controls to their owners.
      if(this.bDestoryControlsInDispose) {
        this.ThisDocument_Close();
      }
    }


    public bool ScreensRequired
    {
      set { }
    }
		
		public DateTime EffectiveDate {
			set {}
		}    

    /// <summary>
    /// Gets a value indicating whether to use the line item description in the multiple path quote templates.  This property is
    /// named after the corresponding configurator option in the configurators config file.
    /// </summary>
    public bool UseLineItemDescriptionInTemplate { get; private set; }

    public int ConfiguratorType {
      set { }
    }

    public ConfiguratorTypes? ParentConfiguratorType { get; set; }

    public ConfiguratorReturnCode ReturnCode
    {
      get { return ConfiguratorReturnCode.Normal; }
    }

    public string ReturnCodeSupplement
    {
      get { return null; }
    }

    public bool GenerateBOMForUnitConfig(ref CommonLibrary.Quotation.clsLineItemMaster lom) {
      throw new NotSupportedException();
    }

    public bool GenerateBOMForUnitConfig(ref string olom) {
      throw new NotSupportedException();
    }    

    /// <summary>
    /// Reports success without touching the parameters.
    /// </summary>
    public TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization) { return TranslatorReturnCodes.Success; }

    public bool NewLineItemMasterFromXML(ref string sParams) {
      return false;
    }


    public bool NewLineItemMasterMulti(ref string sParams) {
      // Deserializes the parameters, runs the add dialog on the contained master, and on success
      // returns a one-item list holding the same master as well as the master itself.
      ConfiguratorLineItemMasterParams p = new ConfiguratorLineItemMasterParams();
      p.LoadSerialization(sParams);
      clsLineItemMaster lom = p.LineItemMaster;

      bool bSuccess = this.AddOrEditLineItemMaster(lom, false);
      if (bSuccess){
        LineItemMasterList newList = new LineItemMasterList();
        newList.Add(lom);

        p.LineItemMasterList = newList;
        p.LineItemMaster = lom;
      }

      // The parameters are reserialized even when the dialog was cancelled, so on failure the
      // caller gets its input back.
      sParams = p.GetSerialization();
      return bSuccess;
    }

    public bool NewLineItemMasterFromWindowSetID(ref string sParams) {
      //not implemented in DotnetConfigurator
      throw new NotImplementedException();
    }

    public bool NewLineItemMasterFromQuickCode(ref string sParams) {
      //not implemented in DotnetConfigurator
      return false;
    }

    public bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage) {
      return true;
    }

    public bool NewLineItemMasterSingle(ref string sParams) {
      ConfiguratorLineItemMasterParams p = new ConfiguratorLineItemMasterParams();
      p.LoadSerialization(sParams);

      // Same as the multi variant but with no list; IsEdit false means new-line post-processing
      // runs after an OK.
      bool bret = this.AddOrEditLineItemMaster(p.LineItemMaster, false);
      sParams = p.GetSerialization();
      return bret;
    }

    public bool EditLineItemMaster(ref string sParams) {
      ConfiguratorLineItemMasterParams p = new ConfiguratorLineItemMasterParams();
      p.LoadSerialization(sParams);

      // IsEdit true passes edit mode to the form and skips the room default and packing charge
      // clamp applied to new lines.
      bool bret = this.AddOrEditLineItemMaster(p.LineItemMaster, true);
      sParams = p.GetSerialization();
      return bret;
    }

    public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView) {
      throw new NotImplementedException();
    }

    /// <summary>
    /// Resolves the discount objects, shows AddForm modally with all configured options, and on OK
    /// for a new master applies defaults. Returns true only when the dialog ends with OK.
    /// </summary>
    private bool AddOrEditLineItemMaster(clsLineItemMaster LineItemMaster, bool IsEdit) {
      clsNamefValue defaultDiscount = null;
      if(null != this.m_oDiscounts) {
        bool applyDefaultDiscount = !string.IsNullOrEmpty(this.m_sDefaultDiscountToApply);
        bool useCustomProductCodes = null != this.m_oCustomLineProductCodes;
        if(useCustomProductCodes || applyDefaultDiscount) {
          // The default discount match ignores case and the last matching name wins. Custom
          // product code matching uses plain Equals, so it is case-sensitive, and every custom
          // line with that discount name receives the same discount object.
          foreach(clsNamefValue nfv in this.m_oDiscounts) {
            string name = nfv.Name;
            if(applyDefaultDiscount && name.Equals(this.m_sDefaultDiscountToApply, StringComparison.OrdinalIgnoreCase)) {
              defaultDiscount = nfv;
            }

            if(useCustomProductCodes) {
              foreach(CustomLineProductCode customLine in this.m_oCustomLineProductCodes) {
                if(name.Equals(customLine.DiscountName)) {
                  customLine.DiscountObject = nfv;
                }
              }
            }
          }
        }
      }

      // Ensures m_oAppConfigCP exists before its CustomLine and CommentDefaultValue settings are
      // read; if AppConfig was never set, a default configuration built with (null, true) is used.
      this.PrepareAppConfigCP();

      // The form gets the master being edited plus every visibility, pricing and permission option
      // gathered from configuration, security, the host properties and the resolved discounts.
      AddForm frm = new AddForm(this.ApplicationObject, LineItemMaster,
        this.bLeadTimeVisible,
        this.configuratorID, this.CurrentVersion, this.bUseMultiLevelBom,
        this.bReadOnly, this.bAllowPickListOnly, this.leadTimeValue, IsEdit,
        this.m_iNextMinorLineNumber, this.m_DisallowNegativeQuantity, this.m_DescriptionVisible,
        this.m_BOMVisible, this.m_MfgPriceVisible, this.m_MfgCostVisible, this.m_bManufacturer,
        this.m_bAllowNegativePrices, this.m_bIsDealerQuoteLine, this.m_bHideProductCode,
        defaultDiscount, m_sManufacturerPriceName, m_sDealerPriceName, m_bShowDealerPrice, this.UseLineItemDescriptionInTemplate, this.m_bKeepOverriddenCustomerPricing, 
        this.m_oCustomLineProductCodes,
        this.iconAppIcon,
        this.m_oAppConfigCP.CustomLineAllowInstallableFlag, this.m_oAppConfigCP.CustomLineInstallableFlagName,
        this.m_oAppConfigCP.CustomLineAllowLaborCharge,
        m_bShowInstallableFlag, this.m_oDataAccess, this.Quote);

      // Any result other than OK, such as Cancel or closing the window, counts as failure.
      bool bSuccess = (frm.ShowDialog() == DialogResult.OK);

      if (bSuccess && (!IsEdit)) {
        // Only for new masters: quantity changes will not call back into the configurator, and
        // every room is set to the configured comment default.
        LineItemMaster.CallConfiguratorOnQtyChange = false;
        LineItemMaster.SetAllRoom(this.m_oAppConfigCP.CommentDefaultValue);
        //decided that negative packing charges will not be allowed  adding this fix to the name and value pair processing deps
        foreach (clsLineItem oLineItem in LineItemMaster.LineItems) {
          // A packing charge of -5 becomes 0; zero and positive charges are kept.
          if (oLineItem.PackingCharge < 0) {
            oLineItem.PackingCharge = 0;
          }
        }
      }

      return bSuccess;
    }


    public bool LoadLineItemMaster(string lom) {
      CommonLibrary.Quotation.clsLineItemMaster lineitemmaster = new CommonLibrary.Quotation.clsLineItemMaster();
      // Only parses the serialization; nothing is kept and true is returned whenever parsing does
      // not throw.
      lineitemmaster.LoadSerialization(lom);

      // Do nothing
      return true;
    }

    public DateTime LastModified
    {
      set { }
    }

    public string PerformanceInfo {
      get { return string.Empty; }
    }

    public System.Collections.ArrayList GetPrimeContainers(String lom) {
      // Do nothing
      return new ArrayList();
    }

    public bool NewLineItemMasterFromNameValuePairs(WeltaRia.ConfiguratorLineItemMasterFromNameValuesParams oParams) {
      //not implemented in DotnetConfigurator
      return false;
    }

    public bool NewLineItemMasterFromNameValuePairs(ref string param) {
      //not implemented in DotnetConfigurator
      return false;
    }

    public bool UpdateProductKnowledge(ref string sUpdatePKParams) {
      WeltaRia.UpdateProductKnowledgeParams sup = new WeltaRia.UpdateProductKnowledgeParams();
      sup.LoadSerialization(sUpdatePKParams);

      // Clears any conformance rule results and returns the parameters otherwise as they came in.
      sup.SerializedConformanceRuleResults = null;

      sUpdatePKParams = sup.GetSerialization();

      return true;
    }

    public string GetLeadTime(string olom) {
      // Builds <LeadTime><leadtime version="1.0"><LI ID LT PT/></leadtime></LeadTime> from the
      // first line item only, so the master needs at least one line item.
      CommonLibrary.Quotation.clsLineItemMaster p_oLim = new CommonLibrary.Quotation.clsLineItemMaster();
      p_oLim.LoadSerialization(olom);
      XmlDocument doc = new XmlDocument();
      doc.LoadXml("<LeadTime></LeadTime>");
      XmlNode mainNode = doc.DocumentElement;
      XmlNode createNode = doc.CreateNode(XmlNodeType.Element, "leadtime", "");
      XmlAttribute attr;
      attr = doc.CreateAttribute("version");
      attr.Value = "1.0";
      createNode.Attributes.Append(attr);
      mainNode.AppendChild(createNode);

      // Moving to the leadtime element places LI inside it, and its InnerXml then returns only the
      // LI markup, such as <LI ID="..." LT="..." PT="..." />, without the wrappers.
      mainNode = mainNode.FirstChild;
      createNode = doc.CreateNode(XmlNodeType.Element, "LI", "");
      attr = doc.CreateAttribute("ID");
      attr.Value = ((clsLineItem)p_oLim.LineItems[0]).LineItemID.ToString();
      createNode.Attributes.Append(attr);
      attr = doc.CreateAttribute("LT");
      attr.Value = ((clsLineItem)p_oLim.LineItems[0]).LeadTime.ToString();
      createNode.Attributes.Append(attr);
      attr = doc.CreateAttribute("PT");
      attr.Value = ((clsLineItem)p_oLim.LineItems[0]).PurchasingLeadTime.ToString();
      createNode.Attributes.Append(attr);
      mainNode.AppendChild(createNode);

      return mainNode.InnerXml;
    }



    public bool UpdateLineItemMasterForCopy(ref string paramsSerialization) {
      //CallConfigurator_Copy
      CallConfiguratorCopyParams p = new CallConfiguratorCopyParams();
      p.LoadSerialization(paramsSerialization);
      CommonLibrary.Quotation.clsLineItemMaster LineItemMaster = p.LineItemMaster;

      // The copy gets the next item ID; unchecked makes the maximum value wrap around instead of
      // throwing OverflowException under checked builds.
      unchecked { LineItemMaster.ItemID = LineItemMaster.ItemID + 1; }
        // The XML rework, hash recalculation, tax reset and reserialization below happen only when
        // the master has a unit configuration.
        if(LineItemMaster.UnitConfiguration != null && LineItemMaster.UnitConfiguration.Length > 0) {
          XmlDocument oDoc = new System.Xml.XmlDocument();
          // Keeping whitespace makes the output differ from the input only in the rewritten IDs.
          // It also turns whitespace into child nodes, whose Attributes is null, which the check
          // below skips.
          oDoc.PreserveWhitespace = true;
          oDoc.LoadXml(LineItemMaster.UnitConfiguration);
          XmlNode DAXML = oDoc.DocumentElement;
          if(DAXML != null) {
            XmlNode BOMNode = DAXML.SelectSingleNode("LineItemBOMs");
            if(BOMNode != null) {
              int index = 0;
              // The first attribute of each BOM element is set to the ID of the line item at the
              // same position, and only elements advance the index. With three BOM elements and
              // two line items, the third element keeps its old value.
              foreach(XmlNode node in BOMNode.ChildNodes) {
                if(node.Attributes != null) {
                  if(LineItemMaster.LineItemCount() > index) {
                    clsLineItem curLineItem = (clsLineItem)LineItemMaster.LineItems[index];
                    node.Attributes[0].Value = curLineItem.LineItemID.ToString();
                  }
                  index++;
                }
              }
            }
          }
  
          LineItemMaster.NumberLocked = false;
          LineItemMaster.UnitConfiguration = oDoc.OuterXml;
          // The check digit is just the length of the new XML, and the hash is recomputed from
          // that same XML using the hash type version of the current quote, so both match the
          // rewritten IDs.
          LineItemMaster.UnitConfigurationHashCheckDigit = LineItemMaster.UnitConfiguration.Length;
          LineItemMaster.UnitConfigurationHashCode = Hash.CalculateQuoteHashAsText(LineItemMaster.UnitConfiguration, ParadigmPlus.WebCommon.QuoteHashCodeType.LineNumber, CommonLibrary.Quotation.clsQuotation.GetQuoteHashTypeVersion(this.Quote));

          if(LineItemMaster.LineItems.Count > 0) {
            // Taxes 3 and 4 and their client tax code IDs are cleared on every line of the copy.
            foreach(clsLineItem li in LineItemMaster.LineItems) {
              li.Tax3 = 0;
              li.Tax4 = 0;
              li.Tax3ClientsTaxCodeID = 0;
              li.Tax4ClientsTaxCodeID = 0;
            }
          }

          p.LineItemMaster = LineItemMaster;

          paramsSerialization = p.GetSerialization();

        }

      return true;
    }

    public bool ApplyGlobalChanges(ref string Params) {
      // Do nothing for now
      return false;
    }
    public bool ApplyGlobalChangesSeries(ref string Params) {
      // Do nothing for now
      return false;
    }
    public bool GetPKData(string lom, ref string Data) {
      // not implemented in Dotnet configurator
      return false;
    }

    public bool SetPKData(ref string lom, string Data) {
      // not implemented in Dotnet configurator
      return false;
    }

    //splitting out the two methods for pricing, making them shell for backwards compatibility
    public bool UpdateLineItem(ref string olim, bool UpdatePrice) {
      throw new NotSupportedException();
    }

    public string QuoteSerialized {
      get { return null; }
      set { }
    }

    public double MaximumLineQuantity {
      get { return 0; }
      set { }
    }

    public bool AllowMultiSelect {
      get { return false; }
      set { }
    }

    public bool AllowChangeBrandOnEdit { get;  set; }

    public bool UpdateAssessmentBasedOnConfiguration { get; set; }

    public bool TestMode {
      set { }
    }

    public DateTime MarkupDate {
      get {
        return this.m_dtMarkupDate;
      }
      set {
        this.m_dtMarkupDate = value;
      }
    }

    public CommonLibrary.PricingVersions PricingVersion {
      set { }
    }

    public List<int> RemoveValueAddBranchList(ref string lineItemMaster) {
      return null;
    }

    #endregion

    private string GetAttrValue(System.Xml.XmlNode node, int Count) {
      // Reads an attribute by position; it throws if the node has fewer attributes than Count
      // requires.
      return node.Attributes.Item(Count).Value;
    }

    #region Things from Get/SetPreferences
    /// <summary>
    /// Decrypts all *.config.enc files in the given or assembly directory, in the order
    /// Encryption.GetOrderedConfigFiles returns, into one XML text. It applies that first and then
    /// any localized configuration, so localized attributes override the same attributes from the
    /// encrypted files.
    /// </summary>
    private void LoadConfiguration(string overrideConfigDirectory) {

      string prefs, encryptionText;
      DirectoryInfo config = null;
			Encryption encryptionObject = new Encryption();
      string configDir = overrideConfigDirectory;

      if(string.IsNullOrEmpty(configDir)) {
        configDir = typeof(LineItemConfigurator).Assembly.Location;
        configDir = Path.GetDirectoryName(configDir);
      }

      config = new DirectoryInfo(configDir);

      FileInfo[] files = config.GetFiles("*.config.enc");

      List<FileInfo> orderedFiles = Encryption.GetOrderedConfigFiles(files, "configurator", ".config.enc");

      // XmlDocument.LoadXml below throws if the decrypted text is not well-formed XML, which
      // aborts Initialize.
      encryptionText = encryptionObject.DecryptAndUpdateIP(orderedFiles, new List<FileInfo>());

      prefs = encryptionText;

      XmlDocument configXml = new XmlDocument();
      configXml.LoadXml(prefs);
      this.ProcessTree(configXml.DocumentElement);

      // check for localized configuration
      if(config != null) {
        configXml = ConfiguratorUtilities.GetLocalizedConfiguration(config);

        if(configXml != null) {
          this.ProcessTree(configXml.DocumentElement);
        }
      }
    }

    /// <summary>
    /// Walks the tree depth-first, handling each node before its children. When an attribute name
    /// appears on several elements, the last one reached in document order sets the value.
    /// </summary>
    private void ProcessTree(XmlNode node) {
      if(node != null) {
        this.ProcessNode(node);
      }
      // Children of a CustomLineProductCodes element are still visited here, so their attributes
      // also pass through the attribute switch.
      if(node.HasChildNodes) {
        node = node.FirstChild;
        while(node != null) {
          this.ProcessTree(node);
          node = node.NextSibling;
        }
      }
    }

    private void ProcessNode(XmlNode node) {
      if(XmlNodeType.Element == node.NodeType) {
        // An empty CustomLineProductCodes element leaves any earlier list in place; only a
        // non-empty list replaces it.
        if(node.Name == "CustomLineProductCodes") {
          var customLineProductCodes = new CustomLineProductCodeList();
          customLineProductCodes.LoadSerialization((XmlElement)node);
          if(customLineProductCodes.Count > 0) {
            m_oCustomLineProductCodes = customLineProductCodes;
          }
          return;
        }

        // Attribute names are matched case-sensitively, and names not listed are ignored.
        foreach (XmlNode oChNode in node.Attributes)
        {
          switch (oChNode.Name)
          {              
            case "LeadTimeVisible":
              // Convert.ToBoolean and bool.Parse accept only "true" or "false" in any case; any
              // other value throws FormatException and stops loading the rest of the
              // configuration.
              this.bLeadTimeVisible = Convert.ToBoolean(oChNode.Value);
              break;
            case "UseMultiLevelBom":
              this.bUseMultiLevelBom = bool.Parse(oChNode.Value);
              break;
            case "AllowPickListOnly":
              this.bAllowPickListOnly = bool.Parse(oChNode.Value);
              break;
            case "LeadTimeValue":
              this.leadTimeValue = Convert.ToString(oChNode.Value);
              break;

            case "DisallowNegativeQuantity":
              this.m_DisallowNegativeQuantity = bool.Parse(oChNode.Value);
              break;
            case "DescriptionVisible":
              this.m_DescriptionVisible = bool.Parse(oChNode.Value);
              break;
            case "BOMVisible":
              this.m_BOMVisible = bool.Parse(oChNode.Value);
              break;
            case "MfgPriceVisible":
              this.m_MfgPriceVisible = bool.Parse(oChNode.Value);
              break;
            case "MfgCostVisible":
              this.m_MfgCostVisible = bool.Parse(oChNode.Value);
              break;
            case "HideProductCode":
              this.m_bHideProductCode = bool.Parse(oChNode.Value);
              break;
            case "AllowNegativePrices":
              // Unlike the other flags, a bad value here is swallowed and the previous setting is
              // kept.
              try {
                this.m_bAllowNegativePrices = bool.Parse(oChNode.Value);
              } catch {
              }
              break;
            case "DiscountToApply":
              this.m_sDefaultDiscountToApply = oChNode.Value;
              break;
            case "MfgPriceName":
              this.m_sManufacturerPriceName = oChNode.Value;
              break;
            case "DealerPriceName":
              this.m_sDealerPriceName = oChNode.Value;
              break;
            case "ShowDealerPrice":
              // TryParse writes false into the field when the value does not parse, so a bad value
              // hides the dealer price rather than keeping the default of true.
              bool.TryParse(oChNode.Value, out this.m_bShowDealerPrice);
              break;
            case "UseLineItemDescriptionInTemplate":
              bool useDescription;
              // A bad value here keeps the previous setting instead of resetting it.
              if(bool.TryParse(oChNode.Value, out useDescription)) {
                this.UseLineItemDescriptionInTemplate = useDescription;
              }
              break;
              
            default:
              break;
          }
        }
      }
    }

    private void PrepareAppConfigCP() {
      // Builds the configuration only once; later calls do nothing, even if m_sAppConfigCP has
      // since changed.
      if(null == this.m_oAppConfigCP) {
        this.m_oAppConfigCP = new clsApplicationConfiguration(null, true);
        if(null != this.m_sAppConfigCP) {
          m_oAppConfigCP.LoadSerialization(m_sAppConfigCP);
        }
      }
    }


    #endregion

    protected void ThisDocument_Close() {
      LineItemConfigurator.WinFormsHelper.Cleanup();
    }

    public string GetWindowGroupReportingXML(string oLIMSerialization) {
      return String.Empty;
    }

    public CommonLibrary.QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval {
      get {
        return CommonLibrary.QuoteSpecialOrderApprovalChanges.NoChange;
      }
      set {
      }
    }

    public string GetBOMXml(string lom) {
      CommonLibrary.Quotation.clsLineItemMaster lim = new CommonLibrary.Quotation.clsLineItemMaster();
      lim.LoadSerialization(lom);
      // Returns the multi-level BOM XML when LoadCustomLineBOM reports success, otherwise an empty
      // string.
      return (MultilevelBom.LoadCustomLineBOM(lim)) ? ConfiguratorUtilities.GetMultiLevelBomXml(lim) : string.Empty;
    }

    public bool NewLineItemMasterFromStockUnit(ref string lom) {
      throw new NotImplementedException();
    }

    public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine) {
      throw new NotImplementedException();
    }

    public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes) {
      throw new NotImplementedException();
    }

    public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes) {
      throw new NotImplementedException();
    }

    public bool LoadNewLineItemMasterFromUnitConfig(ref string sLIM) {
      throw new NotImplementedException();
    }

    public int CallAddFormForWindowsetID(ref Image WindowsetDisplayImage, ref string WindowsetDisplayName) {
      // -1 tells the caller that no windowset was chosen.
      return -1;
    }

    public bool KeepLineNumbersOnCopy {
      get {
        return m_bKeepLineNumbersOnCopy;
      }
      set {
        m_bKeepLineNumbersOnCopy = value;
      }
    }

    public bool EnableTranslator { get; set; }
    public ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes GetBackendMeasurementType() {
      // Always reports metric regardless of configuration.
      return ManufacturerMeasurementTypes.Metric;
    }

    public bool RunNomenclaturePKTest { get; set; }

    public void AddBrandPKVersion(int brandID, int version) {
      // Same lazy create and overwrite-on-duplicate pattern as AddBrandConfiguraotrVersion.
      if (m_brandPKversions == null) {
        m_brandPKversions = new Dictionary<int, int>();
      }

      if (m_brandPKversions.ContainsKey(brandID)) {
        m_brandPKversions[brandID] = version;
      } else {
        m_brandPKversions.Add(brandID, version);
      }
    }

    public CommonLibrary.NomenclaturePKTestResultData NomenclaturePKTestData {
      get {
        if(null != this.m_oNomenclaturePKTestData) {
          return this.m_oNomenclaturePKTestData;
        }
        return null;
      }
    }

    public bool CanAddParts { get; set; }

    public string PKConformanceRulesSerialized { get { return null; } set { } }

    public bool SetPreferencesOnDataAccessObject { get; set; }

    public IntPtr ParentWindowHandle { get; set; }

    public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized) {
      throw new NotImplementedException();
    }  

    public AProgrammingPoints ProgrammingPoints { get; set; }

    public ApplicationObject.clsApplicationObject ApplicationObject {get; set;}

    public CommonLibrary.Quotation.clsQuotation Quote { get; set; }

    public string UserConfigurationChangesSerialized { get; set; }

    public PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized) {
      throw new NotImplementedException();
    }

    public bool NewWindowGroupFromWSIDAndLayout(int WSID) {
      throw new NotImplementedException();
    }

    public bool NewQuickProject(string multiParamsSerialized) {
      // Do nothing
      return false;
    }
    public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams) {
      return false;
    }

    internal class ExternDll {
      public ExternDll() {
      }
      public const string User32 = "User32.dll";
      public const string Kernel32 = "Kernel32.dll";
    }
    internal class SafeNativeMethods {
      /// <summary>
      /// GetCurrentThreadId gives the operating system thread ID, which EnumThreadWindows needs; a
      /// managed thread ID would not match.
      /// </summary>
      [System.Runtime.InteropServices.DllImport(ExternDll.Kernel32, CharSet = System.Runtime.InteropServices.CharSet.Auto, ExactSpelling = true)]
      public static extern int GetCurrentThreadId();
    }
    internal class UnsafeNativeMethods {
      /// <summary>
      /// EnumThreadWindows calls the callback for each top-level window of the thread until the
      /// callback returns false.
      /// </summary>
      [System.Runtime.InteropServices.DllImport(ExternDll.User32, CharSet = System.Runtime.InteropServices.CharSet.Auto, ExactSpelling = true)]
      public static extern bool EnumThreadWindows(int dwThreadId, LineItemConfigurator.NativeMethods.EnumThreadWindowsCallback lpfn, System.Runtime.InteropServices.HandleRef lParam);
      [System.Runtime.InteropServices.DllImport(ExternDll.User32, CharSet = System.Runtime.InteropServices.CharSet.Auto, ExactSpelling = true)]
      public static extern bool IsWindow(System.Runtime.InteropServices.HandleRef hWnd);
    }
    internal class NativeMethods {
      public NativeMethods() { }
      /// <summary>
      /// Passed as lParam so the callback receives a zero pointer.
      /// </summary>
      public static System.Runtime.InteropServices.HandleRef NullHandleRef = new System.Runtime.InteropServices.HandleRef(null, System.IntPtr.Zero);
      public delegate bool EnumThreadWindowsCallback(IntPtr hWnd, IntPtr lParam);
    }
    internal class WinFormsHelper {
      /// <summary>
      /// Disposes every top-level window of the current thread that WinForms owns, which also
      /// disposes the child controls they contain.
      /// </summary>
      public static void Cleanup() {
        try
        {
            LineItemConfigurator.UnsafeNativeMethods.EnumThreadWindows(LineItemConfigurator.SafeNativeMethods.GetCurrentThreadId(), new NativeMethods.EnumThreadWindowsCallback(Callback), LineItemConfigurator.NativeMethods.NullHandleRef);
        }
        // Windows' calls are missing under Mono: there are no native windows of the thread to go through.
        catch (System.Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
        {
        }
      }
      static bool Callback(IntPtr hWnd, IntPtr lparam) {
        // Control.FromHandle returns null for windows not created by WinForms in this process, so
        // those windows are left alone.
        Control c = Control.FromHandle(hWnd);
        if(c != null) {
          c.Dispose();
        }
        // Returning true keeps the enumeration going so every window of the thread is visited.
        return true;
      }
    }
  }
}
