/*
 * Holds the per-line properties of a quotation line item: special-order status, product-group date
 * windows, managed accessories, custom colour, client stock unit, surtax and four tax code IDs.
 * Most members are pass-throughs to backing fields, and many are tagged with DealerXMLExport under
 * an export name. A few carry logic. IsSpecialOrderProcessComplete and InvalidLine walk the child
 * LineItems tree recursively. ApplyClientSKU sets a stock unit on this line and clears it on every
 * descendant. The CustomColor setter writes a note onto the attached POLineItem, and RestockPct
 * and TotalSurtaxAmt round values as they are stored.
 */
using System;
using System.Collections.Generic;
using StockUnitDescription = ZALDETIA.CommonLibrary.StockUnits.StockUnitDescription;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem
        : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        #region public properties

        /// <summary>
        /// Exported under the name SpecialOrderStatusID; the same attribute pattern of three flags
        /// plus a name marks each exported property below. The getter and setter do no validation.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderStatusID")]
        public int SpecialOrderStatusID
        {
            get
            {
                return m_iSpecialOrderStatusID;
            }
            set
            {
                m_iSpecialOrderStatusID = value;
            }
        }
        [DealerXMLExport(true, false, false, "SpecialOrderWorkStatus")]
        public SpecialOrderWorkStatuses SpecialOrderWorkStatus
        {
            get
            {
                return m_eSpecialOrderWorkStatus;
            }
            set
            {
                m_eSpecialOrderWorkStatus = value;
            }
        }
        [DealerXMLExport(true, false, false, "SpecialOrderSchedulingType")]
        public SpecialOrderSchedulingTypes SpecialOrderSchedulingType
        {
            get
            {
                return m_eSpecialOrderSchedulingType;
            }
            set
            {
                m_eSpecialOrderSchedulingType = value;
            }
        }
        [DealerXMLExport(true, false, false, "SpecialOrderQuantityReapproval")]
        public bool SpecialOrderQuantityReapproval
        {
            get
            {
                return m_bSpecialOrderQuantityReapproval;
            }
            set
            {
                m_bSpecialOrderQuantityReapproval = value;
            }
        }
        /// <summary>
        /// Stored as given; nothing here parses or checks the XML text, so a null or malformed
        /// value is kept unchanged.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderExtraFieldsXml")]
        public string SpecialOrderExtraFieldsXml
        {
            get
            {
                return m_sSpecialOrderExtraFieldsXml;
            }
            set
            {
                m_sSpecialOrderExtraFieldsXml = value;
            }
        }
        [DealerXMLExport(true, false, false, "PKNotes")]
        public string PKNotes
        {
            get { return m_sPKNotes; }
            set { m_sPKNotes = value; }
        }
        /// <summary>
        /// Gets its result by checking this line's own flag first; an incomplete line returns false
        /// without looking at children. With recursive true, each child is checked with recursive
        /// true as well, so the whole subtree is visited depth-first and the first incomplete
        /// descendant returns false. Example: the parent is complete and one grandchild is not; the
        /// call returns false with true but true with false. A complete line with an empty
        /// LineItems returns true either way.
        /// </summary>
        public bool IsSpecialOrderProcessComplete(bool recursive)
        {
            if (!SpecialOrderProcessComplete)
                return false;
            else
            {
                if (recursive)
                {
                    foreach (clsLineItem theLine in LineItems)
                    {
                        if (!theLine.IsSpecialOrderProcessComplete(true))
                            return false;
                    }
                    return true;
                }
                else
                    return true;
            }
        }
        /// <summary>
        /// This is the single-line flag that IsSpecialOrderProcessComplete reads; setting it does
        /// not change any child line.
        /// </summary>
        public bool SpecialOrderProcessComplete
        {
            get
            {
                return m_bSpecialOrderProcessComplete;
            }
            set
            {
                m_bSpecialOrderProcessComplete = value;
            }
        }

        /// <summary>
        /// Kept separately from SpecialOrderStatusID; neither setter copies its value to the other,
        /// so callers must set both if they need them to match.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderStatusIDOriginal")]
        public int SpecialOrderStatusIDOriginal
        {
            get
            {
                return m_iSpecialOrderStatusIDOriginal;
            }
            set
            {
                m_iSpecialOrderStatusIDOriginal = value;
            }
        }
        [DealerXMLExport(true, false, false, "SpecialOrderCustomField1")]
        public string SpecialOrderCustomField1
        {
            get
            {
                return m_sSpecialOrderCustomField1;
            }
            set
            {
                m_sSpecialOrderCustomField1 = value;
            }
        }
        [DealerXMLExport(true, false, false, "SpecialOrderCustomField2")]
        public string SpecialOrderCustomField2
        {
            get
            {
                return m_sSpecialOrderCustomField2;
            }
            set
            {
                m_sSpecialOrderCustomField2 = value;
            }
        }

        /// <summary>
        /// InvalidLine treats DateTime.MinValue in a start or stop date as unset. When either date
        /// of a stage's pair is MinValue, that stage's window is not checked at all.
        /// </summary>
        public DateTime StartShipDate
        {
            get { return m_dtStartShipDate; }
            set { m_dtStartShipDate = value; }
        }

        public DateTime StopQuoteDate
        {
            get { return m_dtStopQuoteDate; }
            set { m_dtStopQuoteDate = value;  }
        }

        public DateTime StopOrderDate
        {
            get { return m_dtStopOrderDate; }
            set { m_dtStopOrderDate = value;     }
        }

        public DateTime StopShipDate
        {
            get { return m_dtStopShipDate; }
            set { m_dtStopShipDate = value; }
        }

        public string DescriptionXML
        {
            get { return m_sDescriptionXML; }
            set { m_sDescriptionXML = value; }
        }

        [DealerXMLExport(true, false, true, "Backordered")]
        public bool Backordered
        {
            get { return m_isBackordered; }
            set { m_isBackordered = value; }
        }

        /// <summary>
        /// Derived, read-only flag. It is true only when m_fMaximumQty is strictly greater than
        /// zero, so zero and negative values both mean no maximum.
        /// </summary>
        public bool MaximumQtyEnabled
        {
            get
            {
                if (m_fMaximumQty > 0)
                    return true;

                return false;
            }
        }

        [DealerXMLExport(true, false, false, "CreatedByInternalUser")]
        public bool CreatedByInternalUser
        {
            get { return m_bCreatedByInternalUser; }
            set { m_bCreatedByInternalUser = value; }
        }

        [DealerXMLExport(true, false, false, "IsManagedAccessory")]
        public bool IsManagedAccessory
        {
            get { return m_bIsManagedAccessory; }
            set { m_bIsManagedAccessory = value; }
        }

        [DealerXMLExport(true, false, false, "ManagedAccessoryCode")]
        public string ManagedAccessoryCode
        {
            get { return m_sManagedAccessoryCode; }
            set { m_sManagedAccessoryCode = value; }
        }

        [DealerXMLExport(true, false, false, "ManagedAccessoryCode")]
        public System.Collections.Generic.List<string> ManagedAccessoryCodeList
        {
            get { return m_oManagedAccessoryCodeList; }
            set { m_oManagedAccessoryCodeList = value; }
        }

        [DealerXMLExport(true, false, false, "ManagedAccessoryInformationList")]
        public LineItemManagedAccessoryInformationList ManagedAccessoryInformationList
        {
            get { return m_oManagedAccessoryInformationList; }
            set { m_oManagedAccessoryInformationList = value; }
        }

        [DealerXMLExport(true, false, false, "PackageSeparate")]
        public bool PackageSeparate
        {
            get { return m_bPackageSeparate; }
            set { m_bPackageSeparate = value; }
        }
        [DealerXMLExport(true, false, false, "LockOutServiceFlag")]
        public bool LockOutServiceFlag
        {
            get { return m_bLockOutServiceFlag; }
            set { m_bLockOutServiceFlag = value; }

        }
        [DealerXMLExport(true, false, false, "NeedsCustomColor")]
        public bool NeedsCustomColor
        {
            get { return m_bNeedsCustomColor; }
            set { m_bNeedsCustomColor = value; }
        }
        [DealerXMLExport(true, false, false, "CustomColorType")]
        public string CustomColorType
        {
            get { return m_sCustomColorType; }
            set { m_sCustomColorType = value; }
        }
        [DealerXMLExport(false, false, false, "NeedsCustomColor")]
        public ColorCode CustomColor
        {
            get { return m_oColorCode; }
            // Stores the colour first, then updates the note only when a PO line is attached and
            // its POLineItemID is not Guid.Empty. A colour with ID -1 clears SpecialNotesSystem.
            // Any other colour writes the type, code and description joined by single spaces, e.g.
            // type "Exterior", code "C12", description "White" gives "Exterior C12 White". The
            // type is read from m_sCustomColorType at this moment, so CustomColorType must be set
            // before CustomColor for the note to include it.
            set
            {
                m_oColorCode = value;
                // When a saved PO line exists, value must not be null, because its ID is read
                // right after the null check on POLineItem.
                if (POLineItem != null && POLineItem.POLineItemID != Guid.Empty)
                {
                    if (m_oColorCode.ID == -1)
                        POLineItem.SpecialNotesSystem = "";
                    else
                        POLineItem.SpecialNotesSystem = m_sCustomColorType + " " + m_oColorCode.Code + " " + m_oColorCode.Description;
                }
            }
        }
        [DealerXMLExport(true, false, false, "CanHaveServiceCharge")]
        public bool CanHaveServiceCharge
        {
            get { return m_bCanHaveServiceCharge; }
            set { m_bCanHaveServiceCharge = value; }
        }
        [DealerXMLExport(true, false, false, "LineLevel")]
        public int LineLevel
        {
            get { return m_iLineLevel; }
            set { m_iLineLevel = value; }
        }
        [DealerXMLExport(true, false, false, "GLCode")]
        public string GLCode
        {
            get { return m_sGLCode; }
            set { m_sGLCode = value; }
        }
        /// <summary>
        /// Rounding happens on every set, so the stored value may differ from what was assigned.
        /// </summary>
        [DealerXMLExport(true, false, false, "RestockPct")]
        public double RestockPct
        {
            get { return m_dRestockPct; }
            set
            {
                // A precision of -1 turns rounding off. Otherwise the value is rounded to that
                // many decimals with midpoints away from zero; with precision 0, 2.5 becomes 3
                // rather than the banker's 2.
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_dRestockPct = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dRestockPct = value;
            }
        }
        [DealerXMLExport(true, false, false, "SourceLineItem")]
        public Guid SourceLineItem
        {
            get { return m_gSourceLineItem; }
            set { m_gSourceLineItem = value; }
        }
        /// <summary>
        /// Auto-property exported under the name BackorderSourceLineItem, which differs from the
        /// property name BackorderSource.
        /// </summary>
        [DealerXMLExport(true, false, false, "BackorderSourceLineItem")]
        public Guid BackorderSource { get; set; }

        [DealerXMLExport(true, false, false, "InstallationCharge")]
        public double InstallationCharge
        {
            get { return m_dInstallationCharge; }
            set { m_dInstallationCharge = value; }
        }
        [DealerXMLExport(true, false, false, "Installable")]
        public Installable Installable
        {
            get { return m_oInstallable; }
            set { m_oInstallable = value; }
        }
        [DealerXMLExport(true, false, false, "OSMCount")]
        public int OSMCount
        {
            get { return m_iOSMCount; }
            set { m_iOSMCount = value; }
        }
        [DealerXMLExport(true, false, true, "IsScreen")]
        public bool IsScreen
        {
            get { return m_bIsScreen; }
            set { m_bIsScreen = value; }
        }
        [DealerXMLExport(true, false, true, "IsDoor")]
        public bool IsDoor
        {
            get { return m_bIsDoor; }
            set { m_bIsDoor = value; }
        }
        [DealerXMLExport(true, false, false, "DelayedReleaseStatus")]
        public DelayedReleaseStatus DelayedReleaseStatus
        {
            get { return m_eDelayedReleaseStatus; }
            set { m_eDelayedReleaseStatus = value; }
        }
        [DealerXMLExport(true, true, true, "SeqID")]
        public int SeqID
        {
            get { return m_iSeqID; }
            set { m_iSeqID = value; }
        }

        public bool HasHadPrimesLoaded
        {
            get { return m_bHasHadPrimesLoaded; }
            set { m_bHasHadPrimesLoaded = value; }
        }
        [DealerXMLExport(true, false, false, "CustomTextField1")]
        public string CustomTextField1
        {
            get { return m_sCustomTextField1; }
            set { m_sCustomTextField1 = value; }
        }
        /// <summary>
        /// ClientSKUID and ClientSKUVersion are kept in step with ClientSKU by ApplyClientSKU;
        /// assigning any of the three directly does not update the other two.
        /// </summary>
        [DealerXMLExport(true, false, false, "ClientSKUID")]
        public int ClientSKUID { get; set; }

        [DealerXMLExport(true, false, false, "ClientSKUVersion")]
        public int ClientSKUVersion { get; set; }

        [DealerXMLExport(false, false, false, "ClientSKU")]
        public StockUnitDescription ClientSKU { get; set; }

        /// <summary>
        /// Copies a stock unit from the client to the line item
        /// </summary>
        public void ApplyClientSKU(StockUnitDescription SKU)
        {
            ClientSKU = SKU;
            // A null SKU resets both the ID and the version to 0. Otherwise they are copied from
            // the SKU's SKUID and Version.
            if (SKU == null)
            {
                ClientSKUID = 0;
                ClientSKUVersion = 0;
            }
            else
            {
                ClientSKUID = SKU.SKUID;
                ClientSKUVersion = SKU.Version;
            }
            // Each child gets ApplyClientSKU(null), which in turn clears its own children. The
            // result is that the whole subtree below this line holds no client SKU and has its ID
            // and version set to 0.
            foreach (clsLineItem OI in LineItems)
                OI.ApplyClientSKU(null);
        }

        public bool AccIsDirty
        {
            get { return m_bAccIsDirty; }
            set { m_bAccIsDirty = value; }
        }
        public bool ForceHashCodeChange
        {
            get { return m_bForceHashCodeChange; }
            set { m_bForceHashCodeChange = value; }
        }
        [DealerXMLExport(true, false, false, "TotalSurtaxAmount")]
        public decimal TotalSurtaxAmt
        {
            get
            {
                return m_mTotalSurtaxAmt;
            }
            set
            {
                // Rounded to two decimals with midpoints away from zero, so 10.125m is stored as
                // 10.13 rather than 10.12. Decimal arithmetic keeps that midpoint exact.
                m_mTotalSurtaxAmt = Math.Round(value, 2, MidpointRounding.AwayFromZero);
            }
        }
        [DealerXMLExport(true, false, false, "ManufacturingNotRequired")]
        public bool ManufacturingNotRequired
        {
            get { return m_bManufacturingNotRequired; }
            set { m_bManufacturingNotRequired = value; }
        }
        [DealerXMLExport(true, false, false, "TouchTimes")]
        public LineItemTouchTimeList TouchTimes
        {
            get { return m_lTouchTimes; }
            set { m_lTouchTimes = value; }
        }
        [DealerXMLExport(true, false, false, "Warranties")]
        public LineItemWarrantyList Warranties
        {
            get { return m_lWarranties; }
            set { m_lWarranties = value; }
        }
        /// <summary>
        /// Marked obsolete with the error flag set, so any reference to it fails to compile. The
        /// getter returns true only for the Blank and Part configurator types.
        /// </summary>
        [Obsolete("Use clsLineItemMaster.Branded", true)]
        public bool Branded
        {
            get
            {
                switch (configuratorType)
                {
                    case ConfiguratorTypes.Blank:
                    case ConfiguratorTypes.Part:
                        return true;
                    default:
                        return false;
                }
            }
        }
        [DealerXMLExport(true, false, false, "HasPKCustomSetupCharge")]
        public bool HasPKCustomSetupCharge
        {
            get
            {
                return m_bHasPKCustomSetupCharge;
            }
            set
            {
                m_bHasPKCustomSetupCharge = value;
            }
        }

        [DealerXMLExport(true, false, false, "UseLinealFeet")]
        public bool UseLinealFeet
        {
            get
            {
                return m_bUseLinealFeet;
            }
            set
            {
                m_bUseLinealFeet = value;
            }
        }

        public bool InvalidLine(bool UseProductGroupDates, ProductGroupStages ePGStage)
        {
            bool bInvalid = false;
            // When product-group dates are disabled, the method returns false at once, and child
            // lines are not examined.
            if (!UseProductGroupDates)
                return bInvalid;
            // Only the window for the requested stage is checked. A stage value outside Quote,
            // Order and Ship skips the date checks and goes straight to the children.
            switch (ePGStage)
            {
                case ProductGroupStages.Quote:
                    // The non-short-circuit & evaluates both comparisons, but the result is the
                    // same as with &&. Both dates must be set before the window is tested.
                    if (StartQuoteDate != DateTime.MinValue & StopQuoteDate != DateTime.MinValue)
                    {
                        // The window includes both ends: start equal to today and stop equal to
                        // today is valid. DateTime.Today is midnight, local time, so a start date
                        // with a later time of day today counts as in the future and makes the
                        // line invalid. A stop date at any time today stays valid.
                        if (StartQuoteDate > DateTime.Today || StopQuoteDate < DateTime.Today)
                            bInvalid = true;
                    }
                    break;
                case ProductGroupStages.Order:
                    // Same rule as the quote window, applied to the order dates. Example:
                    // StartOrderDate tomorrow and StopOrderDate next month makes the line invalid
                    // today.
                    if (StartOrderDate != DateTime.MinValue & StopOrderDate != DateTime.MinValue)
                    {
                        if (StartOrderDate > DateTime.Today || StopOrderDate < DateTime.Today)
                            bInvalid = true;
                    }
                    break;
                case ProductGroupStages.Ship:
                    // Same rule applied to the ship dates declared above.
                    if (StartShipDate != DateTime.MinValue & StopShipDate != DateTime.MinValue)
                    {
                        if (StartShipDate > DateTime.Today || StopShipDate < DateTime.Today)
                            bInvalid = true;
                    }
                    break;
            }

            // Children are checked only when this line passed. Each child call uses the same flag
            // and stage and recurses into its own children. The loop stops at the first invalid
            // descendant, so the method returns true if any line in the subtree is outside its
            // window.
            if (bInvalid == false)
            {
                foreach (clsLineItem theLine in LineItems)
                {
                    bInvalid = theLine.InvalidLine(UseProductGroupDates, ePGStage);
                    if (bInvalid)
                        break;
                }
            }
            return bInvalid;
        }

        /// <summary>
        /// Stores a UserContexts value as given. Nothing in this property reads or changes other
        /// state.
        /// </summary>
        [DealerXMLExport(true, false, false, "UserContext")]
        public UserContexts UserContext
        {
            get { return m_iUserContext; }
            set { m_iUserContext = value; }
        }

        [DealerXMLExport(true, false, false, "InstallationCharges")]
        public ChargeList InstallationCharges
        {
            get { return m_oInstallationCharges; }
            set { m_oInstallationCharges = value; }
        }
        [DealerXMLExport(true, false, false, "LockType")]
        public LineItemLockType LockType
        {
            get { return m_oLockType; }
            set { m_oLockType = value; }
        }

        [DealerXMLExport(true, false, false, "WorkOrderPricingAdjusted")]
        public bool WorkOrderPricingAdjusted
        {
            get { return m_bWorkOrderPricingAdjusted; }
            set { m_bWorkOrderPricingAdjusted = value; }
        }

        public bool ProductCodeLocked
        {
            get { return m_bProducCodeLocked; }
            set { m_bProducCodeLocked = value; }
        }

        public bool HiddenLine
        {
            get { return m_bHiddenLine; }
            set { m_bHiddenLine = value; }
        }

        public float Multiplier
        {
            get { return m_fMultiplier; }
            set { m_fMultiplier = value; }
        }

        public bool IndependentCustomerPrice
        {
            get { return m_bIndependentCustomerPrice; }
            set { m_bIndependentCustomerPrice = value; }
        }

        public LineItemRetentionList Retentions
        {
            get { return m_lRetentions; }
            set { m_lRetentions = value; }
        }

        public LineItemHeldItemList HeldItems
        {
            get { return m_lHeldItems; }
            set { m_lHeldItems = value; }
        }
        #region 4 TaxCodes Per Line

        /// <summary>
        /// Four independent client tax code IDs, each exported under its own name. No setter checks
        /// them against each other or against a range.
        /// </summary>
        [DealerXMLExport(true, false, false, "Tax1ClientsTaxCodeID")]
        public int Tax1ClientsTaxCodeID
        {
            get { return m_iTax1ClientsTaxCodeID; }
            set { m_iTax1ClientsTaxCodeID = value; }
        }
        [DealerXMLExport(true, false, false, "Tax2ClientsTaxCodeID")]
        public int Tax2ClientsTaxCodeID
        {
            get { return m_iTax2ClientsTaxCodeID; }
            set { m_iTax2ClientsTaxCodeID = value; }
        }
        [DealerXMLExport(true, false, false, "Tax3ClientsTaxCodeID")]
        public int Tax3ClientsTaxCodeID
        {
            get { return m_iTax3ClientsTaxCodeID; }
            set { m_iTax3ClientsTaxCodeID = value; }
        }
        [DealerXMLExport(true, false, false, "Tax4ClientsTaxCodeID")]
        public int Tax4ClientsTaxCodeID
        {
            get { return m_iTax4ClientsTaxCodeID; }
            set { m_iTax4ClientsTaxCodeID = value; }
        }

        #endregion
        /// <summary>
        /// Plain flag with no side effects; other state does not change when it is set.
        /// </summary>
        [DealerXMLExport(true, false, false, "Invoiceable")]
        public bool Invoiceable
        {
            get { return m_bInvoiceable; }
            set { m_bInvoiceable = value; }
        }

        public bool PrintSuppressFlag
        {
            get { return m_bSuppressPrint; }
            set { m_bSuppressPrint = value; }
        }

        public double ContractAdjustedQuantity
        {
            get { return m_dContractAdjustedQuantity; }
            set { m_dContractAdjustedQuantity = value; }
        }
        #endregion

        /// <summary>
        /// Auto-properties with no backing fields and no DealerXMLExport attribute. They keep the
        /// default values of their types until assigned.
        /// </summary>
        public bool PKPreFinished { get; set; }
        public string PackageNumber { get; set; }
        public string PackageName { get; set; }
        public string EDIString { get; set; }
        public bool ExtendedInstallWarranty { get; set; }
        public bool PKExtendedInstallWarranty { get; set; }
        public bool SpecialOrderGlass { get; set; }
        public bool SpecialOrderWoodType { get; set; }
        public bool SpecialOrderSize { get; set; }
        public bool SpecialOrderGrilles { get; set; }
        public bool SpecialOrderAccessory { get; set; }
        public bool SpecialOrderOther { get; set; }
        /// <summary>
        /// Nullable, so an unset lead time can be told apart from an explicit lead time of zero.
        /// </summary>
        public int? SpecialOrderLeadTime { get; set; }
        public CustomerPricingOptions CustomerPricingOption { get; set; }
    }
}
