/*
 * Models one quote line master. It owns an ordered list of line items, each of which can hold
 * child lines, plus an optional list of nested masters and the compressed unit configuration,
 * drawings and hash codes for the configured unit. Most queries and bulk updates walk LineItems
 * and recurse into child lines or nested masters, so list order and tree shape decide many
 * results. The unit configuration loads lazily through a static data-access hook and is repaired
 * at most once per NeedFixUnitConfig flag. State is written to XML by GetSerial and read back by
 * LoadSerialization; GenerateStandardHashCodes hashes the forHashing form of that XML; and a
 * binary writer and reader pair must keep the same field order. Copies are made by the copy
 * constructor together with SmartClone, which adds the cloned lines.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.IO;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.Caching;
using ZALDETIA.CommonLibrary.Hashing;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using TraceTool;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public class clsLineItemMaster : WELLERIABinarySerialization
	{
		const int SerializationVersion = 1;
		/// <summary>
		/// Written first by GetBinarySerialization and compared first by LoadBinarySerialization. A
		/// stream carrying any other value is rejected with an exception before any field is read,
		/// so this value and the binary field order have to change together.
		/// </summary>
		const short m_iBinarySerializeVersion = 1;
		/// <summary>
		/// Static, so it is shared by every master in the process. It is changed only through the
		/// UseAlternativeItemID property, which also pushes the same value to clsLineItem so
		/// masters and lines agree on which number NumberForDisplay shows.
		/// </summary>
		private static bool m_bUseAlternativeItemID = false;
		/// <summary>
		/// Lock object for assigning the static data-access hook. Reads of the hook are not locked;
		/// only the assignment in the UnitConfigurationDataAccess setter takes this lock.
		/// </summary>
		private static object UnitConfigurationDataAccessLocker = new object();
		/// <summary>
		/// Static hook used by EnsureUnitConfigurationLoaded to fetch configuration bytes on
		/// demand. While it is null, masters never lazy-load and keep whatever bytes were assigned
		/// or deserialized.
		/// </summary>
		private static IUnitConfigurationDataAccess m_UnitConfigurationDataAccess = null;

		private Guid gLineItemMasterID;
		/// <summary>
		/// Copied from the source master's ID by the copy constructor when new IDs are generated.
		/// SetOriginalID sets it to this master's own ID.
		/// </summary>
		private Guid m_gOriginalLineItemMasterID;
		private string sLineItemMasterName;
		/// <summary>
		/// Backing list for LineItems, GetEnumerator, LineItemCount and several loops that use the
		/// field directly. The LineItems setter can replace it, and LineItemCount returns 0 if it
		/// is null.
		/// </summary>
		private ArrayList LineItemList;
		private int dProductKnowledgeVer;
		private Guid gConfiguratorVersion;
		private Guid gConfiguratorID;
		/// <summary>
		/// Full hash produced by GenerateStandardHashCodes. Constructors and LoadSerialization
		/// reset it to null, and an empty "hashcode" element also loads as null.
		/// </summary>
		private string sHashCode;
		/// <summary>
		/// Hash of the master XML with every line number blanked out, so renumbering lines does not
		/// change it.
		/// </summary>
		private string sHashCodeNoLineNumbers;
		/// <summary>
		/// Hash of only the concatenated line numbers, taken in document order; together with the
		/// number-free hash it tells renumbering apart from content changes.
		/// </summary>
		private string sHashCodeLineItemNumbers;
		private string m_sOriginalHashCode;
		private QuoteVerificationStatuses m_eQuoteVerificationStatus;
		private Guid m_gQuoteVerificationCompletedUserID;
		private Guid m_gQuoteVerificationStatusModifiedUserID;
		/// <summary>
		/// Snapshot built by StoreAllHashCodes. The copy constructor clones it, and GetSerial
		/// writes it only outside hashing and only when it has data.
		/// </summary>
		private LineItemMasterHashCodes m_oLineItemMasterHashCode;
		private InitialConfigurationMethods M_eInitialConfigurationMethod;
		private LineItemMasterList m_oLineItemMasters;
		/// <summary>
		/// Zip-compressed unit configuration bytes. The field may be null until
		/// EnsureUnitConfigurationLoaded fetches it; the UnitConfigurationNative property is the
		/// accessor that triggers that load.
		/// </summary>
		private byte[] btUnitConfiguration;
		private DateTime m_dtUnitConfigLastModified;
		/// <summary>
		/// Compared with m_sUnitConfigurationHashCode when serializing. A difference moves
		/// UnitConfigLastModified to now; GetSerial then copies the current hash into this field,
		/// while GetBinarySerialization leaves it alone.
		/// </summary>
		private string m_sOriginalUnitConfigurationHashCode;
		private string m_sUnitConfigurationHashCode;
		private int m_iUnitConfigurationHashCheckDigit;
		private string m_sUnitDrawingHashCode;
		private int m_iUnitDrawingHashCheckDigit;
		private bool bGenerateBOM;
		private bool m_bIsDealerQuoteLine;
		private bool m_bSelectedEstimateLine;
		private clsNameValueList m_alReportValues;
		private DealerVendorBase m_oDealerVendor;
		private string m_sLineItemControlErrorMessage;
		/// <summary>
		/// Zip-compressed drawing primes. SerializedDrawingPrimes exposes them as an uncompressed
		/// stream, and SerializedDrawingPrimesNative exposes the raw compressed bytes.
		/// </summary>
		private byte[] m_btSerializedDrawingPrimes;
		/// <summary>
		/// Zip-compressed special unit drawing, exposed in the same two forms as the drawing
		/// primes.
		/// </summary>
		private byte[] m_btSpecialUnitDrawing;
		/// <summary>
		/// Cache written on every read of IsLocked, which recomputes it from the contract, return
		/// and line state. The value stored by the setter is therefore replaced on the next read.
		/// </summary>
		private bool m_bIsLocked;
		private bool bCallConfiguratorOnQtyChange;
		/// <summary>
		/// Bitmap owned by this instance. SetImage, the Image setter and the "drawing" load path
		/// dispose the old bitmap before replacing it, and GetImage hands out clones so callers
		/// never hold this object.
		/// </summary>
		private Bitmap imDrawing;
		/// <summary>
		/// Sticky override set together with m_bIsLocked by the IsLocked setter. While it is true,
		/// PreventPricingChanges returns true without looking at lines.
		/// </summary>
		private bool m_bPreventPricingChanges;
		private string sDescription;
		private int iLeadTime;
		private int iPurchasingLeadTime;
		private float fQuantity;
		private double dPrice;
		private string sRoom;
		private bool bQuantityCanHaveDecimal;
		private string m_sToken;
		private bool m_bNeedsExtraServerProcessing;
		/// <summary>
		/// When false, the unit configuration bytes are left out of the XML and binary output.
		/// SetUnitDataSerialization clears it when the server reports it already holds that data.
		/// </summary>
		private bool m_bUnitConfigurationSerialize;
		private LineItemDrawingList m_lDrawings;
		private UseablePermissions m_eUseablePermission;
		/// <summary>
		/// Same as the configuration flag but for the unit drawing primes; both are reset to true
		/// by their Reset methods.
		/// </summary>
		private bool m_bUnitDrawingSerialize;
		private string m_sDescriptionXML;
		private bool m_isFromQuoteTemplate;
		/// <summary>
		/// Public backing field for Number; the property adds no logic, so writing either one has
		/// the same effect.
		/// </summary>
		public int iNumber;
		/// <summary>
		/// Backing field for OrigNumber. LoadSerialization sets it equal to Number when it reads
		/// "linenumber".
		/// </summary>
		public int iOrigNumber;
		/// <summary>
		/// Backing field for SaveToServerOrigNumber, which is what the "orignumber" element loads
		/// into.
		/// </summary>
		public int iSaveToServerOrigNumber;
		/// <summary>
		/// Backing field for NumberLocked. SmartClone keeps the source's number instead of the new
		/// base number when this is true.
		/// </summary>
		public bool m_bNumberLocked;
		private POControlStates m_ePOControlState;
		/// <summary>
		/// Both constructors set this to -1. SmartClone copies the source value back after the copy
		/// constructor has reset it.
		/// </summary>
		private int m_iItemID;
		private Guid m_gSourceLineItemMaster;
		private bool m_bContractAdjustment;
		private LineItemOptionsExtractedStatus m_eLIOptionsExtracted;
		private StopTypeEnum m_eStopType;
		private ReturnLIMTypes m_oReturnLIM;
		private int m_iPKVersionNumber;
		private bool m_bExcludeFromPostOrderIntegrations;
		private string m_sCustomHashCode;
		private string m_sCustomIntegrationHashCode;
		private ConfiguratorClasses m_eConfiguratorClass;
		private bool m_bSpecialUnitDrawingSet;
		private int m_iBrandID;
		private bool m_bDeleted;
		private DateTime m_dtLastPKModification;
		private bool m_bConfiguratorReadOnly;
		private DateTime m_dtLastEngineeringTime;
		private bool m_bDMSServicePlaceholder;
		private int m_iGrillePrefsUsed;
		private int m_iWindowPrefsUsed;
		private int m_iWrapPrefsUsed;
		private PartUnitOfMeasureSource m_ePartUnitOfMeasureSource;
		private bool m_bMissingPK;
		private int m_iPKCultureID;
		private bool m_bVendorIndependentPricing;
		private int m_iCentralizedProductFilterRuleVersion;

		/// <summary>
		/// Delegates to the base-number constructor with 0, which also makes this the shape
		/// GetSerial compares against to decide which fields are left out.
		/// </summary>
		public clsLineItemMaster()
			: this(0)		
		{			
		}

				/// <summary>
				/// Copy that takes new master and line IDs and records the source ID as the
				/// original. Like every copy-constructor path, it does not copy line items.
				/// </summary>
				public clsLineItemMaster(clsLineItemMaster oMaster)
			: this(oMaster, true, true, true)
		{

		}

		/// <summary>
		/// Copies master-level state from oMaster. LineItemList starts empty and SmartClone adds
		/// cloned lines afterwards, so calling this constructor alone gives a master with no lines.
		/// Mutable members such as hash codes, dealer vendor, nested masters, report values, byte
		/// arrays and the bitmap are cloned rather than shared.
		/// </summary>
		public clsLineItemMaster(clsLineItemMaster oMaster, bool GenerateNewLineItemMasterIDs, bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID)
		{
			// Example: with GenerateNewLineItemMasterIDs false and SetMasterIDAsOriginalID true,
			// the copy keeps the source ID and also records it as its original ID. With that flag
			// false instead, the copy inherits the source's own original ID.
			if (GenerateNewLineItemMasterIDs)
			{
				gLineItemMasterID = Guid.NewGuid();
				m_gOriginalLineItemMasterID = oMaster.gLineItemMasterID;
			}
			else
			{
				gLineItemMasterID = oMaster.gLineItemMasterID;
				m_gOriginalLineItemMasterID = SetMasterIDAsOriginalID ? oMaster.gLineItemMasterID : oMaster.m_gOriginalLineItemMasterID;
			}
			m_ePOControlState = POControlStates.NotExpanded;
			sLineItemMasterName = oMaster.LineItemMasterName;

			m_sUnitConfigurationHashCode = oMaster.UnitConfigurationHashCode;
			m_iUnitConfigurationHashCheckDigit = oMaster.UnitConfigurationHashCheckDigit;
			m_sUnitDrawingHashCode = oMaster.UnitDrawingHashCode;
			m_iUnitDrawingHashCheckDigit = oMaster.UnitDrawingHashCheckDigit;
			btUnitConfiguration = oMaster.UnitConfigurationNative;
			IsUnitConfigurationLoaded = oMaster.IsUnitConfigurationLoaded;
			NeedFixUnitConfig = oMaster.NeedFixUnitConfig;
			HasHadPrimesLoaded = oMaster.HasHadPrimesLoaded;
			ImageFileID = oMaster.ImageFileID;

			// Cloned so that StoreAllHashCodes on either master does not change the other's
			// snapshot.
			m_oLineItemMasterHashCode = oMaster.LineItemMasterHashCode.Clone();
			// Lines are intentionally left out here; SmartClone clones and adds them with the
			// requested ID policy.
			LineItemList = new ArrayList();
			m_sLineItemControlErrorMessage = oMaster.LineItemControlErrorMessage;
			UnitConfigLastModified = oMaster.UnitConfigLastModified;
			OriginalUnitConfigurationHashCode = oMaster.OriginalUnitConfigurationHashCode;
			// Nested masters are cloned recursively with the same three ID flags, so the whole
			// subtree follows one policy.
			m_oLineItemMasters = oMaster.LineItemMasters.SmartClone(GenerateNewLineItemMasterIDs, GenerateNewLineItemIDs, SetMasterIDAsOriginalID);
			m_eQuoteVerificationStatus = oMaster.QuoteVerificationStatus;
			m_gQuoteVerificationCompletedUserID = oMaster.QuoteVerificationCompletedUserID;
			m_gQuoteVerificationStatusModifiedUserID = oMaster.QuoteVerificationStatusModifiedUserID;

			m_oDealerVendor = oMaster.DealerVendor.Clone();

			dProductKnowledgeVer = oMaster.ProductKnowledgeVer;
			gConfiguratorID = oMaster.ConfiguratorID;
			gConfiguratorVersion = oMaster.ConfiguratorVersion;
			// Array.Clone gives the copy its own byte array, so later in-place edits to one
			// master's buffer do not show in the other.
			if (oMaster.SerializedDrawingPrimesNative != null)
				m_btSerializedDrawingPrimes = (Byte[])oMaster.SerializedDrawingPrimesNative.Clone();

			if (oMaster.SpecialUnitDrawingNative != null)
				m_btSpecialUnitDrawing = (Byte[])oMaster.SpecialUnitDrawingNative.Clone();
			Description = oMaster.Description;
			LeadTime = oMaster.LeadTime;
			PurchasingLeadTime = oMaster.PurchasingLeadTime;
			Quantity = oMaster.Quantity;
			QuantityCanHaveDecimal = oMaster.QuantityCanHaveDecimal;
			Price = oMaster.Price;
			Room = oMaster.Room;
			Number = oMaster.Number;
			NumberLocked = oMaster.NumberLocked;
			IsLocked = oMaster.IsLocked;
			OrigNumber = oMaster.OrigNumber;
			m_bUnitConfigurationSerialize = oMaster.UnitConfigurationSerialize;
			m_bUnitDrawingSerialize = oMaster.UnitDrawingSerialize;
			m_sDescriptionXML = oMaster.DescriptionXML;
			m_isFromQuoteTemplate = oMaster.isFromQuoteTemplate;
			SaveToServerOrigNumber = oMaster.SaveToServerOrigNumber;
			bCallConfiguratorOnQtyChange = oMaster.CallConfiguratorOnQtyChange;
			bGenerateBOM = oMaster.GenerateBOM;
			MyFavoriteName = oMaster.MyFavoriteName;
			m_bIsDealerQuoteLine = oMaster.IsDealerQuoteLine;
			m_bSelectedEstimateLine = oMaster.SelectedEstimateLine;
			m_alReportValues = (clsNameValueList)oMaster.ReportValues.Clone();
			// GetImage returns a clone or null, so the copy owns an independent bitmap that it may
			// dispose.
			imDrawing = oMaster.GetImage();
			// ItemID is not carried over by the copy constructor; SmartClone copies it back
			// explicitly.
			m_iItemID = -1;
			m_sToken = oMaster.Token;
			m_bNeedsExtraServerProcessing = oMaster.NeedsExtraServerProcessing;
			// All four stored hashes are cleared because the copy's XML differs, at least in its
			// IDs, and must be hashed again by GenerateStandardHashCodes.
			sHashCode = null;
			m_sOriginalHashCode = null;
			sHashCodeNoLineNumbers = null;
			sHashCodeLineItemNumbers = null;
			// LineItemDrawingList is built from the source's list rather than sharing the same
			// list instance.
			m_lDrawings = new LineItemDrawingList(oMaster.AdditionalDrawings);
			LastPKUpdateSkipStatus = oMaster.LastPKUpdateSkipStatus;
			m_gSourceLineItemMaster = oMaster.SourceLineItemMaster;
			m_bContractAdjustment = oMaster.ContractAdjustment;
			m_eLIOptionsExtracted = oMaster.LineItemOptionsExtracted;
			m_eUseablePermission = oMaster.UseablePermission;
			StopType = oMaster.StopType;
			m_oReturnLIM = oMaster.ReturnLIM;
			m_iPKVersionNumber = oMaster.PKVersionNumber;
			m_bExcludeFromPostOrderIntegrations = oMaster.m_bExcludeFromPostOrderIntegrations;
			m_eConfiguratorClass = oMaster.ConfiguratorClass;
			m_bSpecialUnitDrawingSet = oMaster.SpecialUnitDrawingSet;
			m_iBrandID = oMaster.BrandID;
			m_bDeleted = oMaster.Deleted;
			m_dtLastPKModification = oMaster.m_dtLastPKModification;
			CanceledValue = oMaster.CanceledValue;
			ClientSKUID = oMaster.ClientSKUID;
			ClientSKUVersion = oMaster.ClientSKUVersion;
			ClientSKU = oMaster.ClientSKU;
			// Engineering time is reset to MinValue rather than copied, so the copy starts with no
			// last-engineering timestamp.
			m_dtLastEngineeringTime = DateTime.MinValue;
			m_bDMSServicePlaceholder = oMaster.m_bDMSServicePlaceholder;
			IntegrationID = oMaster.IntegrationID;
			m_iGrillePrefsUsed = oMaster.m_iGrillePrefsUsed;
			m_iWindowPrefsUsed = oMaster.m_iWindowPrefsUsed;
			m_iWrapPrefsUsed = oMaster.m_iWrapPrefsUsed;
			m_ePartUnitOfMeasureSource = oMaster.PartUnitOfMeasureSource;
			m_bMissingPK = oMaster.MissingPK;
			// The product-filter-rule error flag is never copied; each copy starts clean.
			PKErrorOnProductFilterRules = false;
			TouchQuote = oMaster.TouchQuote.Clone();
			MyBuild = oMaster.MyBuild.Clone();
			ViewOpenings = oMaster.ViewOpenings.Clone();
			m_iPKCultureID = oMaster.PKCultureID;
			m_bVendorIndependentPricing = oMaster.VendorIndependentPricing;
			InitialConfigurationMethod = oMaster.InitialConfigurationMethod;
			// reorder flags and line item master association flags
			ReorderFlag = oMaster.ReorderFlag;
			// Reorder details are cloned only when the master ID is kept, so a copy that gets a
			// new ID starts without them even though ReorderFlag is copied.
			if (!GenerateNewLineItemMasterIDs && oMaster.ReorderDetails != null)
				ReorderDetails = oMaster.ReorderDetails.Clone();
			// A new list instance, so adding groups to the copy does not change the source.
			m_olAssociatedProductGroups = new List<string>(oMaster.AssociatedProductGroups);
			m_iCentralizedProductFilterRuleVersion = oMaster.CentralizedProductFilterRuleVersion;
		}

		/// <summary>
		/// Field initializers run before any constructor body, so this list exists even on the
		/// base-number path. The copy constructor replaces it with a copy of the source's groups.
		/// </summary>
		private List<string> m_olAssociatedProductGroups = new List<string>();

		/// <summary>
		/// Sets the default state. GetSerial builds a master with this constructor and omits any
		/// field that still equals its default unless SerializeEmptyFields is set, so changing a
		/// default here changes what XML is written. LoadSerialization relies on the same defaults
		/// for elements that were left out.
		/// </summary>
		public clsLineItemMaster(int BaseNumber)
		{
			gLineItemMasterID = Guid.NewGuid();
			// Placeholder name. GetSerial writes the "name" element only when the real name
			// differs from it.
			sLineItemMasterName = "Some Master Name";
			m_ePOControlState = POControlStates.NotExpanded;
			// No configuration bytes and IsUnitConfigurationLoaded false, so the first
			// UnitConfigurationNative read tries the static data-access hook.
			btUnitConfiguration = null;
			HasHadPrimesLoaded = false;
			IsUnitConfigurationLoaded = false;
			NeedFixUnitConfig = false;
			m_sUnitConfigurationHashCode = null;
			m_iUnitConfigurationHashCheckDigit = 0;
			// The drawing hash defaults to empty text while the configuration hash defaults to
			// null. GetSerial writes empty element content for either.
			m_sUnitDrawingHashCode = "";
			m_iUnitDrawingHashCheckDigit = 0;
			LineItemList = new ArrayList();
			dProductKnowledgeVer = 0;
			gConfiguratorID = Guid.Empty;
			m_bUnitConfigurationSerialize = true;
			m_bUnitDrawingSerialize = true;
			m_sDescriptionXML = "";
			m_oLineItemMasterHashCode = new LineItemMasterHashCodes(null);
			m_oLineItemMasters = new LineItemMasterList();
			LastPKUpdateSkipStatus = PerformUpdatePKSkipReason.None;
			m_eQuoteVerificationStatus = QuoteVerificationStatuses.None;
			m_gQuoteVerificationStatusModifiedUserID = Guid.Empty;
			m_gQuoteVerificationCompletedUserID = Guid.Empty;
			m_dtUnitConfigLastModified = DateTime.MinValue;
			m_sOriginalUnitConfigurationHashCode = string.Empty;
			imDrawing = null;
			m_sToken = string.Empty;
			m_btSpecialUnitDrawing = null;
			m_btSerializedDrawingPrimes = null;
			Description = "";
			LineItemControlErrorMessage = "";
			// Both lead times start at the shared not-calculated marker. LeadTimeDisplay also
			// starts its maximum from this marker.
			LeadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
			PurchasingLeadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
			Quantity = 0;
			QuantityCanHaveDecimal = false;
			Price = 0;
			Room = "";
			m_oDealerVendor = new DealerVendorBase();
			sHashCode = null;
			m_sOriginalHashCode = null;
			sHashCodeNoLineNumbers = null;
			sHashCodeLineItemNumbers = null;
			Number = BaseNumber;
			NumberLocked = false;
			m_bIsLocked = false;
			OrigNumber = BaseNumber;
			SaveToServerOrigNumber = BaseNumber;
			bCallConfiguratorOnQtyChange = false;
			bGenerateBOM = true;
			m_bIsDealerQuoteLine = false;
			m_bSelectedEstimateLine = false;
			MyFavoriteName = string.Empty;
			m_lDrawings = new LineItemDrawingList(0);
			m_alReportValues = new clsNameValueList();
			m_gSourceLineItemMaster = Guid.Empty;
			m_bContractAdjustment = false;
			m_eLIOptionsExtracted = LineItemOptionsExtractedStatus.NotExtracted;			
			m_eUseablePermission = UseablePermissions.Valid;
			// -1 is the default ItemID. GetSerial writes "itemid" only when the ID differs from
			// it.
			ItemID = -1;
			m_oReturnLIM = ReturnLIMTypes.None;
			m_iPKVersionNumber = 0;
			m_bExcludeFromPostOrderIntegrations = false;
			m_eConfiguratorClass = ConfiguratorClasses.Primary;
			m_bSpecialUnitDrawingSet = false;
			m_iBrandID = 0;
			m_bDeleted = false;
			m_dtLastPKModification = DateTime.MinValue;
			// Int32.MinValue is the default, so GetSerial writes CanceledValue only after
			// something sets a real value.
			CanceledValue = Int32.MinValue;
			ClientSKUID = 0;
			ClientSKUVersion = 0;
			ClientSKU = null;
			m_dtLastEngineeringTime = DateTime.MinValue;
			m_bDMSServicePlaceholder = false;
			m_ePartUnitOfMeasureSource = PartUnitOfMeasureSource.None;
			m_bMissingPK = false;
			PKErrorOnProductFilterRules = false;
			TouchQuote = new TouchQuoteLineItemMasterData();
			MyBuild = new MyBuildLineItemMasterData();
			ViewOpenings = new FENMEROWebViewOpeningList();
			// InvariantCulture.LCID is 127; the "pkcultureid" element is written every time
			// whatever its value.
			m_iPKCultureID = CultureInfo.InvariantCulture.LCID;
			m_bVendorIndependentPricing = false;
			IntegrationID = string.Empty;
			ReorderDetails = null;
			ImageFileID = Guid.Empty;
			SKUIdentifier = string.Empty;
			i360LineXML = string.Empty;
			i360ConfiguratorVersion = string.Empty;
			i360ConfigurationVersion = string.Empty;
			i360ConfigurationName = string.Empty;
		}

		/// <summary>
		/// Wraps a setup charge as a master holding exactly one locked line built from it. Name,
		/// description, quantity and brand come from the charge, and the master ID is set to the
		/// charge's ID, so the same charge always maps to the same master ID.
		/// </summary>
		public clsLineItemMaster(SetupCharge oSC) : this()
		{
			LineItemList.Add(new clsLineItem(oSC));
			sLineItemMasterName = oSC.Name;
			// The description is the charge name and its description on separate lines, joined
			// with the platform newline.
			Description = oSC.Name + Environment.NewLine + oSC.Description;
			Quantity = oSC.Quantity;
			// Goes through the IsLocked setter, which also sets the sticky flag that
			// PreventPricingChanges reads.
			IsLocked = true;
			m_iBrandID = oSC.BrandID;
			LineItemSourceType = LineItemSourceType.SetupCharge;
			LineItemMasterID = oSC.SetupChargeID;
		}

       /// <summary>
       /// Collects IDs depth-first: this master's ID, then every nested master's subtree, then this
       /// master's own lines. Either list may be null to skip that kind of ID, so a caller can
       /// gather only master IDs or only line IDs.
       /// </summary>
       public void RetrieveLineIDs(List<Guid> LineItemMasterIDs, List<Guid> LineItemIDs)
        {
            if (LineItemMasterIDs != null)
            {
                LineItemMasterIDs.Add(gLineItemMasterID);
            }
            if (LineItemMasters != null)
            {
                foreach (clsLineItemMaster oMaster in LineItemMasters)
                {
                    oMaster.RetrieveLineIDs(LineItemMasterIDs, LineItemIDs);
                }
            }
            // Line IDs are gathered only when a target list is given; line items are never read
            // otherwise.
            if (LineItems != null
                && LineItemIDs != null)
            {
                foreach (clsLineItem oLI in LineItems)
                {
                    oLI.RetrieveLineIDs(LineItemIDs);
                }
            }
        }

        /// <summary>
        /// Delegates to every top-level line; each line decides how to clear its own overridden
        /// dealer pricing.
        /// </summary>
        public void RemoveOverriddenDealerPricing()
        {
            foreach (clsLineItem oLine in LineItems)
            {
                oLine.RemoveOverriddenDealerPricing();
            }
        }

        /// <summary>
        /// Walks RestoreLIM's lines in step with this master's lines by position, so both lists
        /// must have the same count and order (for example, a master saved before
        /// RemoveOverriddenDealerPricing and restored after).
        /// </summary>
        public void RestoreOverriddenDealerPricing(clsLineItemMaster RestoreLIM)
        {
            IEnumerator oEnum = RestoreLIM.LineItems.GetEnumerator();
            foreach (clsLineItem oLine in LineItems)
            {
                oEnum.MoveNext();
                oLine.RestoreOverriddenDealerPricing((clsLineItem)oEnum.Current);
            }
        }

        /// <summary>
        /// Customer counterpart of RemoveOverriddenDealerPricing, applied to top-level lines only.
        /// </summary>
        public void RemoveOverriddenCustomerPricing()
        {
            foreach (clsLineItem oLine in LineItems)
            {
                oLine.RemoveOverriddenCustomerPricing();
            }
        }

        /// <summary>
        /// Pairs lines by position with RestoreLIM's lines, as the dealer version does; it relies
        /// on both masters having lines in the same order.
        /// </summary>
        public void RestoreOverriddenCustomerPricing(clsLineItemMaster RestoreLIM)
        {
            IEnumerator oEnum = RestoreLIM.LineItems.GetEnumerator();
            foreach (clsLineItem oLine in LineItems)
            {
                oEnum.MoveNext();
                oLine.RestoreOverriddenCustomerPricing((clsLineItem)oEnum.Current);
            }
        }

		/// <summary>
		/// Replaces the stored snapshot with one built from this master's current state. The copy
		/// constructor clones the snapshot, and GetSerial writes it outside hashing.
		/// </summary>
		public void StoreAllHashCodes()
		{
			LineItemMasterHashCode = new LineItemMasterHashCodes(this);
		}

		/// <summary>
		/// Re-enables configuration serialization here and in every nested master. Line items are
		/// not touched because the flag is held per master.
		/// </summary>
		public void ResetUnitConfigurationSerialize()
		{
			UnitConfigurationSerialize = true;
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.ResetUnitConfigurationSerialize();
			}
		}

		/// <summary>
		/// Re-enables drawing serialization for this master, each additional drawing and every
		/// line. Unlike the configuration reset, it does not recurse into nested masters.
		/// </summary>
		public void ResetUnitDrawingSerialize()
		{
			UnitDrawingSerialize = true;
			foreach (LineItemDrawing oDrawing in AdditionalDrawings)
			{
				oDrawing.UnitDrawingSerialize = true;
			}
			foreach (clsLineItem oLI in LineItems)
			{			
				oLI.ResetUnitDrawingSerialize();
			}
		}

		/// <summary>
		/// Caches quote prices on every line, then recurses into nested masters so the whole
		/// subtree is cached in one call.
		/// </summary>
		public void CacheQuotePrices()
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.CacheLineItemQuotePrices();
			}
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.CacheQuotePrices();
			}
		}

		/// <summary>
		/// Clears the caches set by CacheQuotePrices over the same lines and nested masters.
		/// </summary>
		public void ResetCachedQuotePrices()
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.ResetCachedLineItemQuotePrices();
			}
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.ResetCachedQuotePrices();
			}
		}

		/// <summary>
		/// Sorts only the nested masters, using LineItemMasterComparer; this master's own line
		/// items keep their order.
		/// </summary>
		public void Sort()
		{
			
			LineItemMasters.Sort(new LineItemMasterComparer());
		}

		/// <summary>
		/// Own messages count only while at least one line is still active (not canceled and not
		/// deleted). If none are found, the nested masters are searched recursively and the search
		/// stops at the first one that reports messages.
		/// </summary>
		public bool IHaveLineItemControlMessages()
		{
			bool bLineItemControlMessage = false;
			if (!this.AllLinesCanceledOrDeleted())
			{
				bLineItemControlMessage = this.HasLineItemControlMessages;
			}
			
			if (!bLineItemControlMessage)
			{
				foreach (clsLineItemMaster oLIM in LineItemMasters)
				{
					if (oLIM.IHaveLineItemControlMessages())
					{
						bLineItemControlMessage = true;
						break;
					}
				}			
			}
			return bLineItemControlMessage;
		}

		/// <summary>
		/// Applies the server's "already have this" answers to the IDs issued by
		/// GetConfigurationAndDrawingHashCodes. ID 1 is the configuration and ID 2 the unit
		/// drawing; any other ID is checked against the additional drawings and then offered to
		/// every line. Only entries with ServerHasData set change anything.
		/// </summary>
		public void SetUnitDataSerialization(LineItemMasterHashCodeReturnDataList alList)
		{
			foreach (LineItemMasterHashCodeReturnData oReturnData in alList)
			{
				if (oReturnData.ServerHasData)
				{
					switch (oReturnData.ID)
					{
						case 1: // unit configuration
							this.UnitConfigurationSerialize = false;
							break;
						case 2: // unit drawing
							this.UnitDrawingSerialize = false;
							break;
						// IDs above 2 are handed out in sequence by
						// GetConfigurationAndDrawingHashCodes, so an ID can match an additional
						// drawing or a line drawing, and both searches run.
						default:
							// see if this is an additional drawing
							foreach (LineItemDrawing oDrawing in AdditionalDrawings)
							{
								if (oDrawing.FENMEROHashCodeID == oReturnData.ID)
								{
									oDrawing.UnitDrawingSerialize = false;
									break;
								}
							}
							// now loop through the line items.............
							foreach (clsLineItem oChildLI in LineItems)
							{
								oChildLI.SetSerializationFlag(oReturnData.ID);
							}
							break;

					}
				}
			}
		}

		/// <summary>
		/// Earliest stop-quote date among lines, ignoring lines that report MinValue. Example:
		/// lines returning MinValue, 2/1 and 1/15 give 1/15; if every line returns MinValue the
		/// result stays MaxValue and is turned into MinValue, meaning no stop date.
		/// </summary>
		public System.DateTime GetStopQuoteDate()
		{
			System.DateTime dtStopQuoteDate = System.DateTime.MaxValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStopQuoteDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime < dtStopQuoteDate)
					dtStopQuoteDate = dtLITime;
			}
			
			// It if is DateTime.MaxValue then it did not change and then we don't have a stop date
			if (dtStopQuoteDate == System.DateTime.MaxValue)
				dtStopQuoteDate = System.DateTime.MinValue;
			return dtStopQuoteDate;
		}

		/// <summary>
		/// Latest start-quote date among lines. Because the running value starts at MinValue and
		/// MinValue entries are skipped, an empty or all-MinValue list returns MinValue without
		/// needing a final conversion.
		/// </summary>
		public System.DateTime GetStartQuoteDate()
		{
			System.DateTime dtStartQuoteDate = System.DateTime.MinValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStartQuoteDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime > dtStartQuoteDate)
					dtStartQuoteDate = dtLITime;
			}
			return dtStartQuoteDate;
		}

		/// <summary>
		/// Earliest non-MinValue ship date among the top-level lines. MinValue means that no line
		/// has a ship date.
		/// </summary>
		public System.DateTime GetShipDate()
		{
			System.DateTime dtShipDate = System.DateTime.MaxValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetShipDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime < dtShipDate)
					dtShipDate = dtLITime;
			}
			// It if is DateTime.MaxValue then it did not change and then we don't have a Quote-Until date

			if (dtShipDate == System.DateTime.MaxValue)
				dtShipDate = System.DateTime.MinValue;
			return dtShipDate;
		}

		/// <summary>
		/// Earliest requested date among the top-level lines, with MinValue returned when no line
		/// supplies one.
		/// </summary>
		public System.DateTime GetDateRequested()
		{
			System.DateTime dtDateRequested = System.DateTime.MaxValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetDateRequested();
				if (dtLITime != System.DateTime.MinValue && dtLITime < dtDateRequested)
					dtDateRequested = dtLITime;
			}
			// It if is DateTime.MaxValue then it did not change and then we don't have a Quote-Until date
			if (dtDateRequested == System.DateTime.MaxValue)
				dtDateRequested = System.DateTime.MinValue;
			return dtDateRequested;
		}

		/// <summary>
		/// Earliest stop-ship date among lines, and MinValue when none is set.
		/// </summary>
		public System.DateTime GetStopShipDate()
		{
			System.DateTime dtStopShipDate = System.DateTime.MaxValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStopShipDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime < dtStopShipDate)
					dtStopShipDate = dtLITime;
			}
			// It if is DateTime.MaxValue then it did not change and then we don't have a stop ship date

			if (dtStopShipDate == System.DateTime.MaxValue)
				dtStopShipDate = System.DateTime.MinValue;
			return dtStopShipDate;
		}

		/// <summary>
		/// Latest start-ship date among lines; MinValue when none is set.
		/// </summary>
		public System.DateTime GetStartShipDate()
		{
			System.DateTime dtStartShipDate = System.DateTime.MinValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStartShipDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime > dtStartShipDate)
					dtStartShipDate = dtLITime;
			}
			return dtStartShipDate;
		}

		/// <summary>
		/// Earliest stop-order date among lines; MinValue when none is set.
		/// </summary>
		public System.DateTime GetStopOrderDate()
		{
			System.DateTime dtStopOrderDate = System.DateTime.MaxValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStopOrderDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime < dtStopOrderDate)
					dtStopOrderDate = dtLITime;
			}
			// It if is DateTime.MaxValue then it did not change and then we don't have a stop order date

			if (dtStopOrderDate == System.DateTime.MaxValue)
				dtStopOrderDate = System.DateTime.MinValue;
			return dtStopOrderDate;
		}

		/// <summary>
		/// Latest start-order date among lines; MinValue when none is set.
		/// </summary>
		public System.DateTime GetStartOrderDate()
		{
			System.DateTime dtStartOrderDate = System.DateTime.MinValue;
			foreach (clsLineItem oLI in LineItems)
			{
				System.DateTime dtLITime = oLI.GetStartOrderDate();
				if (dtLITime != System.DateTime.MinValue && dtLITime > dtStartOrderDate)
					dtStartOrderDate = dtLITime;
			}
			return dtStartOrderDate;
		}

		/// <summary>
		/// Builds the list of hashes that SetUnitDataSerialization later answers by ID. The
		/// configuration gets ID 1 and the unit drawing ID 2, then each additional drawing and each
		/// line drawing takes the next IDs through the shared ref counter. Example: two additional
		/// drawings that use one ID each take 3 and 4, and the first line's drawings start at 5.
		/// </summary>
		public LineItemMasterHashCodeData GetConfigurationAndDrawingHashCodes()
		{
			
			LineItemMasterHashCodeData oData = new LineItemMasterHashCodeData();
			short sID = 1;
			// You must pass these in in the correct order correct
			// Unit Configuration
			oData.UnitConfigurationHash.CheckDigit = this.UnitConfigurationHashCheckDigit;
			oData.UnitConfigurationHash.HashCode = this.UnitConfigurationHashCode;
			oData.UnitConfigurationHash.ID = sID;
			sID++;
			// Unit Drawing
			oData.UnitDrawingHash.CheckDigit = this.UnitDrawingHashCheckDigit;
			oData.UnitDrawingHash.HashCode = this.UnitDrawingHashCode;
			oData.UnitDrawingHash.ID = sID;
			sID++;

			// Insert additional drawings
			foreach (LineItemDrawing oDrawing in AdditionalDrawings)
			{
				oData.AdditionalDrawings.Add(oDrawing.GetDrawingHashCodes(ref sID));
			}

			// Add Line Item Drawing references
			foreach (clsLineItem oLI in LineItems)
			{
				oData.LineItems.AddRange(oLI.GetDrawingHashCodes(ref sID));
			}

			// PurgeDuplicates runs after all IDs are assigned, so the IDs already handed out stay
			// as they are.
			oData.PurgeDuplicates(this);
			return oData;
		}

		/// <summary>
		/// True when no line is both uncanceled and undeleted. An empty master returns true, which
		/// makes IHaveLineItemControlMessages skip its own messages.
		/// </summary>
		public bool AllLinesCanceledOrDeleted()
		{
			bool AllCanceled = true;
			// Loop through each lineitem while the AllCanceled flag is true
			foreach (clsLineItem oLI in LineItems)
			{
				// then check to see if this is canceled
				if (oLI.Canceled == CanceledStatus.False && !oLI.Deleted)
				{
					AllCanceled = false;
					break;
				}
			}
			return AllCanceled;
		}

		/// <summary>
		/// With product-group dates turned off this always reports valid. Otherwise the master's
		/// own permission is checked first, and three values mark it invalid at once before any
		/// line is asked; then the first line reporting invalid ends the loop.
		/// </summary>
		public bool InvalidLineItem(bool UseProductGroupDates, ProductGroupStages ePGStage)
		{
			bool bInvalidLine = false;
			if(!UseProductGroupDates)
				return bInvalidLine;
			if (UseablePermission == UseablePermissions.NotValidForProductGroup 
				|| UseablePermission == UseablePermissions.PricingNotValid
				|| UseablePermission == UseablePermissions.NotValidForStartStopDate)
				return true;
				

			foreach (clsLineItem oLI in LineItems)
			{
				bInvalidLine = oLI.InvalidLine(UseProductGroupDates, ePGStage);
				if (bInvalidLine)
					break; //one was invalid...that's good enough
			}
			return bInvalidLine;
		}

		/// <summary>
		/// Maps IDs to quantities so they can be restored later. The master entry uses the only
		/// line's quantity when there is exactly one line, else the master quantity. Every line in
		/// the tree is then added by ID, and any PO line is added or overwritten with its order
		/// quantity.
		/// </summary>
		public Dictionary<Guid, float> SaveOffQuantities()
		{
			Dictionary<Guid, float> quantities = new Dictionary<Guid, float>();
			// Example: a master with quantity 1 whose single line has quantity 4 is recorded as 4,
			// so the master and its line agree.
			if (LineItemCount() == 1)
			{
				quantities.Add(LineItemMasterID, ((clsLineItem)LineItems[0]).Quantity);
			}
			else
			{
				quantities.Add(LineItemMasterID, Quantity);
			}
			// Walks the whole line tree with an explicit stack, not recursion. The visit order
			// does not matter because results go into a dictionary.
			Stack<clsLineItem> itemContainer = new Stack<clsLineItem>();
			foreach (clsLineItem old in LineItems)
			{
				itemContainer.Push(old);
			}
			while(itemContainer.Count > 0)
			{
				clsLineItem oLI = itemContainer.Pop();
				// Dictionary.Add throws on a repeated key, so line IDs have to be unique across
				// the tree and differ from the master ID. PO IDs below use the overwrite path
				// instead.
				quantities.Add(oLI.LineItemID, oLI.Quantity);
				if (oLI.POLineItem != null)
				{
					if (quantities.ContainsKey(oLI.POLineItem.POLineItemID))
						quantities[oLI.POLineItem.POLineItemID] = oLI.POLineItem.OrderQty;
					else
						quantities.Add(oLI.POLineItem.POLineItemID, oLI.POLineItem.OrderQty);
				}
				foreach (clsLineItem sub in oLI.LineItems)
				{
					itemContainer.Push(sub);
				}
			}
			return quantities;
		}

		/// <summary>
		/// Stores the master SKU (or clears ID and version when it is null), then matches line SKUs
		/// to lines. With no line SKUs every line's SKU is cleared. Otherwise lines are matched
		/// either by their own numbers or by position, depending on how this master's lines are
		/// numbered.
		/// </summary>
		public void ApplyClientSKU(StockUnitDescription MasterSKU, StockUnitDescriptionList LineSKUs)
		{
			ClientSKU = MasterSKU;
			if (MasterSKU == null)
			{
				ClientSKUID = 0;
				ClientSKUVersion = 0;
			}
			else
			{
				ClientSKUID = MasterSKU.SKUID;
				ClientSKUVersion = MasterSKU.Version;
			}
			if (LineItems.Count > 0)
			{
				if (LineSKUs == null || LineSKUs.Count == 0)
				{
					// need to remove any SKUs already in there because we didn't get new ones
					foreach (clsLineItem oLI in LineItems)
					{
						oLI.ApplyClientSKU(null);
					}
				}
				else
				{
					// have to check what kind of lines we have to determine how to restore the skus
					bool LineNumbersStartAtZero;
					// Example: first line numbered 0 means the line numbers are used directly as
					// keys. First line numbered 1 with UniqueMinorLineNumber set means position is
					// used, so the third line looks up key 3. Without that setting the line
					// numbers are used.
					if (((clsLineItem)LineItems[0]).Number < 1)
						LineNumbersStartAtZero = true;
					else if (clsQuotation.UniqueMinorLineNumber)
						LineNumbersStartAtZero = false;
					else
						LineNumbersStartAtZero = true;
					if (LineNumbersStartAtZero)
						foreach (clsLineItem oLI in LineItems)
						{
							oLI.ApplyClientSKU(LineSKUs.GetByLineNumber(oLI.Number));
						}
					else
					{
						for (int i = 0; i < LineItems.Count; i++)
						{
							((clsLineItem)LineItems[i]).ApplyClientSKU(LineSKUs.GetByLineNumber(i + 1));
						}
					}
				}
			}
		}

		/// <summary>
		/// Write-only property that pushes the value to every line and, through
		/// SetCreatedByInternalUser, to every descendant line.
		/// </summary>
		public bool CreatedByInternalUser
		{
			set
			{
				foreach (clsLineItem oLI in LineItems)
				{
					SetCreatedByInternalUser(oLI, value);
				}
			}
		}

		/// <summary>
		/// Recursive helper that sets the flag on a line and all of its children, whatever their
		/// depth.
		/// </summary>
		public void SetCreatedByInternalUser(clsLineItem oLI, bool val)
		{
			oLI.CreatedByInternalUser = val;
			foreach (clsLineItem oSubLI in oLI.LineItems)
			{
				SetCreatedByInternalUser(oSubLI, val);
			}
		}

		/// <summary>
		/// Earliest non-MinValue last-revision date among top-level lines. MaxValue is used as the
		/// "nothing seen" marker and becomes MinValue when no line has a date.
		/// </summary>
		public DateTime EarliestLastRevisionDate
		{
			get
			{
				DateTime earliestSeen = DateTime.MaxValue;
				foreach (clsLineItem lineItem in LineItems)
				{
					if (lineItem.EarliestLastRevisionDate != DateTime.MinValue)
					{
						if (lineItem.EarliestLastRevisionDate < earliestSeen)
						{
							earliestSeen = lineItem.EarliestLastRevisionDate;
						}						
					}
				}
				if (earliestSeen == DateTime.MaxValue)
				{
					earliestSeen = DateTime.MinValue;
				}
				return earliestSeen;
			}
		}

		/// <summary>
		/// For each top-level line, finds the matching line anywhere in the updated master by
		/// current or original ID and passes it in. A null updated master does nothing, and a line
		/// with no match is still called, with null.
		/// </summary>
		public void SyncServiceData(clsLineItemMaster oUpdatedLIM)
		{
			if (oUpdatedLIM != null)
			{
				foreach (clsLineItem oLIToSync in LineItems)
				{
					oLIToSync.SyncServiceData(oUpdatedLIM.GetLineItem(oLIToSync.LineItemID, true));
				}
			}
		}

		/// <summary>
		/// Removes service-order and charge lines from the top level and returns them in their
		/// original order, so RestoreServiceLines can add them back after other processing.
		/// </summary>
		public List<clsLineItem> RemoveServiceLines()
		{
			List<clsLineItem> removedLines = new List<clsLineItem>();
			if (LineItems != null)
			{
				clsLineItem oLIToRemove = null;
				for (int i = 0; i < LineItems.Count; i++)
				{
					oLIToRemove = (clsLineItem)LineItems[i];
					if (oLIToRemove.ConfiguratorType == ConfiguratorTypes.ServiceOrder ||
						oLIToRemove.ConfiguratorType == ConfiguratorTypes.ChargeLine)
					{
						removedLines.Add(oLIToRemove);
						LineItems.Remove(oLIToRemove);
						// Stepping the index back after a removal makes the loop look at the
						// element that moved into the freed slot instead of skipping it.
						i--;
					}
				}
			}
			return removedLines;
		}

		/// <summary>
		/// Appends the saved lines to the end of the list. Service lines are first set to the
		/// master quantity if it changed in the meantime, while charge lines keep their own
		/// quantity.
		/// </summary>
		public void RestoreServiceLines(List<clsLineItem> ServiceLines)
		{
			
			if (ServiceLines != null)
			{
				foreach (clsLineItem oLI in ServiceLines)
				{
					if (Quantity != oLI.Quantity && oLI.ConfiguratorType != ConfiguratorTypes.ChargeLine)
					{
						oLI.Quantity = this.Quantity;
					}
					this.AddLineItem(oLI);
				}
			}
		}

		/// <summary>
		/// Counts special-order units among top-level lines and, for lines numbered 0 only, among
		/// their direct children. Deeper levels are not counted.
		/// </summary>
		public int SpecialOrderLineCount()
		{
			int count = 0;
			foreach (clsLineItem oLineItem in this.LineItems)
			{
				if (oLineItem.SpecialOrderUnit)
				{
					count++;
				}
				if (oLineItem.Number == 0)
				{
					foreach (clsLineItem sub in oLineItem.LineItems)
					{
						if (sub.SpecialOrderUnit)
						{
							count++;
						}
					}
				}
			}
			return count;
		}


		public string OldSKUIdentifier { get; set; }

		public string SKUIdentifier { get; set; }

		public string i360LineXML { get; set; }

		public string i360ConfiguratorVersion { get; set; }

		public string i360ConfigurationVersion { get; set; }

		public string i360ConfigurationName { get; set; }

		/// <summary>
		/// True as soon as any top-level line has a special unit drawing set; nested masters and
		/// child lines are not checked.
		/// </summary>
		public bool HasSpecialOrderDrawing()
		{
			bool bHasSOD = false;
			foreach (clsLineItem oLI in this.LineItems)
			{
				if (oLI.SpecialUnitDrawingSet)
				{
					bHasSOD = true;
					break;
				}
			}
			return bHasSOD;
		}

		[DealerXMLExport(false)]
		public string LineItemControlErrorMessage
		{
			get
			{
				return m_sLineItemControlErrorMessage;
			}
			set
			{
				m_sLineItemControlErrorMessage = value;
			}
		}

		[DealerXMLExport(false)]
		public POControlStates POControlState
		{
			get
			{
				return m_ePOControlState;
			}
			set
			{
				m_ePOControlState = value;
			}
		}

		[DealerXMLExport(false)]
		public Guid OriginalLineItemMasterID
		{
			get
			{
				return m_gOriginalLineItemMasterID;
			}
			set
			{
				m_gOriginalLineItemMasterID = value;
			}
		}

		[DealerXMLExport(true, false, false, "")]
		public DateTime UnitConfigLastModified
		{
			get
			{
				return m_dtUnitConfigLastModified;
			}
			set
			{
				m_dtUnitConfigLastModified = value;
			}
		}

		[DealerXMLExport(false)]
		public string OriginalUnitConfigurationHashCode
		{
			get
			{
				return m_sOriginalUnitConfigurationHashCode;
			}
			set
			{
				m_sOriginalUnitConfigurationHashCode = value;
			}
		}

		[DealerXMLExport(true, false, false, "")]
		public DateTime LastPKModification
		{
			get
			{
				return m_dtLastPKModification;
			}
			set
			{
				m_dtLastPKModification = value;
			}
		}

		[DealerXMLExport(false)]
		public int CanceledValue { get; set; }

		[DealerXMLExport(true, false, false, "ClientSKUID")]
		public int ClientSKUID { get; set; }

		[DealerXMLExport(true, false, false, "ClientSKUVersion")]
		public int ClientSKUVersion { get; set; }

		[DealerXMLExport(false, false, false, "ClientSKU")]
		public StockUnitDescription ClientSKU { get; set; }

		/// <summary>
		/// Returns a clone, so the caller owns and may dispose the result without affecting this
		/// master; null when there is no drawing.
		/// </summary>
		public Bitmap GetImage()
		{
			if (imDrawing != null)
			{
				return ((Bitmap)imDrawing.Clone());
			}
			return null;
		}

		/// <summary>
		/// Prepares this subtree for a child quote. A Parent return marker is cleared,
		/// vendor-independent pricing is dropped unless asked to keep it, and the same reset runs
		/// on every line and nested master.
		/// </summary>
		public void ResetFieldsForChildQuote(bool KeepVendorIndependentPricing)
		{
			if (ReturnLIM == ReturnLIMTypes.Parent)
			{
				ReturnLIM = ReturnLIMTypes.None;
			}
			if (!KeepVendorIndependentPricing)
			{
				m_bVendorIndependentPricing = false;
			}
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.ResetFieldsForChildQuote();
			}
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.ResetFieldsForChildQuote(KeepVendorIndependentPricing);
			}
		}

		/// <summary>
		/// Convenience overload that forwards to the six-flag version with installation charges
		/// kept.
		/// </summary>
		public void ResetFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool KeepVendorIndependentPricing, bool ResetSpecialOrderBOM, bool callResetOnLineItems)
		{
			ResetFieldsForCopy(RemoveSpecialOrderApproval, KeepSpecialOrderPricing, KeepVendorIndependentPricing, ResetSpecialOrderBOM, callResetOnLineItems, false);
		}

		/// <summary>
		/// Packs the flags into an options object. callResetOnLineItems is stored inverted as
		/// SkipLineItemReset.
		/// </summary>
		public void ResetFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool KeepVendorIndependentPricing, bool ResetSpecialOrderBOM, bool callResetOnLineItems, bool ClearInstallationCharges)
		{
			ResetFieldsForCopy(new LineItemMasterResetFieldsForCopyOptions()
			{
				RemoveSpecialOrderApproval = RemoveSpecialOrderApproval,
				KeepSpecialOrderPricing = KeepSpecialOrderPricing,
				KeepVendorIndependentPricing = KeepVendorIndependentPricing,
				ResetSpecialOrderBOM = ResetSpecialOrderBOM,
				ClearInstallationCharges = ClearInstallationCharges,
				SkipLineItemReset = !callResetOnLineItems
			});
		}

		/// <summary>
		/// Clears locking, verification, integration and template state for a copy, resets the
		/// attached TouchQuote, MyBuild and view-opening data, and recurses into lines (unless
		/// skipped) and nested masters. A null options object uses the defaults.
		/// </summary>
		public void ResetFieldsForCopy(LineItemMasterResetFieldsForCopyOptions resetOptions)
		{
			if (resetOptions == null)
			{
				resetOptions = new LineItemMasterResetFieldsForCopyOptions();
			}
			// Goes through the IsLocked setter, so the sticky pricing lock is cleared as well.
			IsLocked = false;
			m_gQuoteVerificationCompletedUserID = Guid.Empty;
			m_gQuoteVerificationStatusModifiedUserID = Guid.Empty;
			m_eQuoteVerificationStatus = QuoteVerificationStatuses.None;
			IntegrationID = string.Empty;
			LastPKUpdateSkipStatus = PerformUpdatePKSkipReason.None;
			if (!resetOptions.KeepContractAdjustment)
			{
				ContractAdjustment = false;
			}
			isFromQuoteTemplate = false;
			if (!resetOptions.KeepVendorIndependentPricing)
			{
				m_bVendorIndependentPricing = false;
			}
			if (ReturnLIM == ReturnLIMTypes.Parent)
			{
				ReturnLIM = ReturnLIMTypes.None;
			}
			TouchQuote.ResetFieldsForCopy();
			MyBuild.ResetFieldsForCopy();
			ViewOpenings.ResetFieldsForCopy();
			if (!resetOptions.SkipLineItemReset)
			{
				foreach (clsLineItem oLI in LineItems)
				{
					oLI.ResetFieldsForCopy(resetOptions);
				}
			}
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.ResetFieldsForCopy(resetOptions);
			}
			// Runs last, after IDs may have been reassigned on the lines, so the configuration's
			// line references are repaired against the final IDs.
			FixUnitConfigAfterAssignNewIDs();
		}

		/// <summary>
		/// Delegates to every top-level line; nested masters are not visited.
		/// </summary>
		public void ResetPOID()
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.ResetPOID();
			}
		}

		/// <summary>
		/// Sets all three number fields to the same value, as the base-number constructor does.
		/// </summary>
		public void InitializeBaseNumber(int BaseNumber)
		{
			Number = BaseNumber;
			OrigNumber = BaseNumber;
			SaveToServerOrigNumber = BaseNumber;
		}

		/// <summary>
		/// Stores a clone of the given bitmap, so the caller keeps ownership of its own object. The
		/// previous bitmap is disposed first, and null clears the drawing.
		/// </summary>
		public void SetImage(Bitmap drawing)
		{
			if (imDrawing != null)
			{
				imDrawing.Dispose();
			}
			if (drawing != null)
			{
				imDrawing = (Bitmap)drawing.Clone();
			}
			else
			{
				imDrawing = null;
			}
		}

		/// <summary>
		/// Sets the room here and asks each top-level line to apply it to itself; how far that
		/// reaches into child lines is up to clsLineItem.SetAllRoom.
		/// </summary>
		public void SetAllRoom(string RoomValue)
		{
			sRoom = RoomValue;
			foreach (clsLineItem oLI in LineItemList)
			{
				oLI.SetAllRoom(RoomValue);
			}
		}

		/// <summary>
		/// Concatenates each top-level line's limitation text with no separator, in list order.
		/// </summary>
		public string GetAllLimitations()
		{
			StringBuilder sbLimitations = new StringBuilder();
			foreach (clsLineItem oLI in LineItems)
			{
				sbLimitations.Append(oLI.Limitations);
			}
			return sbLimitations.ToString();
		}

		/// <summary>
		/// Passes the combined limitation text to LimitationForUpdatePK.DetermineLevels and reports
		/// only the hard-stop result.
		/// </summary>
		public bool HasHardStopLimitations()
		{
			string sLimitations = GetAllLimitations();
			bool bSoftStop = false;
			bool bHardStop = false;
			LimitationForUpdatePK.DetermineLevels(sLimitations, ref bSoftStop, ref bHardStop);
			return bHardStop;
		}

		/// <summary>
		/// Makes this master's current ID its original ID and asks every top-level line to do the
		/// same.
		/// </summary>
		public void SetOriginalID()
		{
			OriginalLineItemMasterID = LineItemMasterID;
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.SetOriginalID();
			}
		}

		public void SetCustomLineItemControlVisibility(bool visible)
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.SetCustomLineItemControlVisibility(visible);
			}
		}

		public void SetChildLineItemVisible(bool visible)
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.SetChildLineItemVisible(visible);
			}
		}

		public bool IsHighestVisibleLineNumber(int number, bool checkVisible)
		{
			bool bIsHighest = false;
			int highestNumber = 0;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.ChildLineItemVisible == VisibleFlag.True || !checkVisible)
				{
					if (oLI.Number > highestNumber)
					{
						highestNumber = oLI.Number;
					}
				}
			}
			if (number == highestNumber)
			{
				bIsHighest = true;
			}
			return bIsHighest;
		}

		/// <summary>
		/// Counts top-level lines whose child-line visibility flag is True.
		/// </summary>
		public int ChildLineVisibleCount
		{
			get
			{
				int count = 0;
				foreach (clsLineItem oLI in LineItems)
				{
					if (oLI.ChildLineItemVisible == VisibleFlag.True)
					{
						count++;
					}
				}
				return count;
			}
		}

		/// <summary>
		/// Counts top-level lines that report being generated from product knowledge.
		/// </summary>
		public int IsPKGeneratedLineCount
		{
			get
			{
				int count = 0;
				foreach (clsLineItem oLI in LineItems)
				{
					if (oLI.IsPKGenerated)
					{
						count++;
					}
				}
				return count;
			}
		}

		public clsLineItem GetLineItem(Guid lineItemID)
		{
			return GetLineItem(lineItemID, false);
		}

		/// <summary>
		/// Depth-first search. Each top-level line is checked by ID, then by original ID when
		/// asked, then its own subtree, before moving to the next sibling. The first match wins,
		/// and null comes back when nothing matches.
		/// </summary>
		public clsLineItem GetLineItem(Guid lineItemID, bool CheckOriginalID)
		{
			clsLineItem oFound = null;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.LineItemID == lineItemID)
				{
					oFound = oLI;
					break;
				}
				if (CheckOriginalID && oLI.OriginalLineItemID == lineItemID)
				{
					oFound = oLI;
					break;
				}
				// look in the child lines
				oFound = oLI.GetLineItem(lineItemID, CheckOriginalID);
				if (oFound != null)
				{
					break;
				}
			}
			return oFound;
		}

		/// <summary>
		/// True as soon as any top-level line is a special-order unit.
		/// </summary>
		public bool HasSpecialOrderUnit()
		{
			bool bHasSpecialOrder = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.SpecialOrderUnit)
				{
					bHasSpecialOrder = true;
					break;
				}
			}
			return bHasSpecialOrder;
		}

		/// <summary>
		/// True when some top-level special-order unit has no special pricing set yet.
		/// </summary>
		public bool HasSpecialOrderLinesWithNoSetPrices()
		{
			bool bNoSetPrices = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.SpecialOrderUnit && !oLI.SpecialUnitPricingSet)
				{
					bNoSetPrices = true;
					break;
				}
			}
			return bNoSetPrices;
		}

		/// <summary>
		/// Counts only top-level lines through the backing list; child lines are not counted.
		/// GetSerial uses this count to pick the hashing branch for the configuration.
		/// </summary>
		public int ConfiguratorTypeCount(ConfiguratorTypes type)
		{
			int count = 0;
			foreach (clsLineItem oLI in LineItemList)
			{
				if (oLI.ConfiguratorType == type)
				{
					count++;
				}
			}
			return count;
		}

		/// <summary>
		/// Returns the configurator ID of the first top-level line of the given type, or Guid.Empty
		/// when there is none.
		/// </summary>
		public Guid GetConfiguratorID(ConfiguratorTypes type)
		{
			Guid gID = Guid.Empty;
			foreach (clsLineItem oLI in LineItemList)
			{
				if (oLI.ConfiguratorType == type)
				{
					gID = oLI.ConfiguratorID;
					break;
				}
			}
			return gID;
		}

		/// <summary>
		/// Hashes the master's serialized XML in three parts. Every "linenumber" Value (master and
		/// each line) is blanked and the numbers are concatenated and hashed. The number-free
		/// document is hashed. Then the numbers are restored, both hashes are written into their
		/// elements, and the full document is hashed into HashCode. It depends on GetSerial always
		/// writing the linenumber, lineitems and both hash elements.
		/// </summary>
		public void GenerateStandardHashCodes(string sXML, QuoteHashCodeTypeVersion HashCodeTypeVersion)
		{
			XmlDocument xmlDocument = new XmlDocument();
			xmlDocument.LoadXml(sXML);
			XmlNode rootNode = xmlDocument.DocumentElement;
			StringBuilder sbLineNumbers = new StringBuilder();
			// Expects the "lineitems" element with one child per line, each carrying its own
			// "linenumber" element; GetSerial writes that element even when lines are not saved.
			XmlNodeList lineItemNodes = rootNode.SelectSingleNode("lineitems").ChildNodes;
			List<GenerateHashCodeRemovedAttribute> removedAttributes = new List<GenerateHashCodeRemovedAttribute>(lineItemNodes.Count + 1);
			string sMasterNumber, sLineNumber;

			// take the line numbers out of the xml so they are hashed separately
			XmlAttribute numberAttribute = rootNode.SelectSingleNode("linenumber").Attributes[0];
			sMasterNumber = numberAttribute.Value;
			sbLineNumbers.Append(sMasterNumber);
			removedAttributes.Add(new GenerateHashCodeRemovedAttribute(numberAttribute, sMasterNumber));
			// The master's number is blanked too, so moving the whole master to another number
			// leaves HashCodeNoLineNumbers unchanged.
			numberAttribute.Value = string.Empty;
			foreach (XmlNode lineItemNode in lineItemNodes)
			{
				numberAttribute = lineItemNode.SelectSingleNode("linenumber").Attributes[0];
				sLineNumber = numberAttribute.Value;
				sbLineNumbers.Append(sLineNumber);
				removedAttributes.Add(new GenerateHashCodeRemovedAttribute(numberAttribute, sLineNumber));
				numberAttribute.Value = string.Empty;
			}

			sHashCodeLineItemNumbers = Hash.CalculateQuoteHashAsText(sbLineNumbers.ToString(), QuoteHashCodeType.LineItemMasterHashes, HashCodeTypeVersion);
			// The document hashed here has every line number emptied, so it changes only when
			// content other than numbering changes.
			sHashCodeNoLineNumbers = Hash.CalculateQuoteHashAsText(xmlDocument.OuterXml, QuoteHashCodeType.LineItemMasterHashes, HashCodeTypeVersion);

			// put the line numbers back
			foreach (GenerateHashCodeRemovedAttribute removedAttribute in removedAttributes)
			{
				// Puts the numbers back before the final hash so the full hash covers the real
				// numbering.
				removedAttribute.RestoreAttributeValue();
			}
			// The two partial hashes are written into the document before the final hash, so
			// HashCode also covers them.
			rootNode.SelectSingleNode("hashcodenolineitemnumbers").InnerText = sHashCodeNoLineNumbers;
			rootNode.SelectSingleNode("hashcodelineitemnumbers").InnerText = sHashCodeLineItemNumbers;
			// Final hash over the complete document, numbers and partial hashes included.
			sHashCode = Hash.CalculateQuoteHashAsText(xmlDocument.OuterXml, QuoteHashCodeType.LineItemMasterHashes, HashCodeTypeVersion);
		}

		/// <summary>
		/// True when a non-service-order top-level line has an overridden price. With
		/// SkipLinesWithLockedPrice set, lines whose manufacturer pricing is locked do not count.
		/// </summary>
		public bool HasOverRiddenPrice(bool SkipLinesWithLockedPrice)
		{
			bool bOverridden = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.ConfiguratorType != ConfiguratorTypes.ServiceOrder && oLI.HasOverRiddenPrice()
					&& (!SkipLinesWithLockedPrice || !oLI.ManufacturerPricingLocked))
				{
					bOverridden = true;
					break;
				}
			}
			return bOverridden;
		}

		/// <summary>
		/// True as soon as any top-level line has manufacturer pricing locked.
		/// </summary>
		public bool HasManufacturerPriceLock()
		{
			bool bLocked = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.ManufacturerPricingLocked)
				{
					bLocked = true;
					break;
				}
			}
			return bLocked;
		}

		/// <summary>
		/// True as soon as any top-level line reports a dealer price override.
		/// </summary>
		public bool HasDealerPriceOverride()
		{
			bool bOverride = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.HasDealerPriceOverride())
				{
					bOverride = true;
					break;
				}
			}
			return bOverride;
		}

		/// <summary>
		/// True as soon as any top-level line reports a customer price override.
		/// </summary>
		public bool HasCustomerPriceOverride()
		{
			bool bOverride = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.HasCustomerPriceOverride())
				{
					bOverride = true;
					break;
				}
			}
			return bOverride;
		}

		/// <summary>
		/// True as soon as any top-level line reports custom discounts or modifications.
		/// </summary>
		public bool HasCustomDiscountsOrMods()
		{
			bool bHasCustom = false;
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.HasCustomDiscountsOrMods())
				{
					bHasCustom = true;
					break;
				}
			}
			return bHasCustom;
		}

		/// <summary>
		/// Loads without the canceled-line option; see the two-argument form.
		/// </summary>
		public void EnsureUnitConfigurationLoaded(bool FixUnitConfigIfAppropriate)
		{
			EnsureUnitConfigurationLoaded(FixUnitConfigIfAppropriate, false);
		}

		/// <summary>
		/// Fetches the configuration through the static hook only when it is not yet loaded and a
		/// hook is registered. Then, if bytes are present and fixing is requested, it repairs them
		/// once.
		/// </summary>
		public void EnsureUnitConfigurationLoaded(bool FixUnitConfigIfAppropriate, bool LoadForCanceledLines)
		{
			if (!IsUnitConfigurationLoaded && UnitConfigurationDataAccess != null)
			{
				bool bNeedFix;
				byte[] btLoaded = UnitConfigurationDataAccess.UnitConfigurationNative(this, FixUnitConfigIfAppropriate, out bNeedFix, LoadForCanceledLines);
				// A null or empty result leaves IsUnitConfigurationLoaded false, so the next
				// access asks the hook again. Assigning through UnitConfigurationNative marks the
				// data as loaded.
				if (btLoaded != null && btLoaded.Length != 0)
				{
					UnitConfigurationNative = btLoaded;
					NeedFixUnitConfig = bNeedFix;
				}
			}
			// Fixing runs only on loaded data. Bytes that are assigned directly or deserialized
			// count as loaded too, so they are fixed here on first access.
			if (IsUnitConfigurationLoaded && FixUnitConfigIfAppropriate)
			{
				EnsureUnitConfigurationFixed();
			}
		}

		/// <summary>
		/// Repairs the configuration at most once per NeedFixUnitConfig flag. The bytes are
		/// decompressed, passed to UnitConfigHash.FixUnitConfig, and stored back only if that
		/// reports a change. Any messages become the line-item control error.
		/// </summary>
		public void EnsureUnitConfigurationFixed()
		{
			if (NeedFixUnitConfig)
			{
				// With no bytes there is nothing to repair, but the flag is still cleared below.
				if (btUnitConfiguration != null && btUnitConfiguration.Length != 0)
				{
					string sEMessages = string.Empty;
					bool bConfigurationWasChanged;
					// Reads the field directly rather than the property, so fixing cannot start
					// another load and fix.
					string sFixedConfiguration = UnitConfigHash.FixUnitConfig(this, Zip.UnZipData(btUnitConfiguration), ref sEMessages, out bConfigurationWasChanged, clsQuotation.EnablePOFunctionality);
					if (!string.IsNullOrEmpty(sEMessages))
					{
						LineItemControlErrorMessage = sEMessages;
					}
					if (bConfigurationWasChanged && !string.IsNullOrEmpty(sFixedConfiguration))
					{
						UnitConfiguration = sFixedConfiguration;
					}
				}
				// Cleared whatever the outcome, so a configuration that fails to fix is not
				// retried on every access.
				NeedFixUnitConfig = false;
			}
		}

		/// <summary>
		/// Forces a repair pass after IDs were reassigned, first on the main configuration and then
		/// on the TouchQuote assessment configuration, which is fixed unconditionally whenever one
		/// exists.
		/// </summary>
		public void FixUnitConfigAfterAssignNewIDs()
		{
			NeedFixUnitConfig = true;
			EnsureUnitConfigurationFixed();
			// The assessment configuration is handled through TouchQuote's own uncompressed
			// accessors rather than this master's bytes.
			if (TouchQuote.HasAssessmentUnitConfiguration())
			{
				string sEMessages = string.Empty;
				bool bConfigurationWasChanged;
				string sFixedConfiguration = UnitConfigHash.FixUnitConfig(this, TouchQuote.GetUncompressedAssessmentUnitConfiguration(), ref sEMessages, out bConfigurationWasChanged, clsQuotation.EnablePOFunctionality);
				if (!string.IsNullOrEmpty(sEMessages))
				{
					LineItemControlErrorMessage = sEMessages;
				}
				if (bConfigurationWasChanged && !string.IsNullOrEmpty(sFixedConfiguration))
				{
					TouchQuote.SetUncompressedAssessmentUnitConfiguration(sFixedConfiguration);
				}
			}
		}

		[DealerXMLExport(true, false, false, "Token")]
		public string Token
		{
			get
			{
				return m_sToken;
			}
			set
			{
				m_sToken = value;
			}
		}

        [DealerXMLExport(true, false, false, "NeedsExtraServerProcessing")]
        public bool NeedsExtraServerProcessing
        {
            get
            {
                return m_bNeedsExtraServerProcessing;
            }
            set
            {
                m_bNeedsExtraServerProcessing = value;
            }
        }

        [DealerXMLExport(false)]
        public UseablePermissions UseablePermission
        {
            get
            {
                return m_eUseablePermission;
            }
            set
            {
                m_eUseablePermission = value;
            }
        }

        /// <summary>
        /// Byte array of bitmap
        /// </summary>
        [DealerXMLExport(false, false, true, "Image")]
        public byte[] Image
        {
            // Encodes a clone of the bitmap as PNG and returns the memory stream's buffer; null
            // when no drawing is set. The binary writer stores this value, and
            // LoadBinarySerialization assigns it back through the setter.
            get
            {
                if (imDrawing != null)
                {
                    Bitmap bmp = (Bitmap)imDrawing.Clone();
                    MemoryStream myMemoryStream = new MemoryStream();
                    bmp.Save(myMemoryStream, ImageFormat.Png);
                    bmp.Dispose();
                    return myMemoryStream.GetBuffer();
                }
                return null;
            }
            // Null disposes and clears the drawing. Other bytes are decoded into a new Bitmap over
            // a memory stream, and the previous bitmap is disposed first.
            set
            {
                if (value == null)
                {
                    if (imDrawing != null)
                    {
                        imDrawing.Dispose();
                    }
                    imDrawing = null;
                }
                else
                {
                    // turn value of image into a memory stream and then into an image
                    MemoryStream ms = new MemoryStream();
                    ms.Write(value, 0, value.Length);
                    ms.Position = 0;
                    if (imDrawing != null)
                    {
                        imDrawing.Dispose();
                    }
                    imDrawing = new Bitmap(ms);
                }
            }
        }

		public LineItemDrawingList AdditionalDrawings
		{
			get
			{
				return m_lDrawings;
			}
			set
			{
				m_lDrawings = value;
			}
		}

		[DealerXMLExport(false)]
		public bool UnitConfigurationSerialize
		{
			get
			{
				return m_bUnitConfigurationSerialize;
			}
			set
			{
				m_bUnitConfigurationSerialize = value;
			}
		}

		[DealerXMLExport(false)]
		public bool UnitDrawingSerialize
		{
			get
			{
				return m_bUnitDrawingSerialize;
			}
			set
			{
				m_bUnitDrawingSerialize = value;
			}
		}

		[DealerXMLExport(true, false, true, "descriptionxml")]
		public string DescriptionXML
		{
			get
			{
				return m_sDescriptionXML;
			}
			set
			{
				m_sDescriptionXML = value;
			}
		}

		[DealerXMLExport(true, false, true, "FromQuoteTemplate")]
		public bool isFromQuoteTemplate
		{
			get
			{
				return m_isFromQuoteTemplate;
			}
			set
			{
				m_isFromQuoteTemplate = value;
			}
		}

        // for UK default business unit
        public static bool UseAlternativeItemID
        {
            // Reads the shared static flag; it affects every master at once.
            get
            {
                return m_bUseAlternativeItemID;
            }
            // Setting also updates clsLineItem's flag, so masters and lines switch between item
            // IDs and line numbers together.
            set
            {
                m_bUseAlternativeItemID = value;
                clsLineItem.UseAlternativeItemID = value;
            }
        }

        public static IUnitConfigurationDataAccess UnitConfigurationDataAccess
        {
            get
            {
                return m_UnitConfigurationDataAccess;
            }
            // Null always clears the hook under the lock. A non-null value is stored only while no
            // hook is set, with a second check inside the lock, so the first registration wins and
            // later non-null values are ignored until the hook is cleared.
            set
            {
                if (value == null)
                {
                    lock (UnitConfigurationDataAccessLocker)
                    {
                        m_UnitConfigurationDataAccess = value;
                    }
                }
                else if (m_UnitConfigurationDataAccess == null)
                {
                    lock (UnitConfigurationDataAccessLocker)
                    {
                        if (m_UnitConfigurationDataAccess == null)
                        {
                            m_UnitConfigurationDataAccess = value;
                        }
                    }
                }
            }
        }

        [DealerXMLExport(true, false, true, "Line Number")]
        public int Number
        {
            get
            {
                return iNumber;
            }
            set
            {
                iNumber = value;
            }
        }

        public bool NumberLocked
        {
            get
            {
                return m_bNumberLocked;
            }
            set
            {
                m_bNumberLocked = value;
            }
        }

        public string MyFavoriteName { get; set; }

        /// <summary>
        /// Returns ItemID when the static alternative-ID switch is on, else the line number.
        /// </summary>
        public int NumberForDisplay
        {
            get
            {
                if (UseAlternativeItemID)
                {
                    return m_iItemID;
                }
                else
                {
                    return iNumber;
                }
            }
        }

        [DealerXMLExport(true, true, false, "ItemID")]
        public int ItemID
        {
            get
            {
                return m_iItemID;
            }
            set
            {
                m_iItemID = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public int OrigNumber
        {
            get
            {
                return iOrigNumber;
            }
            set
            {
                iOrigNumber = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public int SaveToServerOrigNumber
        {
            get
            {
                return iSaveToServerOrigNumber;
            }
            set
            {
                iSaveToServerOrigNumber = value;
            }
        }

        /// <summary>
        /// True if this line item is from WDBackendSystem
        /// </summary>
        public bool SentToBackendSystem
        {
            get
            {
                // Looks only at the first line. An empty master reports false.
                return (LineItems.Count > 0 && ((clsLineItem)LineItems[0]).SentToBackendSystem);
            }
        }

        // Do not delete the DealerXMLExport because this will be needed in DealerPortal.

        [DealerXMLExport(true, false, true, "Description")]
        public string Description
        {
            get
            {
                return sDescription;
            }
            set
            {
                sDescription = value;
            }
        }

        [DealerXMLExport(true, false, true, "Lead-Time")]
        public int LeadTime
        {
            get
            {
                return iLeadTime;
            }
            set
            {
                iLeadTime = value;
            }
        }

        [DealerXMLExport(true, false, true, "Purchasing Lead-Time")]
        public int PurchasingLeadTime
        {
            get
            {
                return iPurchasingLeadTime;
            }
            set
            {
                iPurchasingLeadTime = value;
            }
        }

        /// <summary>
        /// Largest LeadTimeWithChildren among top-level lines, starting from the not-calculated
        /// marker, so that marker is returned when no line reports anything larger. foreach over
        /// this uses GetEnumerator, which walks LineItemList.
        /// </summary>
        [DealerXMLExport(false)]
        public int LeadTimeDisplay
        {
            get
            {
                int maxSeen = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
                foreach (clsLineItem c in this)
                {
                    int cValue = c.LeadTimeWithChildren;
                    if (cValue > maxSeen)
                    {
                        maxSeen = cValue;
                    }
                }
                return maxSeen;
            }
        }

		[DealerXMLExport(false, false, true, "")]
		public string HashCodeNoLineNumbers
		{
			get
			{
				return sHashCodeNoLineNumbers;
			}
			set
			{
				sHashCodeNoLineNumbers = value;
			}
		}

        [DealerXMLExport(false, false, true, "")]
        public string HashCodeLineItemNumbers
        {
            get
            {
                return sHashCodeLineItemNumbers;
            }
            set
            {
                sHashCodeLineItemNumbers = value;
            }
        }

        [DealerXMLExport(true, false, true, "Quantity")]
        public float Quantity
        {
            get
            {
                return fQuantity;
            }
            set
            {
                fQuantity = value;
            }
        }
        /// <summary>
        /// This should be a total of all extended quote price of all line items
        /// In Paradigm DT this was calculated and not a stored value
        /// </summary>
        [DealerXMLExport(true, false, true, "List Price")]
        public double Price
        {
            get
            {
                return dPrice;
            }
            set
            {
                dPrice = value;
            }
        }

        [DealerXMLExport(true, false, true, "Comment")]
        public string Room
        {
            get
            {
                return sRoom;
            }
            set
            {
                sRoom = value;
            }
        }

        public QuoteVerificationStatuses QuoteVerificationStatus
        {
            get
            {
                return m_eQuoteVerificationStatus;
            }
            set
            {
                m_eQuoteVerificationStatus = value;
            }
        }

        public Guid QuoteVerificationCompletedUserID
        {
            get
            {
                return m_gQuoteVerificationCompletedUserID;
            }
            set
            {
                m_gQuoteVerificationCompletedUserID = value;
            }
        }

        public Guid QuoteVerificationStatusModifiedUserID
        {
            get
            {
                return m_gQuoteVerificationStatusModifiedUserID;
            }
            set
            {
                m_gQuoteVerificationStatusModifiedUserID = value;
            }
        }

        /// <summary>
        /// A dealer vendor line needs a vendor object with a positive vendor ID and a non-empty
        /// quote ID; any one missing makes it false.
        /// </summary>
        public bool IsDealerVendorLine
        {
            get
            {
                bool bDealerLine = false;
                if (m_oDealerVendor != null &&
                     m_oDealerVendor.VendorID > 0 &&
                     m_oDealerVendor.QuoteID != Guid.Empty)
                {
                    bDealerLine = true;
                }
                return bDealerLine;
            }
        }

        [DealerXMLExport(true, false, true, "Source Line Item Master")]
        public Guid SourceLineItemMaster
        {
            get
            {
                return m_gSourceLineItemMaster;
            }
            set
            {
                m_gSourceLineItemMaster = value;
            }
        }

        [DealerXMLExport(false, false, true, "ContractAdjustment")]
        public bool ContractAdjustment
        {
            get
            {
                return m_bContractAdjustment;
            }
            set
            {
                m_bContractAdjustment = value;
            }
        }

        [DealerXMLExport(false, false, true, "Return")]
        public ReturnLIMTypes ReturnLIM
        {
            get
            {
                return m_oReturnLIM;
            }
            set
            {
                m_oReturnLIM = value;
            }
        }

        [DealerXMLExport(false, false, true, "PK Version Number")]
        public int PKVersionNumber
        {
            get
            {
                return m_iPKVersionNumber;
            }
            set
            {
                m_iPKVersionNumber = value;
            }
        }

        [DealerXMLExport(false, false, true, "BrandID")]
        public int BrandID
        {
            get
            {
                return m_iBrandID;
            }
            set
            {
                m_iBrandID = value;
            }
        }

        /// <summary>
        /// Checks to see if BrandID is different from 0. If so, this is a branded line item
        /// </summary>
        public bool Branded
        {
            // Decided by the first line's configurator type. Window-and-door lines are always
            // branded, part lines only when BrandID is not 0, and any other type or an empty
            // master is not branded.
            get
            {
                if (LineItems.Count > 0)
                {
                    switch (((clsLineItem)LineItems[0]).ConfiguratorType)
                    {
                        case ConfiguratorTypes.WindowAndDoor:
                            return true;
                        case ConfiguratorTypes.Part:
                            return (BrandID != 0);
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Yields zero, one or two brand IDs. The master's own brand is yielded unless the master
        /// holds only an assessment with no configurator, and the assessment brand is yielded
        /// whenever TouchQuote holds an assessment configuration.
        /// </summary>
        internal IEnumerable<int> GetBrandIDs()
        {
            if (!this.HasAssessmentWithoutConfiguration())
            {
                yield return this.BrandID;
            }
            if (this.TouchQuote.HasAssessmentUnitConfiguration())
            {
                yield return this.TouchQuote.AssessmentBrandID;
            }
        }

        [DealerXMLExport(false, false, true, "Do Not Order Flag")]
        public bool ExcludeFromPostOrderIntegrations
        {
            get
            {
                return m_bExcludeFromPostOrderIntegrations;
            }
            set
            {
                m_bExcludeFromPostOrderIntegrations = value;
            }
        }


        [DealerXMLExport(false, false, true, "Deleted")]
        public bool Deleted
        {
            get
            {
                return m_bDeleted;
            }
            set
            {
                m_bDeleted = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public bool GenerateBOM
        {
            get
            {
                return bGenerateBOM;
            }
            set
            {
                bGenerateBOM = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public clsNameValueList ReportValues
        {
            get
            {
                return m_alReportValues;
            }
            set
            {
                m_alReportValues = value;
            }
        }

        public bool IsDealerQuoteLine
        {
            get
            {
                return m_bIsDealerQuoteLine;
            }
            set
            {
                m_bIsDealerQuoteLine = value;
            }
        }

        public bool SelectedEstimateLine
        {
            get
            {
                return m_bSelectedEstimateLine;
            }
            set
            {
                m_bSelectedEstimateLine = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public string HashCode
        {
            get
            {
                return sHashCode;
            }
            set
            {
                sHashCode = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public string CustomHashCode
        {
            get
            {
                return m_sCustomHashCode;
            }
            set
            {
                m_sCustomHashCode = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public string CustomIntegrationHashCode
        {
            get
            {
                return m_sCustomIntegrationHashCode;
            }
            set
            {
                m_sCustomIntegrationHashCode = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public string OriginalHashCode
        {
            get
            {
                return m_sOriginalHashCode;
            }
            set
            {
                m_sOriginalHashCode = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public bool CallConfiguratorOnQtyChange
        {
            get
            {
                return bCallConfiguratorOnQtyChange;
            }
            set
            {
                bCallConfiguratorOnQtyChange = value;
            }
        }

        /// <summary>
        /// This indicates if the maximum qty value on this line item is enabled
        /// It's useful for the dealers to know if they can change the qty on the quote line
        /// </summary>
        public bool MaximumQtyEnabled
        {
            get
            {
                foreach (clsLineItem oLI in this.LineItems)
                {
                    if (oLI.MaximumQtyEnabled)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        public DealerVendorBase DealerVendor
        {
            get
            {
                return m_oDealerVendor;
            }
            set
            {
                m_oDealerVendor = value;
            }
        }

        public int GrillePrefsUsed
        {
            get
            {
                return m_iGrillePrefsUsed;
            }
            set
            {
                m_iGrillePrefsUsed = value;
            }
        }

        public int WindowPrefsUsed
        {
            get
            {
                return m_iWindowPrefsUsed;
            }
            set
            {
                m_iWindowPrefsUsed = value;
            }
        }

        public int WrapPrefsUsed
        {
            get
            {
                return m_iWrapPrefsUsed;
            }
            set
            {
                m_iWrapPrefsUsed = value;
            }
        }

        public bool VendorIndependentPricing
        {
            get
            {
                return m_bVendorIndependentPricing;
            }
            set
            {
                m_bVendorIndependentPricing = value;
            }
        }

        /// <summary>
        /// Recomputes vendor-independent pricing for dealer vendor lines from the allowed-changes
        /// setting and returns whether the value changed. Non-dealer lines keep their current value
        /// and return false.
        /// </summary>
        public bool SetVendorIndependentPricing(AllowVendorIndependentPricingChanges changesAllowed)
        {
            bool oldVIPValue = VendorIndependentPricing;
            if (IsDealerVendorLine)
            {
                switch (changesAllowed)
                {
                    case AllowVendorIndependentPricingChanges.Never:
                        {
                            VendorIndependentPricing = false;
                            break;
                        }
                    case AllowVendorIndependentPricingChanges.OrderedVendorQuotesOnly:
                        {
                            QuoteStatus vStatus = DealerVendor.VendorQuoteStatus;
                            // Under the ordered-only setting, these five vendor quote statuses
                            // turn the flag on; every other status turns it off.
                            if (vStatus == QuoteStatus.NotSent ||
                                vStatus == QuoteStatus.Sent ||
                                vStatus == QuoteStatus.Ordered ||
                                vStatus == QuoteStatus.InvoicepartialProcessed ||
                                vStatus == QuoteStatus.PendingVerification)
                            {
                                VendorIndependentPricing = true;
                            }
                            else
                            {
                                VendorIndependentPricing = false;
                            }
                            break;
                        }
                    case AllowVendorIndependentPricingChanges.Always:
                        {
                            VendorIndependentPricing = true;
                            break;
                        }
                }
            }
            // Compares with the value before the switch, so setting the same value again returns
            // false.
            return (oldVIPValue != VendorIndependentPricing);
        }// set vendor independent pricing

        /// <summary>
        /// Flattens the applied promotions of every line and all of its descendants, in depth-first
        /// order.
        /// </summary>
        public AppliedPromotionList GetAllAppliedPromotions()
        {
            AppliedPromotionList appliedPromos = new AppliedPromotionList();
            foreach (clsLineItem lineItem in LineItems)
            {
                appliedPromos.AddRange(GetAllAppliedPromotions(lineItem));
            }
            return appliedPromos;
        }

        /// <summary>
        /// Adds the line's own promotions before those of its children, recursively.
        /// </summary>
        private static AppliedPromotionList GetAllAppliedPromotions(clsLineItem lineItem)
        {
            AppliedPromotionList a = new AppliedPromotionList();
            a.AddRange(lineItem.AppliedPromotions);
            foreach (clsLineItem oLiChild in lineItem.LineItems)
            {
                a.AddRange(GetAllAppliedPromotions(oLiChild));
            }
            return a;
        }

        /// <summary>
        /// Builds a debug listing of every line in the tree with number, level, unit type and ID.
        /// Because a stack is used, siblings come out in reverse order: the last top-level line is
        /// printed first.
        /// </summary>
        public string BuildLineItemNumberAndIDsDebugString()
        {
            StringBuilder sb = new StringBuilder("Line Numbers and IDs for item master " + this.LineItemMasterID + ": " + Environment.NewLine);
            Stack<clsLineItem> lineItemsToProcess = new Stack<clsLineItem>();
            if (this.LineItems.Count > 0)
            {
                foreach (clsLineItem lineItem in this.LineItems)
                {
                    lineItemsToProcess.Push(lineItem);
                }
            }
            while (lineItemsToProcess.Count > 0)
            {
                clsLineItem lineItemInError = lineItemsToProcess.Pop();
                sb.AppendLine("Number: " + lineItemInError.Number.ToString() + ", Level: " + lineItemInError.LineLevel.ToString() + ", Unit type: " + lineItemInError.UnitType + ", ID: " + lineItemInError.LineItemID.ToString());
                foreach (clsLineItem childLineItem in lineItemInError.LineItems)
                {
                    lineItemsToProcess.Push(childLineItem);
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Returns true at the first tiered customer promotion found on a top-level line; child
        /// lines are not searched.
        /// </summary>
        public bool DoesTieredPricingExist()
        {
            bool foundTieredPromotion = false;
            foreach (clsLineItem lineItem in this.LineItems)
            {
                foreach (AppliedCustomerPromotion promotion in lineItem.AppliedCustomerPromotions)
                {
                    if (promotion.IsTieredPromotion)
                    {
                        return true;
                    }
                }
            }
            return foundTieredPromotion;
        }

        /// <summary>
        /// Lines with quantity 0 are collected and removed after the loop, because an ArrayList
        /// cannot be changed while foreach is walking it. Every other line has its quantity made
        /// positive.
        /// </summary>
        public void RemoveZeroQuantityLineItems()
        {
            List<clsLineItem> lineItemsToRemove = new List<clsLineItem>();
            foreach (clsLineItem lineItem in this.LineItems)
            {
                if (lineItem.Quantity == 0)
                {
                    lineItemsToRemove.Add(lineItem);
                }
                else
                {
                    lineItem.SetQuantityPositive(true, true);
                }

            }
            foreach (clsLineItem lineItem in lineItemsToRemove)
            {
                LineItems.Remove(lineItem);
            }
        }

        /// <summary>
        /// Delegates to each top-level line.
        /// </summary>
        public void ClearSpecialOrderBom()
        {
            foreach (clsLineItem lineItem in this.LineItems)
            {
                lineItem.ClearSpecialOrderBom();
            }
        }

        /// <summary>
        /// True as soon as any top-level line has a special-order BOM.
        /// </summary>
        public bool HasSpecialOrderBom
        {
            get
            {
                foreach (clsLineItem item in this.LineItems)
                {
                    if (item.HasSpecialOrderBom) { return true; }
                }
                return false;
            }
        }
        /// <summary>
        /// True as soon as any top-level line has special-order approval.
        /// </summary>
        public bool SpecialOrderApproval
        {
            get
            {
                foreach (clsLineItem item in this.LineItems)
                {
                    if (item.SpecialOrderApproval) { return true; }
                }
                return false;
            }
        }

        public InitialConfigurationMethods InitialConfigurationMethod
        {
            get
            {
                return M_eInitialConfigurationMethod;
            }
            set
            {
                M_eInitialConfigurationMethod = value;
            }
        }

        public LineItemMasterHashCodes LineItemMasterHashCode
        {
            get
            {
                return m_oLineItemMasterHashCode;
            }
            set
            {
                m_oLineItemMasterHashCode = value;
            }
        }

        public LineItemMasterList LineItemMasters
		{
			get
			{
				return m_oLineItemMasters;
			}
			set
			{
				m_oLineItemMasters = value;
			}
		}

		public PerformUpdatePKSkipReason LastPKUpdateSkipStatus { get; set; }

        /// <summary>
        /// Unlike AllLinesCanceledOrDeleted, deleted lines still count as active here. An empty
        /// master returns true.
        /// </summary>
        public bool AllLinesCanceled
        {
            get
            {
                bool AllCanceled = true;
                // Loop through each lineitem while the AllCanceled flag is true
                foreach (clsLineItem oLI in LineItems)
                {
                    if (oLI.Canceled == CanceledStatus.False)
                    {
                        AllCanceled = false;
                        break;
                    }
                }
                return AllCanceled;
            }
        }

        /// <summary>
        /// Same check as AllLinesCanceled, but on each line's vendor-independent canceled status.
        /// </summary>
        public bool AllLinesVendorIndependentCanceled
        {
            get
            {
                bool AllCanceled = true;
                // Loop through each lineitem while the AllCanceled flag is true
                foreach (clsLineItem oLI in LineItems)
                {
                    // then check to see if this is canceled
                    if (oLI.VendorIndependentCanceled == CanceledStatus.False)
                    {
                        AllCanceled = false;
                        break;
                    }
                }
                return AllCanceled;
            }
        }

        /// <summary>
        /// True as soon as any top-level line's production status is InProduction.
        /// </summary>
        public bool HasLineInProduction
        {
            get
            {
                bool bInOrder = false;
                foreach (clsLineItem oLI in LineItems)
                {
                    if (oLI.productionStatus == ProductionStatus.InProduction)
                    {
                        bInOrder = true;
                        break;
                    }
                }
                return bInOrder;
            }
        }

        /// <summary>
        /// Master-level text wins first. Otherwise the result is whatever the first top-level line
        /// reporting messages returns, or false when none does.
        /// </summary>
        public bool HasLineItemControlMessages
        {
            get
            {
                // this is master level check (there are two places... one here and one in the messages)
                if (this.LineItemControlErrorMessage != null && this.LineItemControlErrorMessage.Length > 0)
                {
                    return true;
                }
                else
                {
                    // check line items
                    bool test = false;
                    foreach (clsLineItem oLI in LineItems)
                    {
                        test = oLI.HasLineItemControlMessages;
                        if (test)
                        {
                            break;
                        }
                    }
                    return test;
                }
            }
        }

        /// <summary>
        /// Delegates to every top-level line with the same arguments.
        /// </summary>
        public void SetManufacturingPriceLocked(bool locked, bool LockAll)
        {
            foreach (clsLineItem oLI in LineItems)
            {
                oLI.SetManufacturingPriceLocked(locked, LockAll);
            }
        }

        /// <summary>
        /// Add a line item to the list
        /// </summary>
        /// <param name="cLI"></param>
        public void AddLineItem(clsLineItem cLI)
        {
            // Appends at the end; nothing else is done and nothing is checked.
            LineItemList.Add(cLI);
        }

        public LineItemSourceType LineItemSourceType { get; set; }

        public bool ReorderFlag { get; set; }

        public LineItemMasterReorderDetails ReorderDetails { get; set; }

        /// <summary>
		/// Shortcut for LineItems[0], or null if none
		/// </summary>
		public clsLineItem FirstLineOrNull
        {
            // Reads LineItems once into a local and returns the first line or null.
            get
            {
                ArrayList items = LineItems;
                if (items.Count > 0)
                {
                    return (clsLineItem)items[0];
                }
                else
                {
                    return null;
                }
            }
        }

        public List<string> AssociatedProductGroups
        {
            get
            {
                return m_olAssociatedProductGroups;
            }
            set
            {
                m_olAssociatedProductGroups = value;
            }
        }

        public bool Rejected { get; set; }

        /// <summary>
        /// Guid of the configurator from the configurator server
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public Guid ConfiguratorID
        {
            get
            {
                return gConfiguratorID;
            }
            set
            {
                gConfiguratorID = value;
            }
        }

        /// <summary>
        /// Guid of the configurator from the configurator server for a version
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public Guid ConfiguratorVersion
        {
            get
            {
                return gConfiguratorVersion;
            }
            set
            {
                gConfiguratorVersion = value;
            }
        }

        /// <summary>
        /// Unique internal identifier for this specific LineItemMaster
        /// </summary>
        [DealerXMLExport(true, false, true, "Line Item Master ID")]
        public Guid LineItemMasterID
        {
            get
            {
                return gLineItemMasterID;
            }
            set
            {
                gLineItemMasterID = value;
            }
        }

        /// <summary>
        /// Name of this LineItemMaster
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string LineItemMasterName
        {
            get
            {
                return sLineItemMasterName;
            }
            set
            {
                sLineItemMasterName = value;
            }
        }

        /// <summary>
        /// List of clsLineItems that are referenced by this clsLineItemMaster
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public ArrayList LineItems
        {
            get
            {
                return LineItemList;
            }
            set
            {
                LineItemList = value;
            }
        }
        /// <summary>
        /// Hash with result of NATIVE user config (This does NOT get updated after PK updates!!. 
        /// </summary>
        [DealerXMLExport(true, false, true, "Unit Configuration Hash Code")]
        public string UnitConfigurationHashCode
        {
            get
            {
                return m_sUnitConfigurationHashCode;
            }
            set
            {
                m_sUnitConfigurationHashCode = value;
            }
        }

        /// <summary>
        /// Check bit for user config hash
        /// </summary>
        [DealerXMLExport(true, false, true, "Unit Configuration Hash Code Check Digit")]
        public int UnitConfigurationHashCheckDigit
        {
            get
            {
                return m_iUnitConfigurationHashCheckDigit;
            }
            set
            {
                m_iUnitConfigurationHashCheckDigit = value;
            }
        }

        /// <summary>
        /// Hash code with result of OPTIONAL unit drawing (optional to calculate).
        /// </summary> 
        [DealerXMLExport(true, false, true, "Unit Drawing Hash Code")]
        public string UnitDrawingHashCode
        {
            get
            {
                return m_sUnitDrawingHashCode;
            }
            set
            {
                m_sUnitDrawingHashCode = value;
            }
        }

        /// <summary>
        /// Check bit for optional unit drawing.
        /// </summary>
        [DealerXMLExport(true, false, true, "Unit Drawing Hash Code Check Digit")]
        public int UnitDrawingHashCheckDigit
        {
            get
            {
                return m_iUnitDrawingHashCheckDigit;
            }
            set
            {
                m_iUnitDrawingHashCheckDigit = value;
            }
        }

        /// <summary>
        /// Returns the configuration as an XML document without the stored repair. If
        /// NeedFixUnitConfig is set, the repair is applied to this DOM only and the stored bytes
        /// stay unfixed. Returns null when there are no bytes.
        /// </summary>
        public XmlDocument GetUnitConfigurationDOM(bool forCopy)
        {
            // Loads through the non-fixing accessor so the stored bytes are not repaired as a side
            // effect of building this DOM.
            byte[] btzArray = this.UnitConfigurationNativeNotFixed;
            if (btzArray != null)
            {
                XmlDocument xmlUnitConfig = new XmlDocument();
                xmlUnitConfig.LoadXml(Zip.UnZipData(btzArray));

                // Here I need to see if this needs to be fixed
                // This is because the line item stuff was changed recently and this will
                //   correct any unit configurations that were pulled down from the server.
                // This will also convert a beta release VERSION 9.3 line item to 9.5
                if (NeedFixUnitConfig)
                {
                    string sEMessages = string.Empty;
                    bool bConfigurationWasChanged;
                    LineItemIDList lineList = UnitConfigHash.GetLinesFromMaster(this, clsQuotation.EnablePOFunctionality, forCopy);
					// When the normal lookup finds no lines and this is not a copy, the lookup is
					// retried in copy mode before fixing the document.
					if (lineList.Count == 0 && !forCopy)
					{
						// This was a bug fix from Beta to 9.5 where the beta version was written out 
						//   wrong (17/18 character instead of 36)
						lineList = UnitConfigHash.GetLinesFromMaster(this, clsQuotation.EnablePOFunctionality, true);
					}
					xmlUnitConfig = UnitConfigHash.FixUnitConfig(lineList, xmlUnitConfig, 
						ref sEMessages, out bConfigurationWasChanged);
                    if (!string.IsNullOrEmpty(sEMessages))
                    {
                        this.LineItemControlErrorMessage = sEMessages;
                    }
                }
                return xmlUnitConfig;
            }
            return null;
        }

        /// <summary>
        /// Copies another master's brand, configuration bytes, product-knowledge version,
        /// configurator IDs and culture into this master's TouchQuote assessment fields, creating
        /// the TouchQuote data if it is missing.
        /// </summary>
        public void CopyAssessmentFromLine(clsLineItemMaster CopyFromLine)
        {
            if (this.TouchQuote == null)
                this.TouchQuote = new TouchQuoteLineItemMasterData();
            this.TouchQuote.AssessmentBrandID = CopyFromLine.BrandID;
            // The bytes are read through UnitConfigurationNative, so the source may load and fix
            // its configuration first.
            this.TouchQuote.AssessmentUnitConfigurationNative = CopyFromLine.UnitConfigurationNative;
            this.TouchQuote.AssessmentProductKnowledgeVer = CopyFromLine.ProductKnowledgeVer;
            this.TouchQuote.AssessmentConfiguratorID = CopyFromLine.ConfiguratorID;
            this.TouchQuote.AssessmentConfiguratorVersion = CopyFromLine.ConfiguratorVersion;
            this.TouchQuote.AssessmentPKCultureID = CopyFromLine.PKCultureID;
        }

        /// <summary>
        /// Moves this master's own configuration into the TouchQuote assessment fields, then resets
        /// the master's brand, configuration, versions, configurator IDs and culture to constructor
        /// defaults. Afterwards HasAssessmentWithoutConfiguration is true whenever an assessment
        /// configuration exists.
        /// </summary>
        public void SetAsAssessmentLine()
        {
            if (this.TouchQuote == null)
                this.TouchQuote = new TouchQuoteLineItemMasterData();
            this.TouchQuote.AssessmentBrandID = this.BrandID;
            this.TouchQuote.AssessmentUnitConfigurationNative = this.btUnitConfiguration;
            this.TouchQuote.AssessmentProductKnowledgeVer = this.ProductKnowledgeVer;
            this.TouchQuote.AssessmentConfiguratorID = this.ConfiguratorID;
            this.TouchQuote.AssessmentConfiguratorVersion = this.ConfiguratorVersion;
            this.TouchQuote.AssessmentPKCultureID = this.PKCultureID;
            // A fresh master supplies the defaults, so these values stay in step with the
            // base-number constructor.
            clsLineItemMaster mostValues = new clsLineItemMaster();
            this.BrandID = mostValues.BrandID;
            this.btUnitConfiguration = null;
            this.IsUnitConfigurationLoaded = false;
            this.NeedFixUnitConfig = false;
            this.PKVersionNumber = mostValues.PKVersionNumber;
            this.ProductKnowledgeVer = mostValues.ProductKnowledgeVer;
            this.ConfiguratorID = mostValues.ConfiguratorID;
            this.ConfiguratorVersion = mostValues.ConfiguratorVersion;
            this.PKCultureID = mostValues.PKCultureID;
        }

        /// <summary>
        /// True when there is an assessment configuration but the master has no configurator of its
        /// own; the three ForUpdates methods below use this to choose their source.
        /// </summary>
        public bool HasAssessmentWithoutConfiguration()
        {
            return this.TouchQuote != null 
                && this.TouchQuote.HasAssessmentUnitConfiguration()
                && this.ConfiguratorID == Guid.Empty;
        }

        /// <summary>
        /// Uses the assessment's configurator ID for an assessment-only master, and the master's
        /// own otherwise.
        /// </summary>
        public Guid GetConfiguratorIDForUpdates()
        {
            return this.HasAssessmentWithoutConfiguration() ? 
				this.TouchQuote.AssessmentConfiguratorID : this.ConfiguratorID;
        }

        /// <summary>
        /// Same choice as GetConfiguratorIDForUpdates, applied to the configurator version.
        /// </summary>
        public Guid GetConfiguratorVersionForUpdates()
        {
            return this.HasAssessmentWithoutConfiguration() ? 
                this.TouchQuote.AssessmentConfiguratorVersion : this.ConfiguratorVersion;
        }

        /// <summary>
        /// Same choice again, applied to the brand ID.
        /// </summary>
        public int GetBrandIDForUpdates()
        {
            return this.HasAssessmentWithoutConfiguration() ? this.TouchQuote.AssessmentBrandID : this.BrandID;
        }

        /// <summary>
        /// Assessment-only masters count as buildable. A master whose stop type is None or SoftStop
        /// and that has no hard-stop limitations is buildable only when TouchQuote has assessment
        /// mismatches and its ProductId is below 1. Any other master keeps the initial true.
        /// </summary>
        public bool IsBuildableByTouchQuote()
        {
            bool buildableByTouchQuote = true;
            if (!this.HasAssessmentWithoutConfiguration())
            {
                if (this.StopType == StopTypeEnum.None || this.StopType == StopTypeEnum.SoftStop)
                {
                    if (!this.HasHardStopLimitations())
                    {
                        buildableByTouchQuote = this.TouchQuote != null && this.TouchQuote.HasAssessmentMismatches() && !(this.TouchQuote.ProductId >= 1);
                    }
                }
            }
            return buildableByTouchQuote;
        }

        [DealerXMLExport(true, true, true, "Unit Configuration XML")]
        public string UnitConfiguration
        {
            // Returns the decompressed configuration text, or an empty string when there are no
            // bytes. Reading it goes through UnitConfigurationNative and can trigger a load and
            // fix.
            get
            {
                string sReturned = "";
                byte[] btzArray = UnitConfigurationNative;
                if (btzArray != null)
                {
                    sReturned = Zip.UnZipData(btzArray);
                }
                return sReturned;
            }
            // Null, empty or whitespace-only text is ignored, leaving the old bytes. Other text is
            // compressed and stored, which also marks the configuration as loaded.
            set
            {
                if (value != null && value.Trim().Length > 0)
                {
                    UnitConfigurationNative = Zip.ZipData(value);
                }
            }
        }

        public bool NeedFixUnitConfig { get; set; }

        public bool IsUnitConfigurationLoaded { get; set; }

        public bool HasHadPrimesLoaded { get; set; }

        public ConfiguratorClasses ConfiguratorClass
        {
            get
            {
                return m_eConfiguratorClass;
            }
            set
            {
                m_eConfiguratorClass = value;
            }
        }

        /// <summary>
        /// Encrypted User Configurator Data
        /// </summary>
        public byte[] UnitConfigurationNative
        {
            // Every read loads if needed and applies any pending repair before returning the
            // compressed bytes.
            get
            {
                EnsureUnitConfigurationLoaded(true);
                return btUnitConfiguration;
            }
            // Assigning marks the data as loaded even when the value is null, which stops later
            // lazy-load attempts.
            set
            {
                IsUnitConfigurationLoaded = true;
                btUnitConfiguration = value;
            }
        }

        // Use this to access the native unit configuration when you really just want to hash the
        //   native configuration...i.e., you don't need the fixed version.
        private byte[] UnitConfigurationNativeNotFixed
        {
            // Loads if needed but never repairs, for callers that need the bytes exactly as
            // stored.
            get
            {
                EnsureUnitConfigurationLoaded(false);
                return btUnitConfiguration;
            }
        }

        /// <summary>
        /// Drawing Prime Data
        /// </summary>
        [DealerXMLExport(false, true, true, "Unit Drawing")]
        public Stream SerializedDrawingPrimes
        {
            get
            {
                // Returns the decompressed primes as a stream, or an empty stream when none are
                // stored; each read builds a new stream.
                if (m_btSerializedDrawingPrimes != null && m_btSerializedDrawingPrimes.Length != 0)
                {
                    return BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(m_btSerializedDrawingPrimes));
                }
                return new MemoryStream();
            }
            // Null or empty input clears the primes. Otherwise the stream is read from the start,
            // whatever its current position, and stored compressed.
            set
            {
                if (value == null || value.Length == 0)
                {
                    m_btSerializedDrawingPrimes = null;
                }
                else
                {
                    value.Position = 0;
                    m_btSerializedDrawingPrimes = Zip.ZipData(BaseSerializationHelper.ReadFully(value));
                }
            }
        }

        [DealerXMLExport(false, false, false)]
        public byte[] SerializedDrawingPrimesNative
        {
            get
            {
                return m_btSerializedDrawingPrimes;
            }
            set
            {
                m_btSerializedDrawingPrimes = value;
            }
        }

        [DealerXMLExport(false, true, true)]
        public Stream SpecialUnitDrawing
        {
            get
            {
                // Decompresses into a new stream on each read; empty stream when nothing is
                // stored.
                if (m_btSpecialUnitDrawing != null && m_btSpecialUnitDrawing.Length != 0)
                {
                    return BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(m_btSpecialUnitDrawing));
                }
                return new MemoryStream();
            }
            // Rewinds and compresses the given stream; null or zero length clears the stored
            // drawing.
            set
            {
                if (value == null || value.Length == 0)
                {
                    m_btSpecialUnitDrawing = null;
                }
                else
                {
                    value.Position = 0;
                    m_btSpecialUnitDrawing = Zip.ZipData(BaseSerializationHelper.ReadFully(value));
                }
            }
        }

        [DealerXMLExport(false, false, false)]
        public byte[] SpecialUnitDrawingNative
        {
            get
            {
                return m_btSpecialUnitDrawing;
            }
            set
            {
                m_btSpecialUnitDrawing = value;
            }
        }

        [DealerXMLExport(false, true, true)]
        public bool SpecialUnitDrawingSet
        {
            get
            {
                return m_bSpecialUnitDrawingSet;
            }
            set
            {
                m_bSpecialUnitDrawingSet = value;
            }
        }

        [DealerXMLExport(false, false, true, "")]
        public bool QuantityCanHaveDecimal
        {
            get
            {
                return bQuantityCanHaveDecimal;
            }
            set
            {
                bQuantityCanHaveDecimal = value;
            }

        }
        [DealerXMLExport(false, false, true, "")]
        public bool IsLocked
        {
            // Locked when this is a contract adjustment, a return parent, or a return whose source
            // master is set; otherwise when any top-level line is locked. && binds tighter than
            // ||, so the source-master test applies only to the Return case. The result is also
            // cached in the field.
            get
            {
                bool bIsLocked = false;
                // if this is a contract adjustment, then this master is locked by default, otherwise check line items
                bIsLocked = m_bContractAdjustment || m_oReturnLIM == ReturnLIMTypes.Parent || m_oReturnLIM == ReturnLIMTypes.Return && SourceLineItemMaster != Guid.Empty;
				if (!bIsLocked)
				{
					foreach (clsLineItem oLI in LineItems)
					{
						bIsLocked = bIsLocked || oLI.IsLocked;
						if (bIsLocked)
						{
							break;
						}
					}
				}
                m_bIsLocked = bIsLocked;
                return m_bIsLocked;
            }
            // The stored flag is replaced on the next read, but the pricing lock set here stays
            // until IsLocked is set to false.
            set
            {
                m_bIsLocked = value;
                m_bPreventPricingChanges = value;
            }
        }

        public bool PreventPricingChanges
        {
            // A true sticky flag from the IsLocked setter wins. Otherwise the same contract,
            // return and line checks as IsLocked are run, using each line's PreventPricingChanges.
            get
            {
                if (m_bPreventPricingChanges)
                    return m_bPreventPricingChanges;
                else
                {
                    bool preventPricingChanges = false;
                    // if this is a contract adjustment, then this master is locked by default, otherwise check line items
                    preventPricingChanges = m_bContractAdjustment || m_oReturnLIM == ReturnLIMTypes.Parent || m_oReturnLIM == ReturnLIMTypes.Return && SourceLineItemMaster != Guid.Empty;
					if (!preventPricingChanges)
					{
						foreach (clsLineItem oLI in LineItems)
						{
							preventPricingChanges = preventPricingChanges || oLI.PreventPricingChanges;
							if (preventPricingChanges)
							{
								break;
							}
						}
					}
                    return preventPricingChanges;
                }
            }
        }

        /// <summary>
        /// Get the version of the product knowledge in the configurator...
        /// Used to match up the unit configuration with the configurator
        /// </summary>
        [DealerXMLExport(true, false, true, "PK Version")]
        public int ProductKnowledgeVer
        {
            get
            {
                return dProductKnowledgeVer;
            }
            set
            {
                dProductKnowledgeVer = value;
            }
        }

        [DealerXMLExport(true, false, true, "ConfiguratorReadOnly")]
        public bool ConfiguratorReadOnly
        {
            get
            {
                return m_bConfiguratorReadOnly;
            }
            set
            {
                m_bConfiguratorReadOnly = value;
            }
        }

        /// <summary>
        /// Highest line number found anywhere in the line tree: each top-level number is compared,
        /// and then the largest number in its subtree from CalculateMaxMinorNumber. An empty master
        /// gives 0.
        /// </summary>
        public int GreatestMinorNumber
        {
            get
            {
                // first look at this guy
                int HighestNumber = 0;
                foreach (clsLineItem oLI in LineItems)
                {
                    if (oLI.Number > HighestNumber)
                    {
                        HighestNumber = oLI.Number;
                    }
                    int LocalHighestNumber = CalculateMaxMinorNumber(oLI);
                    if (LocalHighestNumber > HighestNumber)
                    {
                        HighestNumber = LocalHighestNumber;
                    }
                }
                return HighestNumber;
            }
        }

        [DealerXMLExport(true, false, false, "StopType")]
        public StopTypeEnum StopType
        {
            get
            {
                return m_eStopType;
            }
            // Goes through SetStopTypeForAll, so assigning the stop type also stamps it on every
            // line and child line.
            set
            {
                SetStopTypeForAll(value);
            }
        }

        public LineItemOptionsExtractedStatus LineItemOptionsExtracted
        {
            get
            {
                return m_eLIOptionsExtracted;
            }
            set
            {
                m_eLIOptionsExtracted = value;
            }
        }

        public DateTime LastEngineeringTime
        {
            get
            {
                return m_dtLastEngineeringTime;
            }
            set
            {
                m_dtLastEngineeringTime = value;
            }
        }

        public bool DMSServicePlaceholder
        {
            get
            {
                return m_bDMSServicePlaceholder;
            }
            set
            {
                m_bDMSServicePlaceholder = value;
            }
        }

        public string IntegrationID { get; set; }

        /// <summary>
        /// Sums the dealer extended price of top-level lines only; 0 for an empty master.
        /// </summary>
        public double DealerExtendedPrice
        {
            get
            {
                double d = 0d;
                foreach (clsLineItem oLI in LineItemList)
                {
                    d += oLI.DealerExtendedPrice;
                }
                return d;
            }
        }

        public bool HiddenLine
        {
            get
            {
                // An empty master is not hidden. Otherwise it is hidden only when every top-level
                // line is hidden.
                if (LineItems.Count == 0)
                {
                    return false;
                }
                foreach (clsLineItem oLI in LineItems)
                {
                    if (!oLI.HiddenLine)
                    {
                        return false;
                    }
                }
                return true;
            }
        }

        public bool IndependentCustomerPrice
        {
            // True when any top-level line has an independent customer price; the loop stops at
            // the first one.
            get
            {
                bool is_prc = false;
                foreach (clsLineItem oLI in LineItems)
                {
                    is_prc = oLI.IndependentCustomerPrice;
                    if (is_prc)
                    {
                        break;
                    }
                }
                return is_prc;
            }
            // Sets the same value on every top-level line.
            set
            {
                foreach (clsLineItem oLI in LineItems)
                {
                    oLI.IndependentCustomerPrice = value;
                }
            }
        }

        public PartUnitOfMeasureSource PartUnitOfMeasureSource
        {
            get
            {
                return m_ePartUnitOfMeasureSource;
            }
            set
            {
                m_ePartUnitOfMeasureSource = value;
            }
        }

        public TouchQuoteLineItemMasterData TouchQuote { get; set; }

        public FENMEROWebViewOpeningList ViewOpenings { get; set; }

        public MyBuildLineItemMasterData MyBuild { get; set; }

        public Guid ImageFileID { get; set; }

        public bool MissingPK
        {
            get
            {
                return m_bMissingPK;
            }
            set
            {
                m_bMissingPK = value;
            }
        }

        public bool PKErrorOnProductFilterRules { get; set; }

        public int PKCultureID
        {
            get
            {
                return m_iPKCultureID;
            }
            set
            {
                m_iPKCultureID = value;
            }
        }

        public int CentralizedProductFilterRuleVersion
        {
            get
            {
                return m_iCentralizedProductFilterRuleVersion;
            }
            set
            {
                m_iCentralizedProductFilterRuleVersion = value;
            }
        }

        public bool RapidResponse
        {
            get
            {
                bool retVal = false;
                // Looks only at the first line's PO line; false when there are no lines or no PO
                // line.
                if (LineItemCount() > 0)
                {
                    clsLineItem li = (clsLineItem)LineItems[0];
                    return (li.POLineItem != null && li.POLineItem.RapidResponse);
                }
                return retVal;
            }
        }

        /// <summary>
        /// Rebuilds the master from the XML written by GetSerial. Each child element is matched by
        /// name, in any order, and unknown names are skipped. Elements that are absent leave the
        /// current values alone, except for the fields cleared at the start. Line items are
        /// appended, not replaced.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            MemoryStream oMemoryStream;
            Byte[] buffer = null;
            String temp;
            XmlNode oAttribute;
            // Numbers and dates are parsed in the invariant culture unless the root carries a
            // CultureInfo attribute, in which case that culture is used.
            IFormatProvider oICultureSpecific = CultureInfo.InvariantCulture;

            if (rootNode.Attributes != null && rootNode.Attributes.Count > 0)
            {
                oAttribute = rootNode.Attributes.GetNamedItem("CultureInfo");
                if (oAttribute != null)
                {
                    oICultureSpecific = new CultureInfo(oAttribute.Value, true);
                }
            }

            // Hashes and loaded-configuration state are cleared first, so a document without those
            // elements leaves them empty rather than stale.
            sHashCode = null;
            m_sOriginalHashCode = null;
            sHashCodeNoLineNumbers = null;
            sHashCodeLineItemNumbers = null;
            IsUnitConfigurationLoaded = false;
            NeedFixUnitConfig = false;
            XmlNode originalUnitConfigurationHash = null;
            ClientSKUID = 0;
            ClientSKUVersion = 0;
            foreach (XmlNode oNode in rootNode.ChildNodes)
            {
                if (oNode.NodeType == XmlNodeType.Element)
                {
                    switch (oNode.Name)
                    {
                        case "id":
                            // Master ID comes from the first attribute; an unparseable value
                            // throws from the Guid constructor.
                            LineItemMasterID = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "UseablePermission":
                            UseablePermission = (UseablePermissions)Int32.Parse(oNode.InnerText);
                            break;
                        case "LineItemMasterHashCode":
                            // Loaded into the existing snapshot object rather than a new one.
                            m_oLineItemMasterHashCode.LoadSerialization(oNode.InnerText);
                            break;
                        case "LineItemMasters":
                            if (oNode.HasChildNodes)
                            {
                                // Only the first child node is passed on; nested masters are
                                // written as one raw block by GetSerial.
                                m_oLineItemMasters.LoadSerialization(oNode.ChildNodes[0]);
                            }
                            break;
                        case "CustomHashCode":
                            m_sCustomHashCode = oNode.InnerText;
                            break;
                        case "CustomIntegrationHashCode":
                            m_sCustomIntegrationHashCode = oNode.InnerText;
                            break;
                        case "stoptype":
                            // Goes through the StopType setter, so lines already loaded are also
                            // updated. Lines read after this element keep their own serialized
                            // stop type.
                            StopType = (StopTypeEnum)Int32.Parse(oNode.InnerText);
                            break;
                        case "OriginalLineItemMasterID":
                            OriginalLineItemMasterID = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "LastPKUpdateSkipStatus":
                            LastPKUpdateSkipStatus = (PerformUpdatePKSkipReason)Enum.Parse(typeof(PerformUpdatePKSkipReason), oNode.InnerText);
                            break;
                        case "token":
                            Token = oNode.InnerText;
                            break;
                        case "QuoteVerificationStatus":
                            m_eQuoteVerificationStatus = (QuoteVerificationStatuses)Convert.ToInt32(this.GetAttrValue(oNode, 0));
                            break;
                        case "QuoteVerificationCompletedUserID":
                            m_gQuoteVerificationCompletedUserID = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "QuoteVerificationStatusModifiedUserID":
                            m_gQuoteVerificationStatusModifiedUserID = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "descriptionxml":
                            m_sDescriptionXML = oNode.InnerXml;
                            break;
                        case "ClientSKU":
                            StockUnitDescription sku = new StockUnitDescription();
                            sku.LoadSerialization(oNode);
                            ClientSKU = sku;
                            break;
                        case "FromQuoteTemplate":
                            m_isFromQuoteTemplate = Boolean.Parse(this.GetAttrValue(oNode, 0));
                            break;
                        case "needsextraserverprocessing":
                            NeedsExtraServerProcessing = Boolean.Parse(oNode.InnerText);
                            break;
                        case "POControlState":
                            POControlState = (POControlStates)Int32.Parse(this.GetAttrValue(oNode, 0));
                            break;
                        case "DealerVendor":
                            // Loads into the existing dealer vendor object, which the constructors
                            // always create.
                            m_oDealerVendor.LoadSerialization(oNode.InnerXml);
                            break;
                        case "hashcode":
                            sHashCode = oNode.InnerText;
                            // Empty element text becomes null, matching the empty elements
                            // GetSerial writes when there is no hash.
                            if (sHashCode.Length == 0)
                            {
                                sHashCode = null;
                            }
                            break;
                        case "OriginalHashCode":
                            m_sOriginalHashCode = oNode.InnerText;
                            if (m_sOriginalHashCode.Length == 0)
                            {
                                m_sOriginalHashCode = null;
                            }
                            break;
                        case "hashcodenolineitemnumbers":
                            sHashCodeNoLineNumbers = oNode.InnerText;
                            if (sHashCodeNoLineNumbers.Length == 0)
                            {
                                sHashCodeNoLineNumbers = null;
                            }
                            break;
                        case "hashcodelineitemnumbers":
                            sHashCodeLineItemNumbers = oNode.InnerText;
                            if (sHashCodeLineItemNumbers.Length == 0)
                            {
                                sHashCodeLineItemNumbers = null;
                            }
                            break;
                        case "name":
                            LineItemMasterName = this.GetAttrValue(oNode, 0);
                            break;
                        case "generatebom":
                            bGenerateBOM = Boolean.Parse(oNode.InnerText);
                            break;
                        case "ReportValues":
                            ReportValues.LoadSerialization(oNode.InnerText);
                            break;
                        case "IsDealerQuoteLine":
                            IsDealerQuoteLine = Boolean.Parse(oNode.InnerText);
                            break;
                        case "SelectedEstimateLine":
                            SelectedEstimateLine = Boolean.Parse(oNode.InnerText);
                            break;
                        case "linenumber":
                            // The line number also becomes OrigNumber, so a freshly loaded master
                            // starts with no pending renumbering.
                            Number = Convert.ToInt32(this.GetAttrValue(oNode, 0));
                            OrigNumber = Number;
                            break;
                        case "numberlocked":
                            NumberLocked = Boolean.Parse(this.GetAttrValue(oNode, 0));
                            break;
                        case "orignumber":
                            // The "orignumber" element loads into SaveToServerOrigNumber;
                            // GetSerial writes it from OrigNumber.
                            SaveToServerOrigNumber = Convert.ToInt32(this.GetAttrValue(oNode, 0));
                            break;
                        case "leadtime":
                            // Stored text is converted by LeadTimeStatic, which supplies the
                            // mapping for any special value.
                            LeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(this.GetAttrValue(oNode, 0));
                            break;
                        case "purchasingleadtime":
                            PurchasingLeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(this.GetAttrValue(oNode, 0));
                            break;
                        case "callconfiguratoronqtychange":
                            bCallConfiguratorOnQtyChange = Boolean.Parse(this.GetAttrValue(oNode, 0));
                            break;
                        case "quantity":
                            // Parsed with the document's culture, since GetSerial writes the
                            // quantity with the invariant culture.
                            Quantity = float.Parse(this.GetAttrValue(oNode, 0), oICultureSpecific);
                            break;
                        case "quantitycanhavedecimal":
                            QuantityCanHaveDecimal = Convert.ToBoolean(this.GetAttrValue(oNode, 0));
                            break;
                        case "productknowledgever":
                            ProductKnowledgeVer = Convert.ToInt32(this.GetAttrValue(oNode, 0));
                            break;
                        case "configuratorid":
                            ConfiguratorID = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "configuratorversion":
                            ConfiguratorVersion = new Guid(this.GetAttrValue(oNode, 0));
                            break;
                        case "totalprice":
                            Price = (float)Convert.ToDouble(this.GetAttrValue(oNode, 0), oICultureSpecific);
                            break;
                        case "unitconfiguration":
                            // Plain configuration text, as written for export, is compressed
                            // through the UnitConfiguration setter.
                            UnitConfiguration = oNode.InnerText;
                            IsUnitConfigurationLoaded = true;
                            break;
                        // Compressed Base64 configuration. Whitespace-only content is ignored,
                        // leaving the configuration unloaded so it can still be fetched lazily.
                        case "unitconfigurationcomp":
                            temp = oNode.InnerText;
                            if (temp.Trim().Length > 0)
                            {
                                buffer = Convert.FromBase64String((String)temp);
                                UnitConfigurationNative = buffer;
                                IsUnitConfigurationLoaded = true;
                            }
                            break;
                        case "NeedFixUnitConfig":
                            // Written by GetSerial only when unfixed bytes were saved, so loading
                            // it schedules the repair for the next access.
                            NeedFixUnitConfig = Boolean.Parse(oNode.InnerText);
                            break;
                        case "UnitConfigurationHashCode":
                            // The original hash is set to the current one here, but a separate
                            // OriginalUnitConfigurationHashCode element overrides it after the
                            // loop, whatever the element order.
                            UnitConfigurationHashCode = oNode.InnerText;
                            OriginalUnitConfigurationHashCode = UnitConfigurationHashCode;
                            break;
                        case "UnitConfigurationHashCheckDigit":
                            m_iUnitConfigurationHashCheckDigit = Int32.Parse(oNode.InnerText);
                            break;
                        case "UnitDrawingHashCode":
                            UnitDrawingHashCode = oNode.InnerText;
                            break;
                        case "UnitDrawingHashCheckDigit":
                            m_iUnitDrawingHashCheckDigit = Int32.Parse(oNode.InnerText);
                            break;
                        case "OriginalUnitConfigurationHashCode":
                            // Kept aside and applied after the loop, so it wins over the copy made
                            // when the current hash is read.
                            originalUnitConfigurationHash = oNode;
                            break;
                        case "UnitConfigLastModified":
                            // Uses ParseExact, which throws on text outside this pattern; the two
                            // timestamps below use TryParseExact instead and become MinValue when
                            // the text does not match.
                            UnitConfigLastModified = DateTime.ParseExact(oNode.InnerText, "yyyy-MM-dd HH:mm:ss", oICultureSpecific);
                            break;
                        case "description":
                            if (oNode.Attributes.Count > 0)
                            {
                                Description = oNode.Attributes[0].Value;
                            }
                            break;
                        case "room":
                            if (oNode.Attributes.Count > 0)
                            {
                                Room = oNode.Attributes[0].Value;
                            }
                            break;
                        case "itemid":
                            ItemID = Int32.Parse(oNode.InnerText);
                            break;
                        // Uncompressed primes go through the stream setter, which compresses them;
                        // HasHadPrimesLoaded is set only when content is present.
                        case "serializeddrawingprimes":
                            temp = oNode.InnerText;
                            if (temp.Length > 0)
                            {
                                HasHadPrimesLoaded = true;
                                buffer = Convert.FromBase64String((String)temp);
                                oMemoryStream = new MemoryStream();
                                oMemoryStream.Write(buffer, 0, buffer.Length);
                                SerializedDrawingPrimes = oMemoryStream;
                            }
                            break;
                        // Native primes are already compressed and are stored as they are.
                        case "serializeddrawingprimesnative":
                            temp = oNode.InnerText;
                            if (temp.Length > 0)
                            {
                                HasHadPrimesLoaded = true;
                                SerializedDrawingPrimesNative = Convert.FromBase64String((String)temp);
                            }
                            break;
                        // A Base64 PNG, or other bitmap format, decoded into a new Bitmap; the old
                        // bitmap is disposed first. Empty content leaves the current drawing.
                        case "drawing":
                            // this should be a bitmap that is base 64 encoded
                            temp = oNode.InnerText;

                            if (temp.Length > 0)
                            {
                                // convert string into bytes
                                buffer = Convert.FromBase64String((String)temp);

                                // make a memory stream and write the buffer into the memory stream
                                oMemoryStream = new MemoryStream();
                                oMemoryStream.Write(buffer, 0, buffer.Length);

                                // construct the image and return to bitmap
                                if (imDrawing != null)
                                {
                                    imDrawing.Dispose();
                                }
                                imDrawing = new Bitmap(oMemoryStream);
                            }
                            break;
                        case "specialunitdrawing":
                            // this should be a bitmap that is base 64 encoded
                            temp = oNode.InnerText;
                            if (temp.Length > 0)
                            {
                                // convert string into bytes
                                buffer = Convert.FromBase64String((String)temp);

                                // make a memory stream and write the buffer into the memory stream
                                oMemoryStream = new MemoryStream();
                                oMemoryStream.Write(buffer, 0, buffer.Length);
                                // Goes through the stream setter, which rewinds and compresses the
                                // bytes.
                                SpecialUnitDrawing = oMemoryStream;
                            }
                            break;
                        case "specialunitdrawingnative":
                            temp = oNode.InnerText;
                            if (temp.Length > 0)
                            {
                                SpecialUnitDrawingNative = Convert.FromBase64String((String)temp);
                            }
                            break;
                        case "specialunitdrawingset":
                            SpecialUnitDrawingSet = Boolean.Parse(this.GetAttrValue(oNode, 0));
                            break;
                        case "SourceLineItemMaster":
                            SourceLineItemMaster = new System.Guid(oNode.InnerText);
                            break;
                        // Each child element becomes a new line appended after any lines already
                        // present; the master's list is not cleared first.
                        case "lineitems":
                            clsLineItem oLI;
                            foreach (XmlNode childNode in oNode.ChildNodes)
                            {
                                oLI = new clsLineItem();
                                oLI.LoadSerialization(childNode);
                                AddLineItem(oLI);
                            }
                            break;
                        case "ContractAdjustment":
                            m_bContractAdjustment = Convert.ToBoolean(oNode.InnerText);
                            break;
                        case "LineItemOptionsExtracted":
                            m_eLIOptionsExtracted = (LineItemOptionsExtractedStatus)Convert.ToInt32(oNode.InnerText);
                            break;
                        case "ReturnLIM":
                            m_oReturnLIM = (ReturnLIMTypes)Convert.ToInt32(oNode.InnerText);
                            break;
                        case "AdditionalDrawings":
                            m_lDrawings.LoadSerialization(oNode);
                            break;
                        case "PKVersionNumber":
                            m_iPKVersionNumber = Int32.Parse(oNode.InnerText);
                            break;
                        case "ExcludeFromPostOrderIntegrations":
                            m_bExcludeFromPostOrderIntegrations = Convert.ToBoolean(oNode.InnerText);
                            break;
                        case "ConfiguratorClass":
                            m_eConfiguratorClass = (ConfiguratorClasses)Convert.ToInt32(oNode.InnerText);
                            break;
                        case "BrandID":
                            // TryParse writes 0 into the field when the text does not parse; the
                            // other TryParse cases likewise fall back to 0 or false.
                            Int32.TryParse(oNode.InnerText, out m_iBrandID);
                            break;
                        case "Deleted":
                            Boolean.TryParse(oNode.InnerText, out m_bDeleted);
                            break;
                        case "LastPKModification":
                            DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd HH:mm:ss", oICultureSpecific, DateTimeStyles.None, out m_dtLastPKModification);
                            break;
                        case "CanceledValue":
                            CanceledValue = Convert.ToInt32(oNode.InnerText);
                            break;
                        case "LastEngineeringTime":
                            DateTime.TryParseExact(oNode.InnerText, "yyyy-MM-dd HH:mm:ss", oICultureSpecific, DateTimeStyles.None, out m_dtLastEngineeringTime);
                            break;
                        case "DMSServicePlaceholder":
                            Boolean.TryParse(oNode.InnerText, out m_bDMSServicePlaceholder);
                            break;
                        case "IntegrationID":
                            IntegrationID = oNode.InnerText;
                            break;
                        case "GrillePrefsUsed":
                            Int32.TryParse(oNode.InnerText, out m_iGrillePrefsUsed);
                            break;
                        case "WindowPrefsUsed":
                            Int32.TryParse(oNode.InnerText, out m_iWindowPrefsUsed);
                            break;
                        case "WrapPrefsUsed":
                            Int32.TryParse(oNode.InnerText, out m_iWrapPrefsUsed);
                            break;
                        case "PartUnitOfMeasureSource":
                            m_ePartUnitOfMeasureSource = (PartUnitOfMeasureSource)Convert.ToByte(oNode.InnerText);
                            break;
                        case "TouchQuote":
                            TouchQuote.LoadSerialization(oNode);
                            break;
                        case "MyBuild":
                            MyBuild.LoadSerialization(oNode);
                            break;
                        case "ViewOpenings":
                            ViewOpenings.LoadSerialization(oNode.InnerXml);
                            break;
                        case "ClientSKUID":
                            // Value is read from the named Value attribute, which
                            // XmlUtilities.WriteNodeValueAttr writes; a missing attribute leaves
                            // the 0 set at the start.
                            XmlNode tempNode = oNode.Attributes.GetNamedItem("Value");
                            if (tempNode != null)
                            {
                                ClientSKUID = Convert.ToInt32(tempNode.Value);
                            }
                            break;
                        case "ClientSKUVersion":
                            tempNode = oNode.Attributes.GetNamedItem("Value");
                            if (tempNode != null)
                            {
                                ClientSKUVersion = Convert.ToInt32(tempNode.Value);
                            }
                            break;
                        case "pkcultureid":
                            Int32.TryParse(oNode.InnerText, out m_iPKCultureID);
                            break;
                        case "VendorIndependentPricing":
                            Boolean.TryParse(oNode.InnerText, out m_bVendorIndependentPricing);
                            break;
                        case "ReorderFlag":
                            {
                                Boolean testBoolean = false;
                                // Only a parseable value changes the flag; anything else leaves
                                // the current value.
                                if (Boolean.TryParse(oNode.InnerText, out testBoolean))
                                {
                                    this.ReorderFlag = testBoolean;
                                }
                            }
                            break;
                        case "ReorderDetails":
                            this.ReorderDetails = new LineItemMasterReorderDetails();
                            this.ReorderDetails.LoadSerialization(oNode.InnerXml);
                            break;
                        // Empty names and names already present are skipped, so loading into a
                        // master that already has groups does not add duplicates.
                        case "AssociatedProductGroups":
                            foreach (XmlNode oSubnode in oNode.ChildNodes)
                            {
                                string sName = oSubnode.InnerText;
                                if (sName.Length > 0 && !this.AssociatedProductGroups.Contains(sName))
                                {
                                    this.AssociatedProductGroups.Add(sName);
                                }
                            }
                            break;
                        case "InitialConfigurationMethod":
                            this.M_eInitialConfigurationMethod = (InitialConfigurationMethods)Convert.ToInt32(GetAttrValue(oNode, 0));
                            break;
                        case "CentralizedProductFilterRuleVersion":
                            Int32.TryParse(oNode.InnerText, out m_iCentralizedProductFilterRuleVersion);
                            break;
                        case "Rejected":
                            {
                                Boolean isRejected = false;
                                Boolean.TryParse(oNode.InnerText, out isRejected);
                                this.Rejected = isRejected;
                            }
                            break;
                        case "ImageFileID":
                            this.ImageFileID = new System.Guid(oNode.InnerText);
                            break;
                        case "SKUIdentifier":
                            this.SKUIdentifier = oNode.InnerText;
                            break;
                        case "i360LineXML":
                            this.i360LineXML = oNode.InnerXml;
                            break;
                        case "i360ConfiguratorVersion":
                            this.i360ConfiguratorVersion = oNode.InnerText;
                            break;
                        case "i360ConfigurationVersion":
                            this.i360ConfigurationVersion = oNode.InnerText;
                            break;
                        case "i360ConfigurationName":
                            this.i360ConfigurationName = oNode.InnerText;
                            break;
                        default:
                            break;
                    }
                }
            }
            // Applied last so the explicit original hash beats the copy taken from
            // UnitConfigurationHashCode.
            if (originalUnitConfigurationHash != null)
            {
                OriginalUnitConfigurationHashCode = originalUnitConfigurationHash.InnerText;
            }
        }

        /// <summary>
        /// Parses the text and loads from its document element; malformed XML throws from
        /// XmlDocument.LoadXml.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(sXML);
            LoadSerialization(xmlDocument.DocumentElement);
        }

        /// <summary>
        /// Remembers an attribute and its value so GenerateStandardHashCodes can blank line numbers
        /// for hashing and put them back afterwards.
        /// </summary>
        struct GenerateHashCodeRemovedAttribute
        {
            public XmlAttribute RemovedAttribute;
            public string OldValue;
            public GenerateHashCodeRemovedAttribute(XmlAttribute RemovedAttribute, string OldValue)
            {
                this.RemovedAttribute = RemovedAttribute;
                this.OldValue = OldValue;
            }

            public void RestoreAttributeValue()
            {
                this.RemovedAttribute.Value = this.OldValue;
            }
        }

        /// <summary>
        /// Writes one "lineitemmaster" element. Most fields are written only when they differ from
        /// a default master or when SerializeEmptyFields is set. forHashing drops volatile fields
        /// such as IDs, timestamps and stored hashes, and ExcludedFields removes named ones.
        /// Export, hashing and saving each pick a different form of the unit configuration.
        /// </summary>
        private void GetSerial(bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields,
			bool CalculateUnitConfigHashDate, bool IncludeUnitConfigurationForSaving, bool IncludeDrawings, LineItemMasterUnitDrawingComparison LIMUDC,
			LineItemMasterUnitConifgurationComparison LIMUCC, bool SaveLineItems, bool IncludeHistoryEntry, clsLineItem oCompareLineItem, XmlWriter myXmlTextWriter, bool FixUnitConfigIfAppropriate)
        {
			// A null exclusion list is treated as empty, so the Contains checks below never need a
			// null test.
			if (ExcludedFields == null)
			{
				ExcludedFields = new List<string>(0);
			}
            Byte[] buffer;

            // We don't have a line item so use this for the compare for required fields.
            clsLineItemMaster oCompareLineItemMaster = new clsLineItemMaster(0);

            myXmlTextWriter.WriteStartElement("lineitemmaster");

            // All numeric and date output uses the invariant culture, which LoadSerialization
            // reads by default.
            IFormatProvider iCI = CultureInfo.InvariantCulture;

            // ends 1
            myXmlTextWriter.WriteStartElement("configuratorid", null);
            myXmlTextWriter.WriteAttributeString("Value", ConfiguratorID.ToString());
            myXmlTextWriter.WriteEndElement();

            // ends 5 
            if (SerializeEmptyFields || POControlState != oCompareLineItemMaster.POControlState)
            {
                if (!forHashing)
                {
                    myXmlTextWriter.WriteStartElement("POControlState", null);
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(POControlState).ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }

            // When asked, a changed configuration hash moves UnitConfigLastModified to now and the
            // original hash is brought up to date, so writing has side effects on the master.
            if (CalculateUnitConfigHashDate)
            {
                if (m_sOriginalUnitConfigurationHashCode != m_sUnitConfigurationHashCode)
                {
                    UnitConfigLastModified = DateTime.Now;
                }
                m_sOriginalUnitConfigurationHashCode = m_sUnitConfigurationHashCode;
            }

            // Nested masters are written as raw XML from their own serializer, inside one wrapper
            // element.
            if (m_oLineItemMasters.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("LineItemMasters", null);
                myXmlTextWriter.WriteRaw(m_oLineItemMasters.GetSerialization(IncludeCustomerPricing, forHashing));
                myXmlTextWriter.WriteEndElement();
            }

            if (m_oLineItemMasterHashCode.HasData && !forHashing)
            {
                myXmlTextWriter.WriteStartElement("LineItemMasterHashCode", null);
                myXmlTextWriter.WriteString(m_oLineItemMasterHashCode.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            // Not written when the original hash was just reset to the current one.
            if (!((!SerializeEmptyFields && oCompareLineItemMaster.OriginalUnitConfigurationHashCode == OriginalUnitConfigurationHashCode)
                || CalculateUnitConfigHashDate))
            {
                // This element is skipped when it equals the default (without
                // SerializeEmptyFields) or when the hash date was just recalculated, because the
                // original and current hashes then match.
                if (!forHashing)
                {
                    myXmlTextWriter.WriteStartElement("OriginalUnitConfigurationHashCode", null);
                    myXmlTextWriter.WriteString(OriginalUnitConfigurationHashCode);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            // ends 3
            if ((SerializeEmptyFields || oCompareLineItemMaster.CustomHashCode != this.CustomHashCode) && !forHashing)
            {
                myXmlTextWriter.WriteStartElement("CustomHashCode", null);
                myXmlTextWriter.WriteString(this.CustomHashCode);
                myXmlTextWriter.WriteEndElement();
            }

            if ((SerializeEmptyFields || oCompareLineItemMaster.CustomIntegrationHashCode != this.CustomIntegrationHashCode) && !forHashing)
            {
                myXmlTextWriter.WriteStartElement("CustomIntegrationHashCode", null);
                myXmlTextWriter.WriteString(this.CustomIntegrationHashCode);
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.UnitConfigLastModified != UnitConfigLastModified)
            {
                if (!forHashing)
                {
                    myXmlTextWriter.WriteStartElement("UnitConfigLastModified", null);
                    myXmlTextWriter.WriteString(m_dtUnitConfigLastModified.ToString("yyyy-MM-dd HH:mm:ss", iCI));
                    myXmlTextWriter.WriteEndElement();
                }
            }

            // Added to the bottom.
            if (SerializeEmptyFields || oCompareLineItemMaster.QuoteVerificationStatus != this.QuoteVerificationStatus)
            {
                // Verification fields are still written while hashing, so a verification change
                // alters the master hash unless the caller excludes them by name.
                if (!ExcludedFields.Contains("QuoteVerificationStatus"))
                {
                    myXmlTextWriter.WriteStartElement("QuoteVerificationStatus", null);
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(m_eQuoteVerificationStatus).ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.QuoteVerificationCompletedUserID != this.QuoteVerificationCompletedUserID)
            {
                if (!ExcludedFields.Contains("QuoteVerificationCompletedUserID"))
                {
                    myXmlTextWriter.WriteStartElement("QuoteVerificationCompletedUserID", null);
                    myXmlTextWriter.WriteAttributeString("Value", m_gQuoteVerificationCompletedUserID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }


            if (SerializeEmptyFields || oCompareLineItemMaster.QuoteVerificationStatusModifiedUserID != this.QuoteVerificationStatusModifiedUserID)
            {
                if (!ExcludedFields.Contains("QuoteVerificationStatusModifiedUserID"))
                {
                    myXmlTextWriter.WriteStartElement("QuoteVerificationStatusModifiedUserID", null);
                    myXmlTextWriter.WriteAttributeString("Value", m_gQuoteVerificationStatusModifiedUserID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.UseablePermission != this.UseablePermission)
            {
                myXmlTextWriter.WriteStartElement("UseablePermission", null);
                myXmlTextWriter.WriteString(Convert.ToInt32(this.UseablePermission).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // ends 7 

            myXmlTextWriter.WriteStartElement("hashcode", null);
            if (!forHashing && sHashCode != null
                && sHashCode.Trim().Length > 0 && !ExcludedFields.Contains("hashcode"))
            {
                myXmlTextWriter.WriteString(sHashCode);
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OriginalHashCode", null);
            if (!forHashing && m_sOriginalHashCode != null
                && m_sOriginalHashCode.Trim().Length > 0 && !ExcludedFields.Contains("OriginalHashCode"))
            {
                myXmlTextWriter.WriteString(m_sOriginalHashCode);
            }
            myXmlTextWriter.WriteEndElement();

            // Dealer vendor data is written only for a positive vendor ID.
            if (m_oDealerVendor != null && m_oDealerVendor.VendorID > 0)
            {
                myXmlTextWriter.WriteStartElement("DealerVendor", null);
                myXmlTextWriter.WriteRaw(m_oDealerVendor.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.GenerateBOM != GenerateBOM)
            {
                myXmlTextWriter.WriteStartElement("generatebom", null);
                myXmlTextWriter.WriteString(bGenerateBOM.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Report values are written whenever any exist, whether or not they differ from the
            // default.
            if (SerializeEmptyFields || m_alReportValues.Count != 0)
            {
                myXmlTextWriter.WriteStartElement("ReportValues", null);
                myXmlTextWriter.WriteString(ReportValues.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.IsDealerQuoteLine != IsDealerQuoteLine)
            {
                myXmlTextWriter.WriteStartElement("IsDealerQuoteLine", null);
                myXmlTextWriter.WriteString(IsDealerQuoteLine.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.SelectedEstimateLine != SelectedEstimateLine)
            {
                myXmlTextWriter.WriteStartElement("SelectedEstimateLine", null);
                myXmlTextWriter.WriteString(SelectedEstimateLine.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || m_sToken != oCompareLineItemMaster.Token)
            {
                myXmlTextWriter.WriteStartElement("token", null);
                myXmlTextWriter.WriteString(Token);
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.NeedsExtraServerProcessing != NeedsExtraServerProcessing)
            {
                myXmlTextWriter.WriteStartElement("needsextraserverprocessing", null);
                myXmlTextWriter.WriteString(NeedsExtraServerProcessing.ToString());
                myXmlTextWriter.WriteEndElement();
            }
			
            if (SerializeEmptyFields || oCompareLineItemMaster.StopType != StopType)
            {
                myXmlTextWriter.WriteStartElement("stoptype", null);
                myXmlTextWriter.WriteString(Convert.ToInt32(StopType).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Always written and, like hashcode, left empty while hashing;
            // GenerateStandardHashCodes fills it in afterwards.
            myXmlTextWriter.WriteStartElement("hashcodenolineitemnumbers", null);
            if (!forHashing && sHashCodeNoLineNumbers != null
                && sHashCodeNoLineNumbers.Trim().Length > 0 && !ExcludedFields.Contains("hashcodenolineitemnumbers"))
            {
                myXmlTextWriter.WriteString(sHashCodeNoLineNumbers);
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("hashcodelineitemnumbers", null);
            if (!forHashing && sHashCodeLineItemNumbers != null
                && sHashCodeLineItemNumbers.Trim().Length > 0 && !ExcludedFields.Contains("hashcodelineitemnumbers"))
            {
                myXmlTextWriter.WriteString(sHashCodeLineItemNumbers);
            }
            myXmlTextWriter.WriteEndElement();

            // ends 15 + Hashes

            myXmlTextWriter.WriteStartElement("configuratorversion", null);
            myXmlTextWriter.WriteAttributeString("Value", ConfiguratorVersion.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("productknowledgever", null);
            myXmlTextWriter.WriteAttributeString("Value", ProductKnowledgeVer.ToString());
            myXmlTextWriter.WriteEndElement();

            if (SerializeEmptyFields || oCompareLineItemMaster.CallConfiguratorOnQtyChange != CallConfiguratorOnQtyChange)
            {
                myXmlTextWriter.WriteStartElement("callconfiguratoronqtychange", null);
                myXmlTextWriter.WriteAttributeString("Value", CallConfiguratorOnQtyChange.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // ends 18 + hashes

            if (SerializeEmptyFields || !oCompareLineItemMaster.Description.Equals(Description))
            {
                myXmlTextWriter.WriteStartElement("description", null);
                myXmlTextWriter.WriteAttributeString("Value", this.Description);
                myXmlTextWriter.WriteEndElement();
            }

            // ends 19 + hashes
            myXmlTextWriter.WriteStartElement("id", null);
            myXmlTextWriter.WriteAttributeString("Value", LineItemMasterID.ToString());
            myXmlTextWriter.WriteEndElement();

            // ends 21 + hashes

            if (!forHashing && !ExcludedFields.Contains("OriginalLineItemMasterID"))
            {
                myXmlTextWriter.WriteStartElement("OriginalLineItemMasterID", null);
                myXmlTextWriter.WriteAttributeString("Value", this.OriginalLineItemMasterID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.LastPKUpdateSkipStatus != this.LastPKUpdateSkipStatus)
            {
                myXmlTextWriter.WriteStartElement("LastPKUpdateSkipStatus", null);
                myXmlTextWriter.WriteString(Convert.ToInt32(this.LastPKUpdateSkipStatus).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || !oCompareLineItemMaster.LineItemMasterName.Equals(LineItemMasterName))
            {
                myXmlTextWriter.WriteStartElement("name", null);
                myXmlTextWriter.WriteAttributeString("Value", this.LineItemMasterName);
                myXmlTextWriter.WriteEndElement();
            }

            // ends
            myXmlTextWriter.WriteStartElement("lineitems");
            if (SaveLineItems)
            {
                // A default line is created once and shared as the comparison baseline for every
                // line.
                if (oCompareLineItem == null)
                {
                    oCompareLineItem = new clsLineItem();
                }
                foreach (clsLineItem oLI in this.LineItemList)
                {
                    // Export uses each line's export form; otherwise the matching drawing
                    // comparison for the line is looked up by ID and passed down so unchanged
                    // drawings can be skipped.
                    if (ForExport)
                    {
                        myXmlTextWriter.WriteRaw(oLI.GetExportSerialization(isTwoSteper));
                    }
                    else
                    {
                        LineItemUnitDrawingComparison LIUDC = null;
                        if (LIMUDC != null)
                        {
                            LIUDC = LIMUDC.FindLIUnitDrawingComparison(oLI.LineItemID);
                        }

                        oLI.GetSerialization(IncludeCustomerPricing, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem);
                    }
                }
            }
            myXmlTextWriter.WriteEndElement();


            // Set Line Number
            myXmlTextWriter.WriteStartElement("linenumber");
            myXmlTextWriter.WriteAttributeString("Value", this.Number.ToString());
            myXmlTextWriter.WriteEndElement();

            if (SerializeEmptyFields || oCompareLineItemMaster.NumberLocked != NumberLocked)
            {
                myXmlTextWriter.WriteStartElement("numberlocked");
                myXmlTextWriter.WriteAttributeString("Value", NumberLocked.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!ExcludedFields.Contains("orignumber") && !forHashing)
            {
                myXmlTextWriter.WriteStartElement("orignumber");
                myXmlTextWriter.WriteAttributeString("Value", OrigNumber.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.Price != Price)
            {
                myXmlTextWriter.WriteStartElement("totalprice");
                // Rounded to four decimals with the invariant culture. Example: 12.345678 is
                // written as 12.3457.
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(System.Math.Round(Price, 4), iCI));
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.LeadTime != LeadTime)
            {
                myXmlTextWriter.WriteStartElement("leadtime");
                myXmlTextWriter.WriteAttributeString("Value", LeadTime.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.PurchasingLeadTime != PurchasingLeadTime)
            {
                myXmlTextWriter.WriteStartElement("purchasingleadtime");
                myXmlTextWriter.WriteAttributeString("Value", PurchasingLeadTime.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.Quantity != Quantity)
            {
                myXmlTextWriter.WriteStartElement("quantity");
                myXmlTextWriter.WriteAttributeString("Value", Quantity.ToString(iCI));
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.QuantityCanHaveDecimal != this.QuantityCanHaveDecimal)
            {
                myXmlTextWriter.WriteStartElement("quantitycanhavedecimal");
                myXmlTextWriter.WriteAttributeString("Value", this.QuantityCanHaveDecimal.ToString());
                myXmlTextWriter.WriteEndElement();
            }


            // Raw XML is written unescaped, so DescriptionXML must already be well-formed;
            // LoadSerialization reads it back as InnerXml.
            if (SerializeEmptyFields || this.DescriptionXML.Length > 0)
            {
                myXmlTextWriter.WriteStartElement("descriptionxml");
                myXmlTextWriter.WriteRaw(m_sDescriptionXML);
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.ClientSKUID != ClientSKUID)
            {
                XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "ClientSKUID", ClientSKUID, false);
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.ClientSKUVersion != ClientSKUVersion)
            {
                XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "ClientSKUVersion", ClientSKUVersion, false);
            }

            if (!ForExport && !forHashing && ClientSKU != null)
            {
                ClientSKU.WriteSerialization("ClientSKU", myXmlTextWriter);
            }

            if (SerializeEmptyFields|| this.isFromQuoteTemplate)
            {
                myXmlTextWriter.WriteStartElement("FromQuoteTemplate");
                myXmlTextWriter.WriteAttributeString("Value", m_isFromQuoteTemplate.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            //always at the end
            if (SerializeEmptyFields || !oCompareLineItemMaster.Room.Equals(Room))
            {
                if (Room.ToLower() == "None Assigned".ToLower())
                {
                    if (SerializeEmptyFields)
                    {
                        myXmlTextWriter.WriteStartElement("room", null);
                        myXmlTextWriter.WriteAttributeString("Value", "");
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                else
                {
                    myXmlTextWriter.WriteStartElement("room", null);
                    myXmlTextWriter.WriteAttributeString("Value", this.Room);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.ItemID != this.ItemID)
            {
                myXmlTextWriter.WriteStartElement("itemid");
                myXmlTextWriter.WriteString(this.ItemID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Drawing primes are written only when drawings are included. While hashing they
            // appear only when no drawing hash exists yet, because once the hash is known it
            // stands in for the data.
            if (IncludeDrawings)
            {
                myXmlTextWriter.WriteStartElement("serializeddrawingprimesnative", null);
                if (forHashing)
                {
                    if (this.UnitDrawingHashCode == null || this.UnitDrawingHashCode.Length == 0)
                    {
                        if (this.UnitDrawingSerialize && SerializedDrawingPrimesNative != null && SerializedDrawingPrimesNative.Length != 0)
                        {
                            // Data goes out when there is no comparison, or when the comparison's
                            // hash or check digit differs from this master's, so the caller can
                            // skip bytes the other side already holds.
                            if (LIMUDC == null || LIMUDC != null && (LIMUDC.UnitDrawingHashCode !=
                                this.UnitDrawingHashCode || LIMUDC.UnitDrawingHashCode == this.UnitDrawingHashCode && LIMUDC.HashCodeCheckDigit != this.UnitDrawingHashCheckDigit))
                            {
                                myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
                            }
                        }
                        else
                        {
                            myXmlTextWriter.WriteString("");
                        }
                    }
                }
                else if (!ExcludedFields.Contains("serializeddrawingprimes"))
                {
                    if (this.UnitDrawingSerialize && SerializedDrawingPrimesNative != null && SerializedDrawingPrimesNative.Length != 0)
                    {
                        if (LIMUDC == null || LIMUDC != null && (LIMUDC.UnitDrawingHashCode !=
                            this.UnitDrawingHashCode || LIMUDC.UnitDrawingHashCode == this.UnitDrawingHashCode && LIMUDC.HashCodeCheckDigit != this.UnitDrawingHashCheckDigit))
                        {
                            myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
                        }
                    }
                    else
                    {
                        myXmlTextWriter.WriteString("");
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }


            if (SerializeEmptyFields || this.m_lDrawings.Count != 0)
            {
                this.m_lDrawings.GetSerialization(myXmlTextWriter, "AdditionalDrawings", forHashing, SerializeEmptyFields, IncludeDrawings, LIMUDC, ForExport);
            }

            // The bitmap is always given an element: PNG bytes in Base64, or empty text when there
            // is no drawing.
            myXmlTextWriter.WriteStartElement("drawing", null);

            if (imDrawing != null)
            {
                // The PNG encoding is copied into a buffer of exactly the stream's length before
                // Base64 encoding.
                MemoryStream myMemoryStream = new MemoryStream();
                Bitmap bmp = (Bitmap)imDrawing.Clone();
                bmp.Save(myMemoryStream, ImageFormat.Png);
                buffer = new Byte[myMemoryStream.Length];
                myMemoryStream.Position = 0;
                myMemoryStream.Read(buffer, 0, (Int32)myMemoryStream.Length);
                myXmlTextWriter.WriteBase64(buffer, 0, buffer.Length);
            }
            else
            {
                myXmlTextWriter.WriteString("");
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("specialunitdrawingnative", null);
            if (SpecialUnitDrawingNative != null && SpecialUnitDrawingNative.Length != 0)
            {
                myXmlTextWriter.WriteBase64(SpecialUnitDrawingNative, 0, SpecialUnitDrawingNative.Length);
            }
            else
            {
                myXmlTextWriter.WriteString("");
            }
            myXmlTextWriter.WriteEndElement();

            if (ForExport)
            {
                myXmlTextWriter.WriteStartElement("dxf", null);
                myXmlTextWriter.WriteEndElement();
            }

            if (ForExport)
            {
                myXmlTextWriter.WriteStartElement("bmp", null);
                myXmlTextWriter.WriteEndElement();
            }

            // Export writes readable configuration XML as CDATA after loading and repairing it;
            // LoadSerialization reads that form through the "unitconfiguration" case.
            if (ForExport)
            {
				this.EnsureUnitConfigurationLoaded(true);
                myXmlTextWriter.WriteStartElement("unitconfiguration", null);
                myXmlTextWriter.WriteCData(UnitConfiguration);
                myXmlTextWriter.WriteEndElement();
            }
            else if (forHashing)
            {
                // The unit config hash should only be null for a new
                // configured quote that has not selected anything (lineless).
                // Line itemless quotes, created by assessment, lack configurator information.
                bool missingConfigurationHashForHashing = this.UnitConfigurationHashCode == null || this.UnitConfigurationHashCode.Length == 0;
                // While hashing, the compressed bytes are included only when no configuration hash
                // exists and the master is not exactly one catalog or non-catalog-priced catalog
                // line; otherwise the hash elements below represent the configuration.
                bool needsConfigurationSet = this.ConfiguratorTypeCount(ConfiguratorTypes.NCPCatalog) != 1
                    && this.ConfiguratorTypeCount(ConfiguratorTypes.Catalog) != 1;
                if (missingConfigurationHashForHashing && needsConfigurationSet)
                {
                    myXmlTextWriter.WriteStartElement("unitconfigurationcomp", null);
                    if (UnitConfigurationSerialize)
                    {
						this.EnsureUnitConfigurationLoaded(true);
                        if (UnitConfigurationNative != null && UnitConfigurationNative.GetLength(0) > 0)
                        {
                            myXmlTextWriter.WriteBase64(UnitConfigurationNative, 0, UnitConfigurationNative.GetLength(0));
                        }
                    }
                    myXmlTextWriter.WriteEndElement();
                }
            }
            else if (!ExcludedFields.Contains("unitconfigurationcomp"))
            {
                // For saving, the bytes are written only when no comparison was given or when the
                // comparison's hash or check digit differs.
                if (IncludeUnitConfigurationForSaving)
                {
                    bool serializeUnitConfiguration = false;
                    if (LIMUCC == null || (LIMUCC != null && (LIMUCC.UnitConfigurationHashCode !=
                        UnitConfigurationHashCode || (LIMUCC.UnitConfigurationHashCode == UnitConfigurationHashCode 
                            && LIMUCC.HashCodeCheckDigit != UnitConfigurationHashCheckDigit))))
                    {
                        serializeUnitConfiguration = true;
                    }

                    if (serializeUnitConfiguration)
                    {
                        serializeUnitConfiguration = false;
                        myXmlTextWriter.WriteStartElement("unitconfigurationcomp", null);

                        if (UnitConfigurationSerialize)
                        {
							// Loads with or without repair as the caller asks, then reads the
							// field directly so no further repair is forced.
							EnsureUnitConfigurationLoaded(FixUnitConfigIfAppropriate);

                            if (btUnitConfiguration != null && btUnitConfiguration.Length != 0 && 
                                btUnitConfiguration.GetLength(0) > 0)
                            {
                                myXmlTextWriter.WriteBase64(btUnitConfiguration, 0, btUnitConfiguration.GetLength(0));
                                serializeUnitConfiguration = true;
                            }
                        } // UnitConfigurationSerialize

                        myXmlTextWriter.WriteEndElement();
                        // If unrepaired bytes were written, the pending-fix flag is written with
                        // them so the reader repairs them later.
                        if (serializeUnitConfiguration && NeedFixUnitConfig)
                        {
                            myXmlTextWriter.WriteStartElement("NeedFixUnitConfig", null);
                            myXmlTextWriter.WriteString(NeedFixUnitConfig.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }
                    } // if compare
                }
            }


            // The configuration and drawing hash elements and their check digits are always
            // written, including while hashing.
            myXmlTextWriter.WriteStartElement("UnitConfigurationHashCode", null);
            if (m_sUnitConfigurationHashCode != null && m_sUnitConfigurationHashCode.Length > 0)
            {
                myXmlTextWriter.WriteString(m_sUnitConfigurationHashCode);
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UnitConfigurationHashCheckDigit", null);
            myXmlTextWriter.WriteString(m_iUnitConfigurationHashCheckDigit.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UnitDrawingHashCode", null);
            if (m_sUnitDrawingHashCode != null)
            {
                if (m_sUnitDrawingHashCode.Length > 0)
                {
                    myXmlTextWriter.WriteString(m_sUnitDrawingHashCode);
                }
            }
            myXmlTextWriter.WriteEndElement();

            if (SerializeEmptyFields || oCompareLineItemMaster.SpecialUnitDrawingSet != this.SpecialUnitDrawingSet)
            {
                myXmlTextWriter.WriteStartElement("specialunitdrawingset");
                myXmlTextWriter.WriteAttributeString("Value", m_bSpecialUnitDrawingSet.ToString());
                myXmlTextWriter.WriteEndElement();
            }


            myXmlTextWriter.WriteStartElement("UnitDrawingHashCheckDigit", null);
            myXmlTextWriter.WriteString(m_iUnitDrawingHashCheckDigit.ToString());
            myXmlTextWriter.WriteEndElement();

            // Written unconditionally, even when the source master is Guid.Empty.
            myXmlTextWriter.WriteStartElement("SourceLineItemMaster", null);
            myXmlTextWriter.WriteString(m_gSourceLineItemMaster.ToString());
            myXmlTextWriter.WriteEndElement();

            if (SerializeEmptyFields || m_bContractAdjustment != oCompareLineItemMaster.ContractAdjustment)
            {
                myXmlTextWriter.WriteStartElement("ContractAdjustment", null);
                myXmlTextWriter.WriteString(m_bContractAdjustment.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || m_eLIOptionsExtracted != oCompareLineItemMaster.LineItemOptionsExtracted)
            {
                myXmlTextWriter.WriteStartElement("LineItemOptionsExtracted", null);
                myXmlTextWriter.WriteString(((Int32)m_eLIOptionsExtracted).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || m_oReturnLIM != oCompareLineItemMaster.ReturnLIM)
            {
                myXmlTextWriter.WriteStartElement("ReturnLIM", null);
                myXmlTextWriter.WriteString(((Int32)m_oReturnLIM).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || m_iPKVersionNumber != oCompareLineItemMaster.PKVersionNumber)
            {
                myXmlTextWriter.WriteStartElement("PKVersionNumber", null);
                myXmlTextWriter.WriteString(Convert.ToInt32(this.m_iPKVersionNumber).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || m_bExcludeFromPostOrderIntegrations != oCompareLineItemMaster.m_bExcludeFromPostOrderIntegrations)
            {
                myXmlTextWriter.WriteStartElement("ExcludeFromPostOrderIntegrations", null);
                myXmlTextWriter.WriteString(m_bExcludeFromPostOrderIntegrations.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || m_eConfiguratorClass != oCompareLineItemMaster.m_eConfiguratorClass)
            {
                myXmlTextWriter.WriteStartElement("ConfiguratorClass", null);
                myXmlTextWriter.WriteString(((Int32)m_eConfiguratorClass).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || m_iBrandID != oCompareLineItemMaster.m_iBrandID)
            {
                myXmlTextWriter.WriteStartElement("BrandID", null);
                myXmlTextWriter.WriteString(Convert.ToInt32(m_iBrandID).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || m_bDeleted != oCompareLineItemMaster.m_bDeleted)
            {
                myXmlTextWriter.WriteStartElement("Deleted", null);
                myXmlTextWriter.WriteString(Convert.ToBoolean(m_bDeleted).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.m_dtLastPKModification != m_dtLastPKModification)
            {
                myXmlTextWriter.WriteStartElement("LastPKModification", null);
                myXmlTextWriter.WriteString(m_dtLastPKModification.ToString("yyyy-MM-dd HH:mm:ss", iCI));
                myXmlTextWriter.WriteEndElement();
            }
            // CanceledValue is left out of the hashing form.
            if (!forHashing)
            {
                if (SerializeEmptyFields || CanceledValue != oCompareLineItemMaster.CanceledValue)
                {
                    myXmlTextWriter.WriteStartElement("CanceledValue", null);
                    myXmlTextWriter.WriteString(CanceledValue.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            if (SerializeEmptyFields || m_dtLastEngineeringTime != oCompareLineItemMaster.m_dtLastEngineeringTime)
            {
                myXmlTextWriter.WriteStartElement("LastEngineeringTime", null);
                myXmlTextWriter.WriteString(m_dtLastEngineeringTime.ToString("yyyy-MM-dd HH:mm:ss", iCI));
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || m_bDMSServicePlaceholder != oCompareLineItemMaster.m_bDMSServicePlaceholder)
            {
                myXmlTextWriter.WriteStartElement("DMSServicePlaceholder", null);
                myXmlTextWriter.WriteString(m_bDMSServicePlaceholder.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.IntegrationID != oCompareLineItemMaster.IntegrationID)
            {
                myXmlTextWriter.WriteStartElement("IntegrationID", null);
                myXmlTextWriter.WriteString(this.IntegrationID);
                myXmlTextWriter.WriteEndElement();
            }
            // Preference counters are left out of the hashing form and are written only when
            // positive.
            if (!forHashing)
            {
                if (SerializeEmptyFields || m_iGrillePrefsUsed > 0)
                {
                    myXmlTextWriter.WriteStartElement("GrillePrefsUsed", null);
                    myXmlTextWriter.WriteString(m_iGrillePrefsUsed.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            if (!forHashing)
            {
                if (SerializeEmptyFields || m_iWindowPrefsUsed > 0)
                {
                    myXmlTextWriter.WriteStartElement("WindowPrefsUsed", null);
                    myXmlTextWriter.WriteString(m_iWindowPrefsUsed.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            if (!forHashing)
            {
                if (SerializeEmptyFields || m_iWrapPrefsUsed > 0)
                {
                    myXmlTextWriter.WriteStartElement("WrapPrefsUsed", null);
                    myXmlTextWriter.WriteString(m_iWrapPrefsUsed.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || this.m_ePartUnitOfMeasureSource != oCompareLineItemMaster.PartUnitOfMeasureSource)
            {
                myXmlTextWriter.WriteStartElement("PartUnitOfMeasureSource", null);
                myXmlTextWriter.WriteString(((Byte)this.m_ePartUnitOfMeasureSource).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || this.TouchQuote.HasData())
            {
                myXmlTextWriter.WriteStartElement("TouchQuote", null);
                this.TouchQuote.GetSerialization(myXmlTextWriter, false);
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || this.MyBuild.HasData())
            {
                myXmlTextWriter.WriteStartElement("MyBuild", null);
                this.MyBuild.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || this.ViewOpenings.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("ViewOpenings", null);
                this.ViewOpenings.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.WriteEndElement();
            }

            // Culture ID is written unconditionally.
            myXmlTextWriter.WriteStartElement("pkcultureid");
            myXmlTextWriter.WriteString(m_iPKCultureID.ToString());
            myXmlTextWriter.WriteEndElement();

            if (SerializeEmptyFields || m_bVendorIndependentPricing == true)
            {
                myXmlTextWriter.WriteStartElement("VendorIndependentPricing");
                myXmlTextWriter.WriteString(m_bVendorIndependentPricing.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (SerializeEmptyFields || oCompareLineItemMaster.InitialConfigurationMethod != this.InitialConfigurationMethod)
            {
                // this tells whether it was done in touch quote or something
                myXmlTextWriter.WriteStartElement("InitialConfigurationMethod");
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.InitialConfigurationMethod).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // reorder flags and line item master association flags
            if (SerializeEmptyFields || this.ReorderFlag == true)
            {
                myXmlTextWriter.WriteStartElement("ReorderFlag");
                myXmlTextWriter.WriteString(ReorderFlag.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.ReorderDetails != null)
            {
                myXmlTextWriter.WriteStartElement("ReorderDetails");
                myXmlTextWriter.WriteRaw(this.ReorderDetails.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.AssociatedProductGroups != null)
            {
                myXmlTextWriter.WriteStartElement("AssociatedProductGroups");
                // Sorted so the output does not depend on the order the groups were added; the
                // same set of groups always serializes, and hashes, the same way.
                foreach (string sName in this.AssociatedProductGroups.Select(sName => sName).OrderBy(sName => sName))
                {
                    myXmlTextWriter.WriteStartElement("AssociatedProductGroup");
                    myXmlTextWriter.WriteString(sName);
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.m_iCentralizedProductFilterRuleVersion != oCompareLineItemMaster.m_iCentralizedProductFilterRuleVersion)
            {
                myXmlTextWriter.WriteStartElement("CentralizedProductFilterRuleVersion", null);
                myXmlTextWriter.WriteString(this.m_iCentralizedProductFilterRuleVersion.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.Rejected == true)
            {
                myXmlTextWriter.WriteStartElement("Rejected");
                myXmlTextWriter.WriteString(Rejected.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.ImageFileID != System.Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("ImageFileID");
                myXmlTextWriter.WriteString(this.ImageFileID.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            // SKUIdentifier is left out of the hashing form.
            if (!forHashing)
            {
                if (SerializeEmptyFields || this.SKUIdentifier != oCompareLineItemMaster.SKUIdentifier)
                {
                    myXmlTextWriter.WriteStartElement("SKUIdentifier");
                    myXmlTextWriter.WriteString(this.SKUIdentifier);
                    myXmlTextWriter.WriteEndElement();
                }
            }
            if (SerializeEmptyFields || this.i360LineXML != oCompareLineItemMaster.i360LineXML)
            {
                myXmlTextWriter.WriteStartElement("i360LineXML");
                // Raw XML; LoadSerialization reads it back with InnerXml.
                myXmlTextWriter.WriteRaw(this.i360LineXML);
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.i360ConfiguratorVersion != oCompareLineItemMaster.i360ConfiguratorVersion)
            {
                myXmlTextWriter.WriteStartElement("i360ConfiguratorVersion");
                myXmlTextWriter.WriteString(this.i360ConfiguratorVersion);
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.i360ConfigurationVersion != oCompareLineItemMaster.i360ConfigurationVersion)
            {
                myXmlTextWriter.WriteStartElement("i360ConfigurationVersion");
                myXmlTextWriter.WriteString(this.i360ConfigurationVersion);
                myXmlTextWriter.WriteEndElement();
            }
            if (SerializeEmptyFields || this.i360ConfigurationName != oCompareLineItemMaster.i360ConfigurationName)
            {
                myXmlTextWriter.WriteStartElement("i360ConfigurationName");
                myXmlTextWriter.WriteString(this.i360ConfigurationName);
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

		/// <summary>
		/// Wraps the writer form. It collects the XML in a StringBuilder using the shared writer
		/// settings and always asks for configuration repair.
		/// </summary>
		private string GetSerial(bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<string> ExcludedFields,
			bool CalculateUnitConfigHashDate, bool IncludeUnitConfigurationForSaving, bool IncludeDrawings, LineItemMasterUnitDrawingComparison LIMUDC,
			LineItemMasterUnitConifgurationComparison LIMCC, bool SaveLineItems, bool IncludeHistoryEntry, clsLineItem oCompareLineItem)
		{
			StringBuilder builder = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
			GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, CalculateUnitConfigHashDate,
				IncludeUnitConfigurationForSaving, IncludeDrawings, LIMUDC, LIMCC, SaveLineItems, IncludeHistoryEntry, oCompareLineItem,
				myXmlTextWriter, true);
			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return builder.ToString();
		}

		/// <summary>
		/// Same as GetSerialization() but without the compressed unit configuration element.
		/// </summary>
		public string GetSerializationWithoutUnitConfiguration()
		{
			return GetSerial(false, false, true, false, false, null, false, false, true, null, null, true, true, null);
		}

		/// <summary>
		/// Default full form for storage and for the hash input used by UpdateLeadTimesFromXml:
		/// lines, drawings and configuration included, and no hash-date recalculation.
		/// </summary>
		public string GetSerialization()
		{
			return GetSerial(false, false, true, false, false, null, false, true, true, null, null, true, true, null);
		}

		/// <summary>
		/// Storage form whose caller decides whether the configuration hash date is recalculated
		/// and whether configuration and drawings are included; the given line is used as the
		/// baseline for line fields.
		/// </summary>
		public string GetSerializationForSaving(bool CalculateUnitConfigHashDate, bool IncludeUnitConfigurationForSaving, bool IncludeDrawings, clsLineItem CompareLineItem)
		{
			return GetSerial(false, false, true, false, false, null, CalculateUnitConfigHashDate, IncludeUnitConfigurationForSaving, IncludeDrawings, null, null, true, true, CompareLineItem);
		}

		/// <summary>
		/// Writes the master without any line items, but keeps the empty lineitems element.
		/// </summary>
		public string GetSerializationWithNoLineItems(bool IncludeUnitConfig, bool IncludeUnitDrawings)
		{
			return GetSerial(false, false, true, false, false, new List<string>(), false, IncludeUnitConfig, IncludeUnitDrawings, null, null, false, true, null);
		}

		/// <summary>
		/// Unlike the other public overloads, this one recalculates the configuration hash date, so
		/// calling it can change UnitConfigLastModified and the original hash.
		/// </summary>
		public string GetSerialization(bool IncludeCustomerPricing)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, false, null, true, true, true, null, null, true, true, null);
		}

		/// <summary>
		/// forHashing true gives the form that hash generation is based on.
		/// </summary>
		public string GetSerialization(bool IncludeCustomerPricing, bool forHashing)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, null, false, true, true, null, null, true, true, null);
		}

		/// <summary>
		/// Passes both comparison objects so that unchanged drawings and configuration are left
		/// out.
		/// </summary>
		public string GetSerialization(bool IncludeCustomerPricing, bool forHashing, bool IncludeUnitConfigurationForSaving, LineItemMasterUnitDrawingComparison LIMUDC, LineItemMasterUnitConifgurationComparison LIMUCC)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, null, false, IncludeUnitConfigurationForSaving, true, LIMUDC, LIMUCC, true, true, null);
		}

		/// <summary>
		/// Writes into the caller's writer instead of returning a string and lets the caller decide
		/// whether the configuration is repaired before it is written.
		/// </summary>
		public void GetSerialization(bool IncludeCustomerPricing, bool forHashing, bool IncludeUnitConfigurationForSaving, LineItemMasterUnitDrawingComparison LIMUDC, LineItemMasterUnitConifgurationComparison LIMUCC, XmlWriter myXmlTextWriter, bool FixUnitConfigIfAppropriate)
		{
			GetSerial(false, false, IncludeCustomerPricing, false, forHashing, null, false, IncludeUnitConfigurationForSaving, true, LIMUDC, LIMUCC, true, true, null, myXmlTextWriter, FixUnitConfigIfAppropriate);
		}

		/// <summary>
		/// Identical to GetSerialization(bool, false) except that line history entries are left
		/// out.
		/// </summary>
		public string GetSerializationForRemoting(bool IncludeCustomerPricing)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, false, null, false, true, true, null, null, true, false, null);
		}

		public string GetSerialization(bool IncludeCustomerPricing, bool forHashing, bool IncludeUnitConfigurationForSaving)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, null, false, IncludeUnitConfigurationForSaving, true, null, null, true, true, null);
		}

		/// <summary>
		/// Export form: every field is written because empty fields are included, lines use their
		/// export serializer, and the configuration is readable text.
		/// </summary>
		public string GetExportSerialization(bool isTwoSteper)
		{
			return GetSerial(true, isTwoSteper, true, true, false, null, false, true, true, null, null, true, true, null);
		}

		// Used by checkout to make sure hashcode matches, since server doesn't use these
		public string GetSerialization(List<string> ExcludedFields)
		{
			// Full storage form minus the named fields.
			return GetSerial(false, false, true, false, false, ExcludedFields, false, true, true, null, null, true, true, null);
		}

		// Used by checkout to make sure hashcode matches, since server doesn't use these
		public string GetSerialization(List<string> ExcludedFields, bool forHashing)
		{
			// Same as the exclusion-list overload but can produce the hashing form.
			return GetSerial(false, false, true, false, forHashing, ExcludedFields, false, true, true, null, null, true, true, null);
		}

		/// <summary>
		/// Reads just the master ID and three stored hashes from a serialized master. A missing id
		/// element throws; missing or empty hash elements give null.
		/// </summary>
		public static LineItemMasterHashCode GetHashCodeData(string sXML)
		{
			LineItemMasterHashCode oResult = new LineItemMasterHashCode();
			XmlDocument xmlDocument = new XmlDocument();
			xmlDocument.LoadXml(sXML);
			XmlElement xmlRootElement = xmlDocument.DocumentElement;
			XmlNode oNode = xmlRootElement.SelectSingleNode("id");

			oResult.LineItemMasterID = new Guid(oNode.Attributes[0].Value);

			oNode = xmlRootElement.SelectSingleNode("hashcode");
			if (oNode != null)
			{
				oResult.HashCode = oNode.InnerText;
				if (oResult.HashCode.Length == 0)
				{
					oResult.HashCode = null;
				}
			}
			else
			{
				oResult.HashCode = null;
			}

			oNode = xmlRootElement.SelectSingleNode("hashcodenolineitemnumbers");
			if (oNode != null)
			{
				oResult.HashCodeNoLineItemNumbers = oNode.InnerText;
				if (oResult.HashCodeNoLineItemNumbers.Length == 0)
				{
					oResult.HashCodeNoLineItemNumbers = null;
				}
			}
			else
			{
				oResult.HashCodeNoLineItemNumbers = null;
			}

			oNode = xmlRootElement.SelectSingleNode("hashcodelineitemnumbers");
			if (oNode != null)
			{
				oResult.HashCodeLineNumbers = oNode.InnerText;
				if (oResult.HashCodeLineNumbers.Length == 0)
				{
					oResult.HashCodeLineNumbers = null;
				}
			}
			else
			{
				oResult.HashCodeLineNumbers = null;
			}
			return oResult;
		}

		//is LineItemMaster canceled?
		public static bool LineItemMasterIsCanceled(clsLineItemMaster oLIM)
		{
			// True when every line that counts is canceled. Product-knowledge-generated lines,
			// managed accessories and value-add lines are ignored, so a master holding only such
			// lines, or no lines, counts as canceled.
			bool bCancelled = true;
			foreach(clsLineItem oLI in oLIM.LineItems)
			{
				if (!oLI.IsPKGenerated && !oLI.IsManagedAccessory && oLI.ConfiguratorType != ConfiguratorTypes.ValueAdd &&
					oLI.Canceled != CanceledStatus.True)
				{
					bCancelled = false;
					break;
				}
			}

			return bCancelled;
		}

		/// <summary>
		/// Recursively finds the largest number among a line's descendants, not the line itself; 0
		/// when there are none.
		/// </summary>
		private int CalculateMaxMinorNumber(clsLineItem oLI)
		{
			int HighestNumber = 0;
			foreach (clsLineItem oLI2 in oLI.LineItems)
			{
				if (oLI2.Number > HighestNumber)
				{
					HighestNumber = oLI2.Number;
				}
				// Now do the recursive call
				int LocalHighestNumber = CalculateMaxMinorNumber(oLI2);
				if (LocalHighestNumber > HighestNumber)
				{
					HighestNumber = LocalHighestNumber;
				}
			}
			return HighestNumber;
		}

		/// <summary>
		/// Sets the stop type on a line and all of its descendants.
		/// </summary>
		private void SetStopTypeForLI(clsLineItem oLI, StopTypeEnum StopType)
		{
			oLI.StopType = StopType;

			// Now Set the stop type for any child line items
			foreach (clsLineItem oChildLI in oLI.LineItems)
			{
				SetStopTypeForLI(oChildLI, StopType);
			}
		}

		/// <summary>
		/// Returns the value of the attribute at that position; GetSerial writes one Value
		/// attribute, so position 0 is used throughout. A missing attribute throws.
		/// </summary>
		private String GetAttrValue(XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}

		/// <summary>
		/// Guards against a null list, which can only come from the LineItems setter.
		/// </summary>
		public int LineItemCount()
		{
			if (LineItemList != null)
			{
				return LineItemList.Count;
			}
			else
			{
				return 0;
			}
		}

		/// <summary>
		/// Sets the master's own stop type and pushes it through every line's subtree.
		/// </summary>
		public void SetStopTypeForAll(StopTypeEnum StopType)
		{

			m_eStopType = StopType;
			// If any child line items, then change them as well
			foreach (clsLineItem oLI in LineItemList)
			{
				SetStopTypeForLI(oLI, StopType);
			}
		}

		/// <summary>
		/// Enumerates the top-level lines and lets foreach run directly over a master.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return LineItemList.GetEnumerator();
		}

		/// <summary>
		/// Clone with new master and line IDs and the source recorded as original.
		/// </summary>
		public clsLineItemMaster SmartClone(int BaseNumber)
		{
			return SmartClone(BaseNumber, true, true, true);
		}

		/// <summary>
		/// Builds the master through the copy constructor, then adds a clone of each line made with
		/// the same ID policy. It also copies the fields that the constructor does not carry over,
		/// namely ItemID, SKUIdentifier and the i360 fields.
		/// </summary>
		public clsLineItemMaster SmartClone(int BaseNumber, bool GenerateNewLineItemMasterIDs, bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID)
		{
			clsLineItemMaster oParent = new clsLineItemMaster(this, GenerateNewLineItemMasterIDs, GenerateNewLineItemIDs, SetMasterIDAsOriginalID);

			// A locked number is kept from the source. Otherwise the clone takes BaseNumber as its
			// Number, while OrigNumber and SaveToServerOrigNumber keep the source's values.
			if (!this.NumberLocked)
			{
				oParent.Number = BaseNumber;
			}
			oParent.ItemID = this.ItemID;

			IEnumerator LineItems = GetEnumerator();
			// Reset rewinds the enumerator so cloning starts at the first line.
			LineItems.Reset();

			while (LineItems.MoveNext())
			{
				clsLineItem oClonedLineItem = ((clsLineItem)LineItems.Current).SmartClone(GenerateNewLineItemIDs, SetMasterIDAsOriginalID);
				oParent.AddLineItem(oClonedLineItem);
			}

			oParent.AssociatedProductGroups = new List<string>(this.AssociatedProductGroups);
			oParent.SKUIdentifier = this.SKUIdentifier;
			oParent.i360LineXML = this.i360LineXML;
			oParent.i360ConfiguratorVersion = this.i360ConfiguratorVersion;
			oParent.i360ConfigurationVersion = this.i360ConfigurationVersion;
			oParent.i360ConfigurationName = this.i360ConfigurationName;
			return oParent;
		}

		/// <summary>
		/// Sets the master quantity and, when recursive, has every top-level line apply the same
		/// quantity and pricing option.
		/// </summary>
		public void SetPricesQuantity(float Quantity, bool Recursive, bool ComputeExtendedPrices)
		{
			fQuantity = Quantity;

			if (Recursive)
			{
				foreach (clsLineItem oLineItem in LineItems)
				{
					oLineItem.SetPricesQuantity(Quantity, Recursive, ComputeExtendedPrices);
				}
			}
		}

		/// <summary>
		/// Flips a positive master quantity to negative and leaves zero or negative as they are;
		/// every top-level line is asked to do the same.
		/// </summary>
		public void SetPricesQuantityNegative(bool ComputeExtendedPrices)
		{
			if (fQuantity > 0)
			{
				fQuantity = fQuantity * -1;
			}
			foreach (clsLineItem oLineItem in LineItems)
			{
				oLineItem.SetPricesQuantityNegative(ComputeExtendedPrices, true);
			}
		}

		/// <summary>
		/// Moves the line items with an order below one to the end of their list, recursively.
		/// </summary>
		public void SortGreaterThanZero()
		{
			// Children are sorted before their parent is checked. Lines with LineItemOrder below 1
			// are then moved to the end, keeping their relative order; the moves are deferred
			// because the list cannot change during foreach.
			List<clsLineItem> lineItemsToMoveToBottom = new List<clsLineItem>();
			foreach (clsLineItem oLI in LineItems)
			{
				SortGreaterThanZero(oLI);
				if (oLI.LineItemOrder < 1)
				{
					lineItemsToMoveToBottom.Add(oLI);
				}
			}
			foreach (clsLineItem lineItem in lineItemsToMoveToBottom)
			{
				LineItems.Remove(lineItem);
				LineItems.Add(lineItem);
			}
		}

		/// <summary>
		/// Applies the ship date to every line and then, recursively, to every nested master.
		/// </summary>
		public void SetShipDateRecursive(DateTime dtShipDate, bool ClientMustReleaseScreens)
		{
			foreach (clsLineItem oLI in LineItems)
			{
				oLI.SetShipDateRecursive(dtShipDate, ClientMustReleaseScreens);
			}
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.SetShipDateRecursive(dtShipDate, ClientMustReleaseScreens);
			}
		}

		private static void SortGreaterThanZero(clsLineItem lineItem)
		{
			// First build a list of the Zero Itesm
			List<clsLineItem> lineItemsToMoveToBottom = new List<clsLineItem>();
			// Same move-to-end rule, applied to one line's children before this level is
			// reordered.
			foreach (clsLineItem childLineItem in lineItem.LineItems)
			{
				SortGreaterThanZero(childLineItem);
				if (childLineItem.LineItemOrder < 1)
				{
					// add to our list to be processed later...can't change it while we are in the loop.
					lineItemsToMoveToBottom.Add(childLineItem);
				}
			}
			// now reorder them.........
			foreach (clsLineItem moveThis in lineItemsToMoveToBottom)
			{
				// take out of list
				lineItem.LineItems.Remove(moveThis);
				// add at end of list
				lineItem.LineItems.Add(moveThis);
			}
		}

		/// <summary>
		/// This code needs to be changed if the recursion is changed.
		/// As it loops currently this first item in the array will be the top level (lower number in minor levels)
		/// This will recursivley get all the master lines
		/// </summary>
		public static List<clsLineItemMaster> GetAllLineItemMasters(clsLineItemMaster parent)
		{
			// Pre-order list of masters: the parent first, then each nested master's own list in
			// turn.
			List<clsLineItemMaster> returnList = new List<clsLineItemMaster>();
			returnList.Add(parent);
			foreach (clsLineItemMaster child in parent.LineItemMasters)
			{
				returnList.AddRange(GetAllLineItemMasters(child));
			}
			return returnList;
		}

		/// <summary>
		/// This returns all the lines in this LineItemMaster, each followed by its child lines
		/// </summary>
		/// <returns></returns>
		public LineItemList GetAllLineItems()
		{
			// Pre-order flattening: each top-level line is followed by all of its descendants,
			// depth-first.
			LineItemList returnList = new LineItemList();
			foreach (clsLineItem oLI in this.LineItems)
			{
				returnList.Add(oLI);
				LineItemList childLines = new LineItemList();
				GetChildLines(oLI, childLines);
				returnList.AddRange(childLines);
			}
			return returnList;
		}

		/// <summary>
		/// Adds each child and then its descendants before moving to the next sibling.
		/// </summary>
		private void GetChildLines(clsLineItem LI, LineItemList childLines)
		{
			foreach (clsLineItem childLI in LI.LineItems)
			{
				childLines.Add(childLI);
				GetChildLines(childLI, childLines);
			}
		}

		/// <summary>
		/// Applies lead times from an XML list whose child elements carry line ID, lead time and
		/// purchasing lead time as attributes 0, 1 and 2, then regenerates the hashes. Blank input
		/// changes nothing and triggers no rehash.
		/// </summary>
		public void UpdateLeadTimesFromXml(string leadTimeXml, QuoteHashCodeTypeVersion HashCodeTypeVersion)
		{
			// Load the lead times
			if (!string.IsNullOrWhiteSpace(leadTimeXml))
			{
				XmlDocument oDocument = new XmlDocument();
				oDocument.LoadXml(leadTimeXml);
				XmlNodeList oList = oDocument.DocumentElement.ChildNodes;
				foreach (XmlNode oNode in oList)
				{
					Guid oLineItemId;
					// Elements whose first attribute is not a GUID are skipped.
					if (Guid.TryParse(XmlUtilities.GetAttrValue(oNode, 0), out oLineItemId))
					{
						int leadTime;
						// An unparseable lead time becomes the not-calculated marker rather than
						// rejecting the element. Example: a value "n/a" stores the marker.
						if (!int.TryParse(XmlUtilities.GetAttrValue(oNode, 1), out leadTime))
						{
							leadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
						}
						int purchasingLeadTime;
						if (!int.TryParse(XmlUtilities.GetAttrValue(oNode, 2), out purchasingLeadTime))
						{
							purchasingLeadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
						}
						// Only top-level lines are matched; an ID belonging to a child line is
						// silently not applied.
						foreach (clsLineItem oLineItem in LineItems)
						{
							if (oLineItem.LineItemID == oLineItemId)
							{
								oLineItem.LeadTime = leadTime;
								oLineItem.PurchasingLeadTime = purchasingLeadTime;
								break;
							}
						}
					}
				}
				// update the hash code after setting lead times
				this.HashCode = null;
				this.HashCodeNoLineNumbers = null;
				this.HashCodeLineItemNumbers = null;
				// Hashes were cleared just above so the stored values do not feed into the new
				// hash; the full serialized form is then hashed again.
				GenerateStandardHashCodes(GetSerialization(), HashCodeTypeVersion);
			}
		}

		/// <summary>
		/// Lead time is not allowed without a configurator version, for dealer vendor lines, or for
		/// return masters. Otherwise any top-level line that is canceled or deleted blocks it, and
		/// so does a special-order line that is not approved when approval checking is on.
		/// </summary>
		public bool AllowLeadTimeGenerationForLine(bool checkSpecialOrderApproved, bool checkSpecialOrderRecursively)
		{
			// if no configurator, or it's dealer line item, or unit configuration is a return do not allow lead time
			// dealer line item is somewhat redundant, but its here if we ever allow assessment for these lines
			if (ConfiguratorVersion == Guid.Empty || IsDealerVendorLine || m_oReturnLIM == ReturnLIMTypes.Return)
				return false;
			// but, only allow for none canceled and non-deleted line items
			// also, only allow for sp order approved line items
			// account for master configuration models
			foreach (clsLineItem oLI in LineItems)
			{
				if (oLI.Canceled == CanceledStatus.True || oLI.Deleted
					|| (checkSpecialOrderApproved && oLI.IsSpecialOrderUnit(checkSpecialOrderRecursively)
						&& !oLI.IsSpecialOrderApproved(checkSpecialOrderRecursively)))
					return false;
			}

			return true;
		}

        /// <summary>
        /// Re-encodes every stored compressed configuration through
        /// Zip.GetDowngradedDefaultEncodingBinaryData: the master's own, the TouchQuote assessment
        /// and stacked assessment configurations, and those of every line. Empty or missing data is
        /// left as it is.
        /// </summary>
        internal void DowngradeToUseDefaultEncoding()
        {
            if (btUnitConfiguration != null && btUnitConfiguration.Length != 0)
            {
                btUnitConfiguration = Zip.GetDowngradedDefaultEncodingBinaryData(btUnitConfiguration);
            }

            if (TouchQuote != null)
            {
                if (TouchQuote.AssessmentUnitConfigurationNative != null && TouchQuote.AssessmentUnitConfigurationNative.Length != 0)
                {
                    TouchQuote.AssessmentUnitConfigurationNative = Zip.GetDowngradedDefaultEncodingBinaryData(TouchQuote.AssessmentUnitConfigurationNative);
                }

                if (TouchQuote.AssessmentStackedUnitConfigurationNative != null && TouchQuote.AssessmentStackedUnitConfigurationNative.Length != 0)
                {
                    TouchQuote.AssessmentStackedUnitConfigurationNative = Zip.GetDowngradedDefaultEncodingBinaryData(TouchQuote.AssessmentStackedUnitConfigurationNative);
                }
            }

            foreach (clsLineItem oLineItem in this.LineItems)
            {
                oLineItem.DowngradeToUseDefaultEncoding();
            }
        }

		#region Binary Serialization

		#region CreateBitFlags and BitFlags Helpers

		/// <summary>
		/// Names the optional sections whose presence is recorded as bit flags ahead of the binary
		/// data. Load and write create the same collection, so the reader knows which optional
		/// blocks follow.
		/// </summary>
		private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
		{
			return new FENMEROBitContainerCollection(new List<string>()
				{
					"SerializedDrawingPrimes",
					"SpecialUnitDrawing",
					"UnitConfigurationNative",
					"ClientSKU",
					"ReportValues",
					"ReorderDetails",
					"AssociatedProductGroups",
					"TouchQuote",
					"MyBuild",
					"ViewOpenings"
				});
		}

		/// <summary>
		/// Boolean fields stored as a trailing bit set after all other binary data; the names must
		/// match those read in ReadBinarySerializationBitFlags.
		/// </summary>
		private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
		{
			return new FENMEROBitContainerCollection()
			{
				// These are the way the itemMaster is stored
				{ "Deleted", this.Deleted },
				{ "CallConfiguratorOnQtyChange", this.CallConfiguratorOnQtyChange },
				{ "ContractAdjustment", this.ContractAdjustment },
				{ "ExcludeFromPostOrderIntegrations", this.ExcludeFromPostOrderIntegrations },
				{ "GenerateBOM", this.GenerateBOM },
				{ "HasHadPrimesLoaded", this.HasHadPrimesLoaded },
				{ "isFromQuoteTemplate", this.isFromQuoteTemplate },
				{ "IsUnitConfigurationLoaded", this.IsUnitConfigurationLoaded },
				{ "NeedFixUnitConfig", this.NeedFixUnitConfig },
				{ "NeedsExtraServerProcessing", this.NeedsExtraServerProcessing },
				{ "QuantityCanHaveDecimal", this.QuantityCanHaveDecimal },
				{ "SpecialUnitDrawingSet", this.SpecialUnitDrawingSet },
				{ "IsDealerQuoteLine", this.IsDealerQuoteLine },
				{ "SelectedEstimateLine", this.SelectedEstimateLine },
				{ "numberlocked", this.NumberLocked },
				{ "DMSServicePlaceholder", this.DMSServicePlaceholder },
				{ "VendorIndependentPricing", this.VendorIndependentPricing },
				{ "ReorderFlag", this.ReorderFlag }
			};
		}

		/// <summary>
		/// Reads back every name written by GetBinarySerializationBitFlags. These assignments come
		/// last, so they override any of the same flags set while reading earlier fields.
		/// </summary>
		private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
		{
			this.Deleted = flags["Deleted"];
			this.CallConfiguratorOnQtyChange = flags["CallConfiguratorOnQtyChange"];
			this.ContractAdjustment = flags["ContractAdjustment"];
			this.ExcludeFromPostOrderIntegrations = flags["ExcludeFromPostOrderIntegrations"];
			this.GenerateBOM = flags["GenerateBOM"];
			this.HasHadPrimesLoaded = flags["HasHadPrimesLoaded"];
			this.isFromQuoteTemplate = flags["isFromQuoteTemplate"];
			this.IsUnitConfigurationLoaded = flags["IsUnitConfigurationLoaded"];
			this.NeedFixUnitConfig = flags["NeedFixUnitConfig"];
			this.NeedsExtraServerProcessing = flags["NeedsExtraServerProcessing"];
			this.QuantityCanHaveDecimal = flags["QuantityCanHaveDecimal"];
			this.SpecialUnitDrawingSet  = flags["SpecialUnitDrawingSet"];
			this.IsDealerQuoteLine = flags["IsDealerQuoteLine"];
			this.SelectedEstimateLine = flags["SelectedEstimateLine"];
			this.NumberLocked = flags["numberlocked"];
			this.DMSServicePlaceholder = flags["DMSServicePlaceholder"];
			this.VendorIndependentPricing = flags["VendorIndependentPricing"];
			this.ReorderFlag = flags["ReorderFlag"];
		}

		#endregion

		/// <summary>
		/// Reads fields in exactly the order GetBinarySerialization writes them. Optional blocks
		/// are read only when their presence flag is set, and the boolean properties come from a
		/// second flag set at the end.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// A version mismatch throws before anything is read, so no partly loaded master is
			// left behind.
			if (reader.ReadOptimizedInt16() != clsLineItemMaster.m_iBinarySerializeVersion)
			{
				throw new System.Exception(SerializationReader.GetVersionMismatchMessage());
			}

			// The presence flags come first in the stream and decide which optional blocks below
			// are present.
			FENMEROBitContainerCollection flags = CreateFENMEROBitContainerCollection();
			flags.LoadBinarySerialization(reader);

			// This legacy stuff will have to be around for-EVAH
			this.AdditionalDrawings.LoadBinarySerialization(reader);

			// other data.....
			this.BrandID = reader.ReadOptimizedInt32();
			this.ConfiguratorClass = (ConfiguratorClasses)reader.ReadOptimizedInt32();
			this.ConfiguratorID = reader.ReadGuid();
			this.ConfiguratorVersion = reader.ReadGuid();
			this.CustomHashCode = reader.ReadString();
			this.CustomIntegrationHashCode = reader.ReadString();
			this.DealerVendor.LoadBinarySerialization(reader);
			this.Description = reader.ReadString();
			this.DescriptionXML = reader.ReadString();
			this.HashCode = reader.ReadString();
			this.HashCodeLineItemNumbers = reader.ReadString();
			this.HashCodeNoLineNumbers = reader.ReadString();
			this.Image = reader.ReadByteArray();
			this.ItemID = reader.ReadInt32();
			this.LastEngineeringTime = reader.ReadDateTime();
			this.LastPKModification = reader.ReadDateTime();
			this.LeadTime = reader.ReadInt32();
			this.LineItemMasterHashCode.LoadBinarySerialization(reader);
			this.LineItemMasterID = reader.ReadGuid();
			this.LineItemMasterName = reader.ReadString();
			this.LineItemOptionsExtracted = (LineItemOptionsExtractedStatus)reader.ReadOptimizedInt32();

			// The line count comes before the lines; each line is read with its own binary reader
			// and appended.
			Int32 LineItemCount = reader.ReadOptimizedInt32();

			for (int i = 0; i < LineItemCount; i++)
			{
				clsLineItem oLineItem = new clsLineItem();
				oLineItem.LoadBinarySerialization(reader);
				AddLineItem(oLineItem);
			}

			this.LastPKUpdateSkipStatus = (PerformUpdatePKSkipReason)reader.ReadOptimizedInt32();
			this.Number = reader.ReadOptimizedInt32();
			this.OriginalHashCode = reader.ReadString();
			this.OriginalLineItemMasterID = reader.ReadGuid();
			this.OriginalUnitConfigurationHashCode = reader.ReadString();
			this.OrigNumber = reader.ReadOptimizedInt32();
			this.PKVersionNumber = reader.ReadOptimizedInt32();
			this.Price = reader.ReadDouble();
			this.ProductKnowledgeVer = reader.ReadOptimizedInt32();
			this.PurchasingLeadTime = reader.ReadInt32();
			this.Quantity = reader.ReadSingle();
			this.Room = reader.ReadString();
			this.SaveToServerOrigNumber = reader.ReadOptimizedInt32();
			// The primes are present only when the writer had serialization on and non-empty
			// bytes.
			if (flags["SerializedDrawingPrimes"]) 
			{
				this.HasHadPrimesLoaded = true;
				this.SerializedDrawingPrimesNative = reader.ReadByteArray();
			}
			this.SourceLineItemMaster = reader.ReadOptimizedGuid();
			if (flags["SpecialUnitDrawing"]) { this.SpecialUnitDrawingNative = reader.ReadByteArray(); }
			this.StopType = (StopTypeEnum)reader.ReadOptimizedInt32();
			this.Token = reader.ReadString();
			this.UnitConfigLastModified = reader.ReadDateTime();
			// Assigning through UnitConfigurationNative marks the configuration as loaded; when
			// the block is absent it stays as the trailing flags set it.
			if (flags["UnitConfigurationNative"]) { this.UnitConfigurationNative = reader.ReadByteArray(); }
			this.UnitConfigurationHashCheckDigit = reader.ReadInt32();
			this.UnitConfigurationHashCode = reader.ReadString();
			this.UnitDrawingHashCheckDigit = reader.ReadInt32();
			this.UnitDrawingHashCode = reader.ReadString();
			this.UseablePermission = (UseablePermissions)reader.ReadOptimizedInt32();
			this.LineItemMasters.LoadBinarySerialization(reader);
			this.QuoteVerificationCompletedUserID = reader.ReadOptimizedGuid();
			this.QuoteVerificationStatus = (QuoteVerificationStatuses)reader.ReadOptimizedInt32();
			this.QuoteVerificationStatusModifiedUserID = reader.ReadOptimizedGuid();
			this.ClientSKUID = reader.ReadOptimizedInt32();
			this.ClientSKUVersion = reader.ReadOptimizedInt32();
			if (flags["ClientSKU"]) 
			{
				this.ClientSKU = new StockUnitDescription();
				this.ClientSKU.LoadBinarySerialization(reader);
			}
			if (flags["ReportValues"]) { ReportValues.LoadBinarySerialization(reader); }
			this.ReturnLIM = (ReturnLIMTypes)reader.ReadOptimizedInt32();
			this.PartUnitOfMeasureSource = (PartUnitOfMeasureSource)reader.ReadByte();
			this.PKCultureID = reader.ReadOptimizedInt32();
			this.IntegrationID = reader.ReadString();
			this.M_eInitialConfigurationMethod = (InitialConfigurationMethods)reader.ReadInt32();
			if (flags["ReorderDetails"])
			{
				this.ReorderDetails = new LineItemMasterReorderDetails();
				this.ReorderDetails.LoadBinarySerialization(reader);
			}
			if (flags["AssociatedProductGroups"]) 
			{
				this.AssociatedProductGroups = reader.ReadList<string>(); 
			}
			this.CentralizedProductFilterRuleVersion = reader.ReadOptimizedInt32();
			if (flags["TouchQuote"]) { this.TouchQuote.LoadBinarySerialization(reader); }
			this.Rejected = reader.ReadBoolean();
			this.ImageFileID = reader.ReadOptimizedGuid();
			this.CanceledValue = reader.ReadInt32();
			this.SKUIdentifier = reader.ReadOptimizedString();
			this.i360LineXML = reader.ReadOptimizedString();
			this.i360ConfiguratorVersion = reader.ReadOptimizedString();
			this.i360ConfigurationVersion = reader.ReadOptimizedString();
			this.i360ConfigurationName = reader.ReadOptimizedString();
			if (flags["MyBuild"]) { this.MyBuild.LoadBinarySerialization(reader); }
			if (flags["ViewOpenings"]) { this.ViewOpenings.LoadBinarySerialization(reader); }
			

			// The trailing boolean set is read last and applied through the property setters.
			FENMEROBitContainerCollection newFlags = new FENMEROBitContainerCollection();
			newFlags.LoadBinarySerialization(reader);
			ReadBinarySerializationBitFlags(newFlags);
			
			// Only a top-level call closes the reader; nested calls leave it open for the parent's
			// remaining fields.
			if (!CalledFromParent)
			{
				reader.Close();
			}
		}

        /// <summary>
        /// Writes the version, presence flags, fields in fixed order, optional blocks and finally
        /// the boolean flags. Any change in order or content must be mirrored in
        /// LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
			// A configuration hash that differs from the original moves UnitConfigLastModified to
			// now, but unlike GetSerial the original hash is not updated here.
			if (m_sOriginalUnitConfigurationHashCode != m_sUnitConfigurationHashCode)
			{
				UnitConfigLastModified = DateTime.Now;
			}

			writer.WriteOptimized(m_iBinarySerializeVersion);
			FENMEROBitContainerCollection flags = CreateFENMEROBitContainerCollection();

			#region Bit Flags
			flags["SerializedDrawingPrimes"] = this.UnitDrawingSerialize && this.SerializedDrawingPrimesNative != null && this.SerializedDrawingPrimesNative.Length != 0;
			flags["SpecialUnitDrawing"] = this.SpecialUnitDrawingNative != null && this.SpecialUnitDrawingNative.Length != 0;
			// IsUnitConfigurationLoaded is tested first, so the property getter, which can load
			// and repair, runs only for data already loaded.
			flags["UnitConfigurationNative"] = this.IsUnitConfigurationLoaded && this.UnitConfigurationSerialize && this.UnitConfigurationNative != null && this.UnitConfigurationNative.Length != 0;
			flags["ClientSKU"] = this.ClientSKU != null;
			flags["ReportValues"] = ReportValues.Count > 0;
			flags["ReorderDetails"] = this.ReorderDetails != null;
			flags["AssociatedProductGroups"] = AssociatedProductGroups.Count > 0;
			flags["TouchQuote"] = TouchQuote.HasData();
			flags["MyBuild"] = MyBuild.HasData();
			flags["ViewOpenings"] = ViewOpenings.Count > 0;
			// The flags are written before the data so the reader can tell which optional blocks
			// follow.
			flags.GetBinarySerialization(writer);
			#endregion

			// This only exists for legacy compatibility. Since the drawings have long since been moved to it's
			//    own table....
			this.AdditionalDrawings.GetBinarySerialization(writer);

			writer.WriteOptimized(this.BrandID);
			writer.WriteOptimized((int)this.ConfiguratorClass);
			writer.Write(this.ConfiguratorID);
			writer.Write(this.ConfiguratorVersion);
			writer.Write(this.CustomHashCode);
			writer.Write(this.CustomIntegrationHashCode);
			this.DealerVendor.GetBinarySerialization(writer);
			writer.Write(this.Description);
			writer.Write(this.DescriptionXML);
			writer.Write(this.HashCode);
			writer.Write(this.HashCodeLineItemNumbers);
			writer.Write(this.HashCodeNoLineNumbers);
			writer.Write(this.Image);
			writer.Write(this.ItemID);
			writer.Write(this.LastEngineeringTime);
			writer.Write(this.LastPKModification);
			writer.Write(this.LeadTime);
			this.LineItemMasterHashCode.GetBinarySerialization(writer);
			writer.Write(this.LineItemMasterID);
			writer.Write(this.LineItemMasterName);
			writer.WriteOptimized((int)this.LineItemOptionsExtracted);

			// The count is written first so the reader knows how many line records to read.
			writer.WriteOptimized(this.LineItems.Count);
			foreach (clsLineItem oLineItem in this.LineItems)
			{
				oLineItem.GetBinarySerialization(writer);
			}

			writer.WriteOptimized((int)this.LastPKUpdateSkipStatus);
			writer.WriteOptimized(this.Number);
			writer.Write(this.OriginalHashCode);
			writer.Write(this.OriginalLineItemMasterID);
			writer.Write(this.OriginalUnitConfigurationHashCode);
			writer.WriteOptimized(this.OrigNumber);
			writer.WriteOptimized(this.PKVersionNumber);
			writer.Write(this.Price);
			writer.WriteOptimized(this.ProductKnowledgeVer);
			writer.Write(this.PurchasingLeadTime);
			writer.Write(this.Quantity);
			writer.Write(this.Room);
			writer.WriteOptimized(this.SaveToServerOrigNumber);
			if (flags["SerializedDrawingPrimes"])
			{
				writer.Write(this.SerializedDrawingPrimesNative);
			}
			writer.WriteOptimized(this.SourceLineItemMaster);
			if (flags["SpecialUnitDrawing"])
			{
				writer.Write(this.SpecialUnitDrawingNative);
			}
			writer.WriteOptimized((int)this.StopType);
			writer.Write(this.Token);
			writer.Write(this.UnitConfigLastModified);
			if(flags["UnitConfigurationNative"])
			{
				writer.Write(this.UnitConfigurationNative);
			}
			writer.Write(this.UnitConfigurationHashCheckDigit);
			writer.Write(this.UnitConfigurationHashCode);
			writer.Write(this.UnitDrawingHashCheckDigit);
			writer.Write(this.UnitDrawingHashCode);
			writer.WriteOptimized((int)this.UseablePermission);
			this.LineItemMasters.GetBinarySerialization(writer);
			writer.WriteOptimized(this.QuoteVerificationCompletedUserID);
			writer.WriteOptimized((int)this.QuoteVerificationStatus);
			writer.WriteOptimized(this.QuoteVerificationStatusModifiedUserID);
			writer.WriteOptimized(this.ClientSKUID);
			writer.WriteOptimized(this.ClientSKUVersion);
			if (flags["ClientSKU"]) { this.ClientSKU.GetBinarySerialization(writer); }
			if (flags["ReportValues"]) { this.ReportValues.GetBinarySerialization(writer); }
			writer.WriteOptimized((int)this.ReturnLIM);
			writer.Write((Byte)this.PartUnitOfMeasureSource);
			writer.WriteOptimized(this.PKCultureID);
			writer.Write(this.IntegrationID);
			writer.Write((int)this.InitialConfigurationMethod);
			if (flags["ReorderDetails"]) { this.ReorderDetails.GetBinarySerialization(writer); }
			if (flags["AssociatedProductGroups"]) 
			{
				writer.Write(this.AssociatedProductGroups);
			}
			writer.WriteOptimized(this.CentralizedProductFilterRuleVersion);
			if (flags["TouchQuote"]) { this.TouchQuote.GetBinarySerialization(writer); }
			writer.Write(this.Rejected);
			writer.WriteOptimized(this.ImageFileID);
			writer.Write(this.CanceledValue);
			writer.WriteOptimized(this.SKUIdentifier);
			writer.WriteOptimized(this.i360LineXML);
			writer.WriteOptimized(this.i360ConfiguratorVersion);
			writer.WriteOptimized(this.i360ConfigurationVersion);
			writer.WriteOptimized(this.i360ConfigurationName);
			if (flags["MyBuild"]) { this.MyBuild.GetBinarySerialization(writer); }
			if (flags["ViewOpenings"]) { this.ViewOpenings.GetBinarySerialization(writer); }
			

			// The boolean properties are written last as one bit set, and the reader applies them
			// after all other fields.
			FENMEROBitContainerCollection properties = GetBinarySerializationBitFlags();
			properties.GetBinarySerialization(writer);

			// The writer decides whether to return bytes or leave them in a parent's stream.
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		#endregion
	}
}
