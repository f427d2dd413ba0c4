/*
 * Adapts a configurator that speaks in strings to the IConfiguratorNoDomain contract, which speaks
 * in typed objects. On the way in, objects become strings through their GetSerialization methods.
 * On the way back, strings are loaded into objects again. Most properties simply read or write the
 * wrapped configurator's member of the same name. Setters of rich types pass null through as a
 * null string. The round-trip methods serialize their argument, let the wrapped call rewrite that
 * string by ref, and then load the result back, so the caller sees any changes the wrapped
 * configurator made.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.CommonLibrary.Brands;

using WeltaRia.Log;
using WeltaRia.ProgrammingPoints;

using ZALDETIA.User;

using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;

namespace WeltaRia
{
    public partial class WrapConfiguratorInterface : IConfiguratorNoDomain
	{

		/// <summary>
		/// Every member in this class forwards through this field without a null check, so a null
		/// given to the constructor only fails later, as a NullReferenceException on the first
		/// member used.
		/// </summary>
		private WeltaRia.IConfigurator _c = null;
		public WrapConfiguratorInterface(IConfigurator configuratorToWrap)
		{
			_c = configuratorToWrap;
		}

		public void AddBrandConfiguraotrVersion(int brandID, Guid version)
		{
			_c.AddBrandConfiguraotrVersion(brandID,version);
		}

		public void AddBrandPKVersion(int brandID, int version)
		{
			_c.AddBrandPKVersion(brandID, version);
		}

		/// <summary>
		/// Returns null for a null icon. Otherwise it saves the icon into a memory stream, which
		/// the using block disposes, and returns the bytes as Base64 so the icon can travel as a
		/// string. The AppIcon setter relies on this.
		/// </summary>
		public static string ConvertIcon(System.Drawing.Icon icon)
		{
			if (icon == null)
			{
				return null;
			}
			using(MemoryStream memStream = new MemoryStream())
			{
				icon.Save(memStream);
				byte[] imageBytes = memStream.ToArray();
				var imgBase64 = System.Convert.ToBase64String(imageBytes);
				return imgBase64;
			}
		}

		/// <summary>
		/// Reloads the string into the caller's own Params object, whatever the call returns.
		/// Changes the wrapped configurator made to the string are therefore visible to the caller
		/// even on a false result.
		/// </summary>
		public bool EditLineItemMaster(ConfiguratorLineItemMasterParams Params)
		{
			string sParams = Params.GetSerialization();
			bool retVal = _c.EditLineItemMaster(ref sParams);
			Params.LoadSerialization(sParams);
			return retVal;
		}

		/// <summary>
		/// Only a true result rebuilds the output. In that case oLIM is replaced by a fresh
		/// instance loaded from the returned string, and HashCodes is loaded from the wrapped
		/// call's output. On false, oLIM keeps the caller's original object and HashCodes is null.
		/// </summary>
		public bool EditStockUnitLineItemMaster(ref clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes)
		{
			string sOLIM = oLIM.GetSerialization();
			string sHashCodes;
			bool retVal = _c.EditStockUnitLineItemMaster(ref sOLIM, out sHashCodes);
			if (retVal)
			{
				HashCodes = new StockUnitHashCodeList();
				HashCodes.LoadSerialization(sHashCodes);
				oLIM = new clsLineItemMaster();
				oLIM.LoadSerialization(sOLIM);
				return retVal;
			}

			HashCodes = null;
			return retVal;



		}

		/// <summary>
		/// Has an empty body, so disposing the wrapper does not dispose or release the wrapped
		/// configurator.
		/// </summary>
		public void Dispose()
		{ }

		/// <summary>
		/// A null params object, or a params object with a null PreferencesList, forwards null in
		/// that argument rather than throwing.
		/// </summary>
		public void InitializeNoDomain(InitializeNoDomainParams initializeNoDomainParams)
		{
            _c.Initialize(initializeNoDomainParams?.PreferencesList?.GetSerialization(), initializeNoDomainParams?.ParadigmPlusConfigFileOverridePath);
		}

		/// <summary>
		/// Unlike the stock-unit methods, this replaces oLIM with a reloaded instance whether the
		/// call succeeds or not.
		/// </summary>
		public bool NewLineItemMasterFromStockUnit(ref clsLineItemMaster oLIM)
		{
			string oLIMSerialized = oLIM.GetSerialization();
			bool retVal = _c.NewLineItemMasterFromStockUnit(ref oLIMSerialized);
			oLIM = new clsLineItemMaster();
			oLIM.LoadSerialization(oLIMSerialized);
			return retVal;
		}

		/// <summary>
		/// Uses the same serialize, call, reload-in-place round trip as EditLineItemMaster.
		/// </summary>
		public bool NewLineItemMasterMulti(ConfiguratorLineItemMasterParams Params)
		{
			string sParams = Params.GetSerialization();
			bool retVal = _c.NewLineItemMasterMulti(ref sParams);
			Params.LoadSerialization(sParams);
			return retVal;
		}

		/// <summary>
		/// Uses the same in-place round trip as NewLineItemMasterMulti.
		/// </summary>
		public bool NewLineItemMasterSingle(ConfiguratorLineItemMasterParams Params)
		{
			string sParams = Params.GetSerialization();
			bool retVal = _c.NewLineItemMasterSingle(ref sParams);
			Params.LoadSerialization(sParams);

			return retVal;
		}

		/// <summary>
		/// Follows the rules of EditStockUnitLineItemMaster: oLIM and HashCodes are rebuilt only on
		/// a true result, and HashCodes is null on false.
		/// </summary>
		public bool NewStockUnitLineItemMaster(ref clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes)
		{
			string sOLIM = oLIM.GetSerialization();
			string sHashCodes;
			
			bool retVal = _c.NewStockUnitLineItemMaster(ref sOLIM, out sHashCodes);
			if (retVal)
			{
				HashCodes = new StockUnitHashCodeList();
				HashCodes.LoadSerialization(sHashCodes);
				oLIM = new clsLineItemMaster();
				oLIM.LoadSerialization(sOLIM);
				return retVal;
			}
			HashCodes = null;
			return retVal;


		}

		/// <summary>
		/// A null PKVendorConfiguratorData forwards a null string.
		/// </summary>
		public void SetPKVendorConfiguratorDataNoDomain(string vendorBackendName, ConfiguratorInfoByPKVendor PKVendorConfiguratorData)
		{
			_c.SetPKVendorConfiguratorData(vendorBackendName, PKVendorConfiguratorData?.GetSerialization());
		}

		/// <summary>
		/// The caller's params object is reloaded in place from the rewritten string, regardless of
		/// the returned flag.
		/// </summary>
		public bool UpdateProductKnowledge(UpdateProductKnowledgeParams oUpdateProductKnowledgeParams)
		{
			string sParams = oUpdateProductKnowledgeParams.GetSerialization();
			bool retVal = _c.UpdateProductKnowledge(ref sParams);
			oUpdateProductKnowledgeParams.LoadSerialization(sParams);
			return retVal;
		}


		/// <summary>
		/// Changes is a plain string and goes to the wrapped call by ref, so the wrapped
		/// configurator can rewrite it directly. On a false result, HashCodes is an empty list
		/// rather than null, OverridePriceModsPerLine is null, and oLIM is left as the caller
		/// passed it.
		/// </summary>
		public bool UpdateStockUnitProductKnowledge(ref clsLineItemMaster oLIM, ref string Changes, bool IgnoreChangedPKData, bool ForceSaveSKUs, out StockUnitHashCodeList HashCodes, out clsNameValueVisibleList[] OverridePriceModsPerLine)
		{
			string sOLIM = oLIM.GetSerialization();
			string sHashCodes;
			string[] sOverridePriceModsPerLine;
			bool retVal = _c.UpdateStockUnitProductKnowledge(ref sOLIM, ref  Changes, false, out sHashCodes, out sOverridePriceModsPerLine);
			if (retVal)
			{
				HashCodes = new StockUnitHashCodeList();
				HashCodes.LoadSerialization(sHashCodes);
				OverridePriceModsPerLine = clsNameValueVisibleList.LoadSerialization(sOverridePriceModsPerLine, true);
				oLIM = new clsLineItemMaster();
				oLIM.LoadSerialization(sOLIM);
				return retVal;
			}
			HashCodes = new StockUnitHashCodeList();
			OverridePriceModsPerLine = null;
			return retVal;

		}

		/// <summary>
		/// Has no cache of its own: the getter returns whatever the wrapped configurator currently
		/// holds, and the setter writes straight into it.
		/// </summary>
		public bool UseRaptorDBForTestPK
		{
			get
			{
				return _c.UseRaptorDBForTestPK;
			}
			set
			{
				_c.UseRaptorDBForTestPK = value;
			}
		}
		public bool RunNomenclaturePKTest
		{
			get
			{
				return _c.RunNomenclaturePKTest;
			}
			set
			{
				_c.RunNomenclaturePKTest = value;
			}
		}
		public NomenclaturePKTestResultData NomenclaturePKTestData
		{
			get
			{
				return _c.NomenclaturePKTestData;
			}
		}
		public bool CanAddParts
		{
			get
			{
				return _c.CanAddParts;
			}
			set
			{
				_c.CanAddParts = value;
			}
		}

		public System.Collections.Generic.List<Int32> BrandsAllowed
		{
			get { return _c.BrandsAllowed; }
			set { _c.BrandsAllowed = value; }
		}

		public Int32 CurrentBrandID
		{
			get { return _c.CurrentBrandID; }
			set { _c.CurrentBrandID = value; }
		}

		/// <summary>
		/// Is write-only, and the list is stored in serialized form; null clears it to a null
		/// string.
		/// </summary>
		public WarrantyList WarrantiesAvailable
		{
			set
			{
				_c.WarrantiesAvailableSerialized = value?.GetSerialization();
			}
		}

		public WebConfiguratorContext WebContext
		{
			get
			{
				return _c.WebContext;
			}
			set
			{
				_c.WebContext = value;
			}
		}

		public DateTime LastModified
		{
			set
			{
				_c.LastModified = value;
			}
		}

		public LogUtility CallerVerboseDebugLog
		{
			get
			{
				return _c.CallerVerboseDebugLog;
			}
			set
			{
				_c.CallerVerboseDebugLog = value;
			}
		}



		public Guid CurrentVersion
		{
			get
			{
				return _c.CurrentVersion;
			}
			set
			{
				_c.CurrentVersion = value;
			}
		}

		public Int32 CurrentVersionNumber
		{
			get { return _c.CurrentVersionNumber; }
			set { _c.CurrentVersionNumber = value; }
		}

		public System.Guid ConfiguratorID
		{
			get { return _c.ConfiguratorID; }
			set { _c.ConfiguratorID = value; }
		}

		public string UserXML
		{
			get { return _c.UserXML; }
			set { _c.UserXML = value; }
		}

		public Int32 PKVersionNumber
		{
			get { return _c.PKVersionNumber; }
			set { _c.PKVersionNumber = value; }
		}
		public Int32 CompiledPKDLLType
		{
			set { _c.CompiledPKDLLType = value; }
		}

		/// <summary>
		/// Is write-only and stores the icon as Base64 through ConvertIcon; a null icon stores
		/// null.
		/// </summary>
		public Icon AppIcon
		{
			set
			{
				_c.AppIconImage = ConvertIcon(value);
				
			}
		}

		/// <summary>
		/// Is write-only: the configuration is serialized on assignment, so later edits to the same
		/// object are not seen unless it is assigned again.
		/// </summary>
		public clsApplicationConfiguration AppConfigNoDomain
		{
			set
			{
				_c.AppConfig = value?.GetSerialization();
			}
		}

		public DiscountInfoList AvailableDiscountsNoDomain
		{
			set { _c.AvailableDiscounts = value?.GetSerialization(); }
		}

		public PromotionList AvailablePromotionsNoDomain
		{
			set { _c.AvailablePromotions = value?.GetSerialization(); }
		}
		public Boolean AllowPerformanceDataToBeWritten
		{
			get
			{
				return _c.AllowPerformanceDataToBeWritten;
			}
			set
			{
				_c.AllowPerformanceDataToBeWritten = value;
			}
		}

		public PreferenceGroupList PreferenceGroupsConfiguration
		{
			set
			{
				_c.PreferenceGroupsConfigurationXML = value?.GetSerialization();
			}
		}

		public string Token
		{
			set { _c.Token = value; }
		}

		public string OperatingPath
		{
			get
			{
				return _c.OperatingPath;
			}
			set
			{
				_c.OperatingPath = value;
			}
		}

		public string PKPath
		{
			get
			{
				return _c.PKPath;
			}
			set
			{
				_c.PKPath = value;
			}
		}
		public string PrivatePath
		{
			get
			{
				return _c.PrivatePath;
			}
			set
			{
				_c.PrivatePath = value;
			}
		}

		/// <summary>
		/// Exchanges the ConfiguratorDataAccessModes value directly, with no serialization. The
		/// enum's members carry explicit numbers from RemoteOrMixed on, so its values are not
		/// consecutive from zero.
		/// </summary>
		public ConfiguratorDataAccessModes DataAccessMode
		{
			get
			{
				return _c.DataAccessMode;
			}
			set
			{
				_c.DataAccessMode = value;
			}
		}

		
		public Boolean DebugMode
		{
			get
			{
				return _c.DebugMode;
			}
			set
			{
				_c.DebugMode = value;
			}
		}
		public bool KeepOverRidePricing
		{
			get
			{
				return _c.KeepOverRidePricing;
			}
			set
			{
				_c.KeepOverRidePricing = value;
			}
		}

		public bool KeepOverriddenCustomerPricing
		{
			get
			{
				return _c.KeepOverriddenCustomerPricing;
			}
			set
			{
				_c.KeepOverriddenCustomerPricing = value;
			}
		}

		

		public bool DestoryControlsInDispose
		{
			get
			{
				return _c.DestoryControlsInDispose;
			}
			set
			{
				_c.DestoryControlsInDispose = value;
			}
		}

		public int ManufacturerMeasurementType
		{
			set
			{
				_c.ManufacturerMeasurementType = value;
			}
		}

		public int UserMeasurementType
		{
			set
			{
				_c.UserMeasurementType = value;
			}
		}

		public int FractionTolerance
		{
			set
			{
				_c.FractionTolerance = value;
			}
		}

		public bool ShowPKErrorDialog
		{
			set
			{
				_c.ShowPKErrorDialog = value;
			}
		}

		public PKDLLInfoByVersionList PKVersionXMLNoDomain
		{
			set
			{
				_c.PKVersionXML = value?.GetSerialization();
			}
		}

		public bool ScreensRequired
		{
			set
			{
				_c.ScreensRequired = value;
			}
		}

		public bool CalculateDPRatings
		{
			set
			{
				_c.CalculateDPRatings = value;
			}
		}

		public bool ReadOnly
		{
			set
			{
				_c.ReadOnly = value;
			}
		}

		public bool LockMullType
		{
			set
			{
				_c.LockMullType = value;
			}
		}

		public bool KeepLineNumbersOnCopy
		{
			get
			{
				return _c.KeepLineNumbersOnCopy;
			}
			set
			{
				_c.KeepLineNumbersOnCopy = value;
			}
		}

		/// <summary>
		/// Is write-only: the user is serialized at assignment time, and a null user stores a null
		/// string.
		/// </summary>
		public clsUser UserObjNoDomain
		{
			set
			{
				_c.UserObj = value?.GetSerialization();
			}
		}

		public CentralizedProductFilterRuleSets CentralizedProductFilterRulesNoDomain
		{
			set
			{
				_c.CentralizedProductFilterRules = value?.GetSerialization();
			}
		}

		public ClientInfo ClientInfoNoDomain
		{
			set
			{
				_c.ClientInfo = value?.GetSerialization();
			}
		}

		public bool SpecialOrderUnit
		{
			get
			{
				return _c.SpecialOrderUnit;
			}
			set
			{
				_c.SpecialOrderUnit = value;
			}
		}

		/// <summary>
		/// Builds a new EmailMessageGroup on each read. A null or empty string yields null. Editing
		/// the returned group does not write back to the wrapped configurator.
		/// </summary>
		public EmailMessageGroup EmailMessagesNoDomain
		{
			get
			{
				var retVal = _c.EmailMessages;
				if (string.IsNullOrEmpty(retVal)) return null;
				EmailMessageGroup emailMessagesNoDomain = new EmailMessageGroup();
				emailMessagesNoDomain.LoadSerialization(retVal);
				return emailMessagesNoDomain;
			}
		}

		public LocalDataAccessTypes LocalDataAccessType
		{
			get
			{
				return _c.LocalDataAccessType;
			}
			set
			{
				_c.LocalDataAccessType = value;
			}
		}

		/// <summary>
		/// Follows the read rules of EmailMessagesNoDomain: it returns null on a null or empty
		/// string, and otherwise a freshly loaded list on each read.
		/// </summary>
		public ParadigmPerformanceList PerformanceInfoNoDomain
		{
			get
			{
				var retVal = _c.PerformanceInfo;
				if (string.IsNullOrEmpty(retVal)) return null;
				ParadigmPerformanceList lim = new ParadigmPerformanceList();
				lim.LoadSerialization(retVal);
				return lim;
			}
		}


		/// <summary>
		/// Is read-only. Several ConfiguratorReturnCode names share one value: ReturnComplete,
		/// Save, Complete and OkButtonPressed all equal CompletedNormally (8), and
		/// CancelButtonPressed equals UserCanceledSession (10). A comparison against any alias
		/// therefore matches the same code.
		/// </summary>
		public ConfiguratorReturnCode ReturnCode
		{
			get
			{
				return _c.ReturnCode;
			}
		}

		public string ReturnCodeSupplement
		{
			get
			{
				return _c.ReturnCodeSupplement;
			}
		}

		public DateTime EffectiveDate
		{
			set
			{
				_c.EffectiveDate = value;
			}
		}

		public bool IsDealerQuoteLine
		{
			set
			{
				_c.IsDealerQuoteLine = value;
			}
		}

		public DateTime MarkupDate
		{
			set
			{
				_c.MarkupDate = value;
			}
		}

		public int NextMinorLineNumber
		{
			set
			{
				_c.NextMinorLineNumber = value;
			}
		}

		public int ConfiguratorType
		{
			set
			{
				_c.ConfiguratorType = value;
			}
		}

		public ConfiguratorTypes? ParentConfiguratorType
		{
			get
			{
				return _c.ParentConfiguratorType;

			}
			set
			{
				_c.ParentConfiguratorType = value;
			}
		}

		/// <summary>
		/// Is write-only and stores the quotation as a string produced by GetSerialization(false);
		/// null stores null.
		/// </summary>
		public clsQuotation QuoteNoDomain
		{
			set
			{
				_c.QuoteSerialized = value?.GetSerialization(false);
			}
		}

		public double MaximumLineQuantity
		{
			get
			{
				return _c.MaximumLineQuantity;
			}
			set
			{
				_c.MaximumLineQuantity = value;
			}
		}

		public bool AllowMultiSelect
		{
			set
			{
				_c.AllowMultiSelect = value;
			}
		}

		public bool AllowChangeBrandOnEdit
		{
			set
			{
				_c.AllowChangeBrandOnEdit = value;
			}
		}

		public bool UpdateAssessmentBasedOnConfiguration
		{
			get
			{
				return _c.UpdateAssessmentBasedOnConfiguration;
			}
			set
			{
				_c.UpdateAssessmentBasedOnConfiguration = value;
			}
		}

		public bool TestMode
		{
			set
			{
				_c.TestMode = value;
			}
		}

		public PricingVersions PricingVersion
		{
			set
			{
				_c.PricingVersion = value;
			}
		}

		public QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
		{
			get
			{
				return _c.ForceQuoteSpecialOrderApproval;
			}
			set
			{
				_c.ForceQuoteSpecialOrderApproval = value;
			}
		}

		public bool EnableTranslator
		{
			get
			{
				return _c.EnableTranslator;
			}
			set
			{
				_c.EnableTranslator = value;
			}
		}

		/// <summary>
		/// The getter reads and the setter writes UserConfigurationChangesSerialized.
		/// </summary>
		public UserConfigurationChangeManager UserConfigurationChanges
		{
			get
			{
				// A null and an empty stored string both read back as null. Each non-empty read
				// loads a new manager, so changes to it must be assigned back through the setter
				// to reach the wrapped configurator.
				var retVal = _c.UserConfigurationChangesSerialized;
				if (string.IsNullOrEmpty(retVal)) return null;
				UserConfigurationChangeManager lim = new UserConfigurationChangeManager();
				lim.LoadSerialization(retVal);
				return lim;
			}
			set
			{
				_c.UserConfigurationChangesSerialized = value?.GetSerialization();
			}
		}
	
		public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData
		{
			get
			{
				return _c.ConfigurationSessionPerformanceData;
			}
			set
			{
				_c.ConfigurationSessionPerformanceData = value;
			}
		}

		public IntPtr ParentWindowHandle
		{
			get
			{
				return _c.ParentWindowHandle;
			}
			set
			{
				_c.ParentWindowHandle = value;
			}
		}

		public string PKConformanceRulesSerialized
		{
			get
			{
				return _c.PKConformanceRulesSerialized;
			}
			set
			{
				_c.PKConformanceRulesSerialized = value;
			}
		}

		/// <summary>
		/// Is write-only and serializes with GetSerialization(false, false); null stores a null
		/// string.
		/// </summary>
		public clsApplicationObject ApplicationObject
		{
			set
			{
				_c.ApplicationObjectSerialized = value?.GetSerialization(false, false);
			}
		}

		public bool SetPreferencesOnDataAccessObject
		{
			get
			{
				return _c.SetPreferencesOnDataAccessObject;
			}
			set
			{
				_c.SetPreferencesOnDataAccessObject = value;
			}
		}

		/// <summary>
		/// Is write-only: the repository is serialized on assignment, and null stores a null
		/// string.
		/// </summary>
		public ProdNodeImageOverlayRepository ProdNodeImageOverlayRepository
		{
			set
			{
				_c.ProdNodeImageOverlayRepositorySerialized = value?.GetSerialization();
			}
		}

	}
}
