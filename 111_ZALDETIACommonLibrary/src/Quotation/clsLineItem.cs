/*
 * Declares the private state of clsLineItem, a partial class that derives from
 * WELLERIABinarySerialization and implements IPriceFields and ILeadTimeObject. No logic runs here
 * apart from field initializers, so every field starts at its type's default unless an initializer
 * sets it. The state mixes Guid identifiers, a nested LineItemList, several name-value and
 * discount-code lists, many double and float amounts paired with bool lock and override flags,
 * DateTime fields, byte arrays and a Bitmap. Because the fields are private, any use of them has
 * to go through members of clsLineItem itself.
 */
using System;
using System.Xml.Schema;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.Collections.Generic;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        /// <summary>
        /// This and m_iBinarySerializeVersion are two separate constants with different types and
        /// values, an int of 2 and a short of 1. Changing one does not change the other, and
        /// because both are private const, the compiler inlines each value wherever the class reads
        /// it.
        /// </summary>
        private const int SerializationVersion = 2;

        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Until it is assigned, this Guid and every other Guid field here equals Guid.Empty. Code
        /// has to compare against Guid.Empty to tell an unset identifier from an assigned one.
        /// </summary>
        private Guid gLineItemID;
        private Guid m_gOriginalLineItemID;
        private string sLineItemName;
        /// <summary>
        /// The explicit 0 matches the int default, so removing the initializer would not change the
        /// starting value.
        /// </summary>
        private int lLineItemOrder = 0;
        /// <summary>
        /// Like the other list, collection and class-typed fields declared here, this reference is
        /// null until assigned. Dereferencing it first throws NullReferenceException.
        /// </summary>
        private LineItemList m_alLineItems;
        private ConfigurationStatus eConfigurationStatus;
        private string sWarehouse;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList discounts;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList pricemods;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList m_alCustomerPriceMods;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList m_alCostMods;
        /// <summary>
        /// ArrayList stores its elements as object, so value types are boxed on insert. Readers
        /// must cast each element, and a cast to the wrong type throws InvalidCastException. This
        /// also applies to alExtraFields.
        /// </summary>
        private ArrayList m_alCustomerDiscAmtMods;
        private ZALDETIA.CommonLibrary.NameValue.DiscountCodeList discountcodes;
        private ArrayList alExtraFields;
        private Guid configuratorID;
        private ConfiguratorTypes configuratorType;
        /// <summary>
        /// Byte array fields are null until assigned. Arrays are reference types, so assigning one
        /// array field from another shares the same contents unless the array is cloned first.
        /// </summary>
        private byte[] m_btExtraData;
        private byte[] btLimitations;
        private bool bMarginPreferencesSet = false;

        /// <summary>
        /// Passes oMaster on to the three-argument constructor with both bool arguments set to
        /// true. A caller who needs either option off must call that overload directly.
        /// </summary>
        public clsLineItem(clsLineItem oMaster) : this(oMaster, true, true)
        {
        }
        
        private string catalogItemType;
        private int m_iUnitDrawingHashCheckDigit;
        
        private bool m_bUnitDrawingSerialize;
        
        /// <summary>
        /// System.DateTime is the same type as the DateTime used by the other date fields. Like
        /// them, it holds DateTime.MinValue until assigned, so an unset date has to be recognized
        /// by comparing against that value.
        /// </summary>
        private System.DateTime m_dtCustomerDeliveryDate;
        
        private string m_sProjectName;
        
        private string m_sPONumber;
        
        private string m_sCPRNumber;

        private string m_sLineItemControlErrorMessage;
        
        private clsPOLineItem m_oPOLineItem;

        /// <summary>
        /// Hash codes of the line's state. m_bForceHashCodeChange and m_iFENMEROHashCodeID, declared
        /// further down, also affect them.
        /// </summary>
        private LineItemHashCodes m_oLineItemHashCode;

        private StopTypeEnum m_eStopType;

        private string m_sBOMXML;

        private bool m_bDeleted;

        private float m_fJambDepth;

        private bool m_bPreFinished;
        
        private float m_fRoughOpeningWidth;
        
        private float m_fRoughOpeningHeight;

        private MultiLevelBOMFlatList m_oCostInformation;

        private bool m_bDealerTaxableLocked;

        private bool m_bTaxableLocked;

        private short m_iFENMEROHashCodeID;

        private String m_sPKGeneratedLineID;

        private Guid m_gManufacturingBranchID;
        private Guid m_gShippingBranchID;
        
        private int m_iTaskID;

        /// <summary>
        /// The generic List&lt;string&gt; needs no casts on read, unlike the ArrayList fields, but
        /// it is still null until assigned.
        /// </summary>
        private List<string> alLineColors;

        private LineItemDrawingList m_lDrawings;

        private byte[] m_btSerializedDrawingPrimes;

        private byte[] m_btSpecialUnitDrawing;

        private string sDescription;

        private int iLeadTime;
        
        private int iPurchasingLeadTime;

        /// <summary>
        /// System.Drawing.Bitmap implements IDisposable and holds GDI+ resources. Replacing this
        /// reference without disposing the old bitmap leaves those resources to the finalizer.
        /// </summary>
        private Bitmap imDrawing;

        private Guid gShippingMethodID;
        
        private Guid gShippingZoneID;

        private float fLineItemQuantity;

        private bool bQuantityCanHaveDecimal;
        
        /// <summary>
        /// A float holds about seven significant digits. A fractional value such as 2.5 is stored
        /// exactly, but 0.1 is not: widened to double for arithmetic with the double price fields,
        /// 0.1f becomes 0.100000001490116.
        /// </summary>
        private float fQuantity;

        private string sRoom;
        
        private string sProductCode;
        
        private string sCategoryCode;
        
        private string sSeries;

        private DateTime dtLastModified;
        
        private DateTime dtOrderDate;

        private float fDPPositive;
        
        private float fDPNegative;
        
        private string sFamily;
        
        private string sUnitType;
        
        private string sCategory1;
        
        private string sCategory2;
        
        private string sCategory3;
        
        private string sCategory4;
        
        private string sCategory5;
        
        private string sIntegrationID;
        
        private float fWeight;
        
        private bool bSendToManufacturing;
        
        private DateTime m_dtLastRevisionDate;
        
        private AssemblyTypes m_eAssemblyType;

        private bool m_bIsPKGenerated;

        private bool m_bShowInPOView;

        private int iPurchasingStatus;

        private int iManufacturingStatus;

        private DateTime dtExpectedReleaseToManufacturingDate;

        private DateTime dtReleasedToManufacturingDate;

        private DateTime dtStartByDate;

        private DateTime dtExpectedPurchaseDate;

        private DateTime dtPurchaseDate;

        private DateTime dtShipDate;

        private DateTime dtDateRequested;

        private string m_sComment;

        private bool m_bMarkupPctSetByConfigurator;

        /// <summary>
        /// Percentages and amounts here use mixed precision. dMarkupPct is a double, while
        /// fTwoStepMarkupPct and fFreightPct are floats. Any rounding already in a float value
        /// carries into double arithmetic when the value is widened.
        /// </summary>
        private double dMarkupPct;

        private double dMarkupAmt;

        private double dDealerMarkupPct;

        private double dDealerMarkupAmt;

        private float fTwoStepMarkupPct;

        private float fTwoStepMarkupAmt;

        private double dFreightCharge;

        private float fFreightPct;

        private double dListPrice;

        private double dOriginalListPrice;

        private double dDealerPrice;

        private double dOriginalDealerPrice;

        private double dOverriddenDealerPrice;

        private bool bApplyDiscToOverriddenDealerPrice;

        private double m_dDealerQuotePrice;
        private double m_dCustomerListPriceService;
        /// <summary>
        /// Each bool lock and override flag starts false until set, so a new instance begins with
        /// every lock off.
        /// </summary>
        private bool m_bDealerQuotePriceLocked;
        private bool m_bCustomerListPriceLocked;
        private bool m_bDealerPriceLocked;
        private bool m_bCustomerPriceLocked;
        private bool m_bManufacturerPricingLocked;
        /// <summary>
        /// The price, extended price and cost fields are doubles defaulting to 0.0. A zero here
        /// cannot be told apart from a price that was never set, except by the separate flags such
        /// as bZeroPrice.
        /// </summary>
        private double m_dCustomerListPrice;
        private double m_dCustomerDiscountableAmount;

        private double dDealerExtendedPrice;

        private double dTwoStepPrice;

        private double dTwoStepExtendedPrice;

        private float fLaborBucketPct;

        private double dLaborBucketAmt;
        
        private bool bLaborTaxable;
        
        private bool bFreightTaxable;

        private double m_dOriginalCustomerPrice;

        private double dCustomerPrice;

        private double dCustomerExtendedPrice;

        private double dManufacturerPrice;

        private double dOriginalManufacturerPrice;

        private double dManufacturerExtendedPrice;

        private double dManufacturerCost;

        private double dManufacturerExtendedCost;

        private double dTax1;

        private double dTax2;

        private double dTax3;

        private double dTax4;

        private bool m_bTax3Frozen;

        private bool m_bTax4Frozen;

        private double dManufacturerFreight;

        private double dDealerFreight;

        private double dDealerMisc;

        private double dDealerHandling;

        private TaxCalculationTypes m_eDealerFreightTaxable;
        
        private TaxCalculationTypes m_eDealerMiscTaxable;

        private TaxCalculationTypes m_eDealerHandlingTaxable;

        private string sIntegrationData;

        private CanceledStatus canceled;

        private CanceledStatus m_eVendorIndependentCanceled;

        private bool bUpdateLine;
        
        private bool bCalculatePrice;

        private bool bOverrideDealerPrice;
        
        private bool bOverrideDealerDiscount;
        
        private bool bOverrideCustomerPrice;
        
        private bool bZeroPrice;

        private bool m_bIsLocked;

        private ProductionStatus productionstatus;

        private double fPackingCharge;

        private float fShippingVolume;

        private bool m_bPreventPricingChanges;

        private ExtraData extraDataClass;
        
        private string sSpecialOrderChangesDocument;

        private bool bSpecialOrderUnit;

        private bool bSpecialOrderApproval;
        
        private DateTime dtSpecialOrderExpireDate;

        private bool bSpecialOrderCanCopy;

        private string sSpecialOrderBOM;

        private string sSpecialOrderRouting;

        private string sSpecialOrderIntegrationData;

        private DateTime dtSpecialOrderApprovalDate;

        private SpecialOrderStatus eSpecialOrderStatus;

        private bool bSpecialUnitPricingSet;

        private DateTime dtSpecialOrderEmailSent;

        private bool bSpecialOrderOpened;

        private string sSpecialOrderChangesNotApproved;

        private bool bSpecialUnitDrawingSet;

        private DateTime dtSpecialOrderDate;

        private string sSpecialOrderAttachementFileName;

        private byte[] btSpecialOrderAttachmentData;
        
        private string[] sSpecialOrderAttachmentFileNameMulti;
        
        /// <summary>
        /// This is a jagged array: each inner byte array can have its own length and is null until
        /// assigned, even after the outer array has been created. The outer array is null until
        /// then as well.
        /// </summary>
        private byte[][] btSpecialOrderAttachmentDataMulti;

        private int m_iSpecialOrderStatusID;

        private SpecialOrderWorkStatuses m_eSpecialOrderWorkStatus;

        private SpecialOrderSchedulingTypes m_eSpecialOrderSchedulingType;

        private bool m_bSpecialOrderQuantityReapproval;

        private string m_sSpecialOrderExtraFieldsXml;

        private string m_sPKNotes;

        private bool m_bSpecialOrderProcessComplete;

        private int m_iSpecialOrderStatusIDOriginal;

        private string m_sSpecialOrderCustomField1;

        private string m_sSpecialOrderCustomField2;

        private int iNumber;

        private int iOrigNumber;

        private int iSaveToServerOrigNumber;

        private bool bRushOrder;
        
        private DateTime m_dtStartQuoteDate;
        
        private DateTime m_dtStartOrderDate;
        
        private DateTime m_dtStartShipDate;

        private DateTime m_dtStopQuoteDate;

        private DateTime m_dtStopOrderDate;
        
        private DateTime m_dtStopShipDate;

        private bool m_isBackordered;

        private string m_sDescriptionXML;

        private string m_sLINotes;
        
        private float m_fMaximumQty;
        
        private int m_iCustomLineType = 0;
        
        private int m_iPartNumber = 0;
        
        private int m_iProductTypeID = 0;
        
        private int m_iReasonCode = 0;
        
        private int m_iResponsibilityCode = 0;
        
        private string m_sRefOrderNum;
        
        private string m_sRefSequenceNum;
        
        private string m_sRefSpacerNum;
        
        private string m_sRefItemNum;
        
        private DateTime m_dtReasonDate;
        
        private float m_fPriceAdjustmentPct;
        
        private bool m_bCreatedByInternalUser;
        private bool m_bIsManagedAccessory;
        private string m_sManagedAccessoryCode;
        private List<String> m_oManagedAccessoryCodeList;
        private LineItemManagedAccessoryInformationList m_oManagedAccessoryInformationList;
        private bool m_bPackageSeparate;
        
        private bool m_bLockOutServiceFlag;
        private bool m_bNeedsCustomColor;
        private string m_sCustomColorType;
        private ColorCode m_oColorCode;
        private bool m_bCanHaveServiceCharge;
        private int m_iLineLevel;
        private double m_dServiceCharge;
        private string m_sGLCode;
        
        private double m_dRestockPct;
        
        private Guid m_gSourceLineItem;
        
        private int m_iSeqID;

        private Installable m_oInstallable;

        private int m_iOSMCount;
        
        private bool m_bIsDoor;
        
        private bool m_bIsScreen;
        
        private DelayedReleaseStatus m_eDelayedReleaseStatus;
        
        private double m_dInstallationCharge;

        /// <summary>
        /// These four doubles also default to 0.0, so before they are first assigned they read as
        /// zero prices, not as missing values.
        /// </summary>
        private double m_dCachedCustomerExtendedPrice;
        private double m_dCachedCustomerPrice;
        private double m_dCachedCustomerListPrice;
        private double m_dCachedDealerQuotePrice;
        
        private DateTime m_dtLastRepriceDate;
        
        private bool m_bHasHadPrimesLoaded;
        
        private string m_sCustomTextField1;
        
        private bool m_bAccIsDirty;
        
        /// <summary>
        /// The surtax total is a decimal, unlike the double price fields. C# has no implicit
        /// conversion between decimal and double, so combining them requires an explicit cast,
        /// which can round the value.
        /// </summary>
        private decimal m_mTotalSurtaxAmt;
        
        private bool m_bForceHashCodeChange;
        
        private bool m_bSpecialOrderApprovalSaved;
        
        private bool m_bOnceApprovedSpecialOrder;
        
        private Guid m_gPriceChangeType;
        
        private bool m_bManufacturingNotRequired;
        private LineItemTouchTimeList m_lTouchTimes;
        private LineItemWarrantyList m_lWarranties;
        private bool m_bHasPKCustomSetupCharge;
        private bool m_bUseLinealFeet;
        private UserContexts m_iUserContext;
        private ChargeList m_oInstallationCharges;
        private LineItemLockType m_oLockType;
        private bool m_bWorkOrderPricingAdjusted;
        private bool m_bProducCodeLocked;
        
        private bool m_bHiddenLine;
        
            /// <summary>
            /// Unlike the other numeric fields, the multiplier starts at 1 instead of the float
            /// default of 0. Multiplying a value by 1 leaves it unchanged, whereas 0 would zero it.
            /// </summary>
            private float m_fMultiplier = 1;
            
            private bool m_bIndependentCustomerPrice;
            
            private LineItemRetentionList m_lRetentions;
            
        private LineItemHeldItemList m_lHeldItems;
            
        private int m_iTax1ClientsTaxCodeID;
        
        private int m_iTax2ClientsTaxCodeID;
        
        private int m_iTax3ClientsTaxCodeID;
        
        private int m_iTax4ClientsTaxCodeID;

        private bool m_bInvoiceable;
        
        private bool m_bSuppressPrint;
        
        /// <summary>
        /// Unlike the float quantity fields, this quantity is a double. Comparing it with a float
        /// widens the float first, so 0.1f widened to double does not equal 0.1, and an equality
        /// check between them fails.
        /// </summary>
        private double m_dContractAdjustedQuantity;
        
        private float m_fFrameHeight;
        
        private float m_fFrameWidth;
    }
}
