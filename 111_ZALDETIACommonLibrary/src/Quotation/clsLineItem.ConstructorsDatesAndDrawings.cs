/*
 * Sets up a quotation line item and rolls values up through its tree of child line items. The
 * parameterless constructor gives every field a default or a sentinel. The setup-charge
 * constructor runs it first and then copies pricing and tax values across. Most other methods
 * recurse through LineItems: the date getters return the earliest end date or the latest start
 * date found in the subtree, and price caching takes a snapshot of four quote prices and later
 * writes them back. The drawing methods number each unit drawing from one shared counter so that
 * later calls can find them by that number. The drawing bitmap is guarded by m_oLock and is only
 * handed out or taken in as a copy.
 */
#region Using Statements

using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using Ionic.Zip;
#endregion

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    ///   Summary description for clsLineItem.
    /// </summary>
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {

        #region Constructor

        /// <summary>
        /// Gives every field a default so that a fresh line item never holds null collections.
        /// Unset dates are DateTime.MinValue, which the rollup getters below treat as "no date".
        /// Several numeric fields start at -1 instead of 0, so code that reads them can tell "never
        /// set" apart from a real zero.
        /// </summary>
        public clsLineItem()
        {
            // Each new line gets its own identity. Copies built with this constructor therefore
            // never share an ID with their source unless it is assigned afterwards.
            gLineItemID = Guid.NewGuid();
            m_fFrameHeight = 0;
            m_fFrameWidth = 0;
            m_oPOLineItem = new clsPOLineItem();
            m_alLineItems = new LineItemList();
            sLineItemName = CommonLibraryResources.Strings.Unassigned;
            //Last Revision Date
            LastRevisionDate = DateTime.MinValue;
            //Is PK Generate
            IsPKGenerated = false;
            m_eAssemblyType = AssemblyTypes.ManufacturerAssembled;
            lLineItemOrder = 0;
            m_sPKGeneratedLineID = string.Empty;
            SentToBackendSystem = false;
            m_gManufacturingBranchID = Guid.Empty;
            m_gShippingBranchID = Guid.Empty;
            m_btSpecialUnitDrawing = null;
            m_btSerializedDrawingPrimes = null;
            Description = "";
            m_sBOMXML = "";
            // LeadTimeComplete compares against this sentinel, so a new window-and-door line
            // counts as incomplete until a lead time is written.
            LeadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
            PurchasingLeadTime = LeadTimeStatic.LEAD_TIME_NOT_CALCULATED;
            Quantity = 0.0F;
            fLineItemQuantity = 0.0F;
            QuantityCanHaveDecimal = false;
            //Set sLocation and sShippingTag in Hybrid Quote
            Room = "";
            ProductCode = "";
            CategoryCode = "";
            RefOrderNum = "";
            RefItemNum = "";
            RefSpacerNum = "";
            RefSequenceNum = "";
            //Set Error Message
            m_sLineItemControlErrorMessage = "";
            m_bMarkupPctSetByConfigurator = false;
            dMarkupPct = 0;
            //Set Error Message End
            dMarkupAmt = 0.0;
            dFreightCharge = 0.0;
            canceled = CanceledStatus.False;
            m_eVendorIndependentCanceled = CanceledStatus.False;
            ShippingVolume = 0.0F;
            imDrawing = null;

            // Set the default preference setting to show In PO display line
            bMarginPreferencesSet = false;
            m_bShowInPOView = true;

            m_sUnitDrawingHashCode = "";
            m_iUnitDrawingHashCheckDigit = 0;
            m_bUnitDrawingSerialize = true;

            m_oLineItemHashCode = new LineItemHashCodes(null);

            m_dtCustomerDeliveryDate = DateTime.MinValue;

            m_sComment = "";

            m_iTaskID = 0;

            //v7.1 From SO
            m_sProjectName = "";
            m_sPONumber = "";
            m_sCPRNumber = "";

            // Pricing
            fTwoStepMarkupPct = 0.0F;
            fTwoStepMarkupAmt = 0.0F;
            dListPrice = 0.0F;
            dOriginalListPrice = 0.0f;
            dDealerPrice = 0.0f;
            dDealerExtendedPrice = 0.0f;
            dOriginalDealerPrice = 0.0f;
            dOverriddenDealerPrice = 0.0;
            bApplyDiscToOverriddenDealerPrice = true;
            dTwoStepExtendedPrice = 0.0f;
            dTwoStepPrice = 0.0f;
            m_dtLastRepriceDate = DateTime.MinValue;
            dCustomerExtendedPrice = 0.0f;
            dCustomerPrice = 0.0f;
            m_dOriginalCustomerPrice = 0.0f;
            dManufacturerPrice = 0.0f;
            dManufacturerExtendedPrice = 0.0f;
            dOriginalManufacturerPrice = 0.0f;
            // Both DP values start at -1 rather than 0, and the DPPositive and DPNegative
            // properties return them unchanged.
            fDPPositive = -1.0F;
            fDPNegative = -1.0F;
            dTax1 = 0.0F;
            dTax2 = 0.0F;
            dManufacturerFreight = 0.0F;
            dManufacturerCost = 0.0f;
            dManufacturerExtendedCost = 0.0f;
            m_fPriceAdjustmentPct = 0.0F;
            m_dDealerQuotePrice = 0.0f;
            m_dCustomerListPriceService = 0.0f;
            m_bDealerQuotePriceLocked = false;
            m_bCustomerListPriceLocked = false;
            m_bDealerPriceLocked = false;
            m_bCustomerPriceLocked = false;
            m_bManufacturerPricingLocked = false;
            m_bIsLocked = false;
            productionstatus = ProductionStatus.None;

            // Special Order Variable
            specialOrderStatus = SpecialOrderStatus.None;

            //extra data class
            extraDataClass = new ExtraData(string.Empty);

            //Touch Quote
            TouchQuote = new TouchQuoteLineItemData();

            //Seperate Packing
            fPackingCharge = -1;

            //Five additional drawing
            m_lDrawings = new LineItemDrawingList(0);

            ConfigurationStatus = CommonLibrary.ConfigurationStatus.None;
            sWarehouse = "";
            Series = "";

            // Special Orders
            SpecialOrderApproval = false;
            SpecialOrderBOM = "";
            SpecialOrderCanCopy = true;
            SpecialOrderChangesDocument = "";
            SpecialOrderChangesInternalNotes = string.Empty;
            SpecialOrderIntegrationData = "";
            SpecialOrderRouting = "";
            SpecialOrderChangesNotApproved = "";
            SpecialOrderUnit = false;
            SpecialUnitPricingSet = false;
            SpecialOrderOpened = false;
            SpecialOrderExpireDate = DateTime.MinValue;
            SpecialOrderApprovalDate = DateTime.MinValue;
            SpecialOrderEmailSent = DateTime.MinValue;
            dtSpecialOrderDate = DateTime.MinValue;
            SpecialUnitDrawingSet = false;
            SpecialOrderAttachementFileName = null;
            SpecialOrderAttachmentData = null;
            SpecialOrderAttachmentFileNameMulti = null;
            SpecialOrderAttachmentDataMulti = null;
            m_iSpecialOrderStatusID = 0;
            m_eSpecialOrderWorkStatus = SpecialOrderWorkStatuses.None;
            m_eSpecialOrderSchedulingType = SpecialOrderSchedulingTypes.None;
            m_bSpecialOrderQuantityReapproval = false;
            m_sSpecialOrderExtraFieldsXml = "";
            m_sPKNotes = "";
            m_bSpecialOrderProcessComplete = false;
            m_iSpecialOrderStatusIDOriginal = 0;
            m_sSpecialOrderCustomField1 = string.Empty;
            m_sSpecialOrderCustomField2 = string.Empty;
            //V7.2
            m_sCustomTextField1 = string.Empty;
            ClientSKUID = 0;
            ClientSKUVersion = 0;
            ClientSKU = null;
            PurchasingStatus = 0;
            ManufacturingStatus = 0;
            ExpectedReleaseToManufacturingDate = DateTime.MinValue;
            ReleasedToManufacturingDate = DateTime.MinValue;
            StartByDate = DateTime.MinValue;
            ExpectedPurchaseDate = DateTime.MinValue;
            PurchaseDate = DateTime.MinValue;
            IntegrationData = "";

            // Order Data
            ShipDate = DateTime.MinValue;
            DateInvoiced = DateTime.MinValue;
            DateShipped = DateTime.MinValue;
            LastModified = DateTime.MinValue;
            OrderDate = DateTime.MinValue;

            dTax3 = 0.0F;
            dTax4 = 0.0F;

            m_bTax3Frozen = false;
            m_bTax4Frozen = false;

            dDealerFreight = 0.0f;
            dDealerMisc = 0.0f;
            dDealerHandling = 0.0f;

            m_eDealerFreightTaxable = TaxCalculationTypes.No;
            m_eDealerMiscTaxable = TaxCalculationTypes.No;
            m_eDealerHandlingTaxable = TaxCalculationTypes.No;
            ChildLineItemVisible = VisibleFlag.NotSet;
            CustomLineItemControlVisibility = true;
            fFreightPct = 0.0F;
            dLaborBucketAmt = 0.0F;
            fLaborBucketPct = 0.0F;
            LaborTaxable = false;
            FreightTaxable = false;
            UpdateLine = false;
            CalculatePrice = false;
            OverrideDealerPrice = false;
            OverrideDealerDiscount = false;
            bOverrideCustomerPrice = false;
            bZeroPrice = false;
            // Number and both of its original-number copies start at 1, so a fresh line matches
            // its saved numbering until renumbered.
            Number = 1;
            OrigNumber = 1;
            SaveToServerOrigNumber = 1;
            btLimitations = null;
            Family = "";
            UnitType = "";
            Category1 = "";
            Category2 = "";
            Category3 = "";
            Category4 = "";
            Category5 = "";
            sIntegrationID = "";
            fWeight = 0.0F;
            bSendToManufacturing = true;
            discounts = new clsNameValueVisibleList();
            pricemods = new clsNameValueVisibleList();

            m_alCustomerPriceMods = new clsNameValueVisibleList();

            PricingModifiersCustomerBase = new clsNameValueVisibleList();

            m_alCostMods = new clsNameValueVisibleList();

            m_alCustomerDiscAmtMods = new ArrayList();

            discountcodes = new DiscountCodeList();
            AppliedPromotions = new AppliedPromotionList();

            alExtraFields = new ArrayList();
            alLineColors = new List<string>();
            bRushOrder = false;
            m_eStopType = StopTypeEnum.None;
            m_sLINotes = "";
            // The maximum quantity and the code and part-number fields below start at -1, while
            // the product type starts at 0.
            m_fMaximumQty = -1;
            m_iCustomLineType = -1;
            m_iPartNumber = -1;
            m_iProductTypeID = 0;
            m_iReasonCode = -1;
            m_iResponsibilityCode = -1;
            m_dtReasonDate = DateTime.MinValue;
            m_bCreatedByInternalUser = false;
            m_bIsManagedAccessory = false;
            m_sManagedAccessoryCode = "";
            m_oManagedAccessoryCodeList = new List<string>();
            m_oManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList();
            m_bPackageSeparate = false;
            m_bLockOutServiceFlag = false;
            m_bNeedsCustomColor = false;
            //v7.2 Colors
            m_oColorCode = new ColorCode();
            m_sCustomColorType = "";
            m_bCanHaveServiceCharge = false;
            //v8.1 areas
            m_iLineLevel = 0;
            m_sGLCode = "";
            m_dRestockPct = 0;
            //Backorder
            m_gSourceLineItem = Guid.Empty;
            BackorderSource = Guid.Empty;

            //Installation Chapter 2
            m_oInstallable = Installable.NotInstallable;
            m_iOSMCount = 0;
            m_dInstallationCharge = 0;
            m_bIsDoor = false;
            m_bIsScreen = false;
            m_eDelayedReleaseStatus = DelayedReleaseStatus.ImmediateRelease;
            m_dServiceCharge = 0;

            // Twelve empty strings are added so that alExtraFields always has slots 0 through 11
            // ready. Code that reads or writes an extra field by index does not need to grow the
            // list first.
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            alExtraFields.Add("");
            m_iSeqID = -1;

            // quote dates
            m_dtStartQuoteDate = DateTime.MinValue;
            m_dtStartOrderDate = DateTime.MinValue;
            m_dtStartShipDate = DateTime.MinValue;

            // quote dates
            m_dtStopQuoteDate = DateTime.MinValue;
            m_dtStopOrderDate = DateTime.MinValue;
            m_dtStopShipDate = DateTime.MinValue;
            m_sDescriptionXML = "";

            m_isBackordered = false;
            // The cached prices start at zero, so calling ResetCachedLineItemQuotePrices before
            // CacheLineItemQuotePrices writes zeros into the live prices.
            m_dCachedCustomerExtendedPrice = 0.0;
            m_dCachedCustomerPrice = 0.0;
            m_dCachedCustomerListPrice = 0.0;
            m_dCachedDealerQuotePrice = 0.0;
            m_bHasHadPrimesLoaded = false;

            m_bAccIsDirty = false;

            // Builds a decimal zero with a scale of one (0.0), so the surtax total carries one
            // decimal place from the start.
            m_mTotalSurtaxAmt = new decimal(0, 0, 0, false, 1);

            m_bForceHashCodeChange = false;

            // Special Orders
            m_bSpecialOrderApprovalSaved = false;

            OnceSpecialOrderApproved = false;

            m_bUseLinealFeet = false;
            m_gPriceChangeType = Guid.Empty;
            m_lTouchTimes = new LineItemTouchTimeList();
            m_lWarranties = new LineItemWarrantyList();

            m_oInstallationCharges = new ChargeList();

            m_iUserContext = UserContexts.MCP;
            m_bHiddenLine = false;
            m_fMultiplier = 1.0f;
            m_bIndependentCustomerPrice = false;

            m_lRetentions = new LineItemRetentionList();

            m_lHeldItems = new LineItemHeldItemList();

			//v7.3 clients taxcodes
            m_iTax1ClientsTaxCodeID = 0;
            m_iTax2ClientsTaxCodeID = 0;
            m_iTax3ClientsTaxCodeID = 0;
            m_iTax4ClientsTaxCodeID = 0;

            m_bInvoiceable = true;

            m_bSuppressPrint = false;

            PKPreFinished = false;

            PackageNumber = string.Empty;
            PackageName = string.Empty;
            EDIString = string.Empty;

            //T1: OrderBehavior
            PricingComplete = true;
            //Promotions
            AppliedCustomerPromotions = new AppliedCustomerPromotionList();

            //T1: 125: LineIem-Validation: START
            ExtendedInstallWarranty = false;
            PKExtendedInstallWarranty = false;
            //T1: 125: LineIem-Validation: END

            //T1: 171: SpecialOrder: START
            SpecialOrderGlass = false;
            SpecialOrderWoodType = false;
            SpecialOrderSize = false;
            SpecialOrderGrilles = false;
            SpecialOrderAccessory = false;
            SpecialOrderOther = false;
            CustomerPricingOption = CustomerPricingOptions.Standard;
            //T1: 171: SpecialOrder: END
        }

        /// <summary>
        /// Runs the default constructor first, so any field not copied here keeps its default. It
        /// then turns a setup charge into a line item by copying its pricing, tax and markup
        /// values. The assignments go through the public properties, so any logic in their setters
        /// runs in this order.
        /// </summary>
        public clsLineItem(SetupCharge oSC) : this()
        {
            LineItemSourceType = LineItemSourceType.SetupCharge;
            // Extended prices are unit price times the charge quantity. For example, a customer
            // price of 25 and a quantity of 4 give a customer extended price of 100. The dealer,
            // manufacturer cost, manufacturer price and two-step lines below follow the same rule.
            CustomerExtendedPrice = oSC.CustomerPrice * oSC.Quantity;
            CustomerIsTaxable = oSC.CustomerIsTaxable;
            CustomerListPrice = oSC.ListPrice;
            CustomerListPriceService = oSC.CustomerListPriceService;
            CustomerPrice = oSC.CustomerPrice;
            CustomerTaxableLocked = oSC.CustomerTaxableLocked;
            DealerExtendedPrice = oSC.DealerPrice * oSC.Quantity;
            DealerFreight = oSC.DealerFreight;
            DealerFreightTaxable = oSC.DealerFreightTaxable;
            DealerHandling = oSC.DealerHandling;
            DealerHandlingTaxable = oSC.DealerHandlingTaxable;
            DealerIsTaxable = oSC.DealerIsTaxable;
            DealerMarkupAmt = oSC.DealerMarkupAmt;
            DealerMarkupPct = oSC.DealerMarkupPct;
            DealerMisc = oSC.DealerMisc;
            DealerMiscTaxable = oSC.DealerMiscTaxable;
            DealerPrice = oSC.DealerPrice;
            // The line description becomes the charge name, then a line break, then the charge
            // description.
            Description = oSC.Name + Environment.NewLine + oSC.Description;
            Discountable = oSC.Discountable;
            FreightCharge = oSC.FreightCharge;
            FreightPct = oSC.FreightPct;
            FreightTaxable = oSC.FreightTaxable;
            LaborBucketAmt = oSC.LaborBucketAmt;
            LaborBucketPct = oSC.LaborBucketPct;
            LaborTaxable = oSC.LaborTaxable;
            ListPrice = oSC.ListPrice;
            ManufacturerCost = oSC.ManufacturerCost;
            ManufacturerExtendedCost = oSC.ManufacturerCost * oSC.Quantity;
            ManufacturerExtendedPrice = oSC.ManufacturerPrice * oSC.Quantity;
            ManufacturerPrice = oSC.ManufacturerPrice;
            ManufacturerPricingLocked = oSC.ManufacturerPricingLocked;
            MarkupAmt = oSC.MarkupAmt;
            MarkupPct = oSC.MarkupPct;
            OriginalCustomerPrice = oSC.OriginalCustomerPrice;
            OriginalDealerPrice = oSC.OriginalDealerPrice;
            OverriddenDealerPrice = oSC.OverriddenDealerPrice;
            OverrideCustomerPrice = oSC.OverrideCustomerPrice;
            OverrideDealerDiscount = oSC.OverrideDealerDiscount;
            OverrideDealerPrice = oSC.OverrideDealerPrice;
            PriceAdjustmentFactor = oSC.PriceAdjustmentFactor;
            // Builds a new list object from the charge's customer modifiers, so later changes to
            // this line's list do not add to or remove from the charge's list.
            PricingModifiersCustomer = new clsNameValueVisibleList(oSC.PricingModifiersCustomer);
            ProductCode = oSC.ProductCode;
            Quantity = oSC.Quantity;
            SpecialOrderUnit = oSC.SpecialOrderUnit;
            Tax1 = oSC.Tax1;
            Tax1ClientsTaxCodeID = oSC.Tax1ClientsTaxCodeID;
            Tax2 = oSC.Tax2;
            Tax2ClientsTaxCodeID = oSC.Tax2ClientsTaxCodeID;
            Tax3 = oSC.Tax3;
            Tax3ClientsTaxCodeID = oSC.Tax3ClientsTaxCodeID;
            Tax3Frozen = oSC.Tax3Frozen;
            Tax4 = oSC.Tax4;
            Tax4ClientsTaxCodeID = oSC.Tax4ClientsTaxCodeID;
            Tax4Frozen = oSC.Tax4Frozen;
            TotalSurtaxAmt = oSC.TotalSurtaxAmt;
            // Clones the charge's two-step discounts, so this line holds a separate list object
            // rather than the charge's own.
            TwoStepCompanyDiscounts = (clsNameValueVisibleList) oSC.TwoStepCompanyDiscounts.Clone();
            TwoStepExtendedPrice = oSC.TwoStepPrice * oSC.Quantity;
            TwoStepMarkupAmt = oSC.TwoStepMarkupAmt;
            TwoStepMarkupPct = oSC.TwoStepMarkupPct;
            TwoStepPrice = oSC.TwoStepPrice;
            UserContext = oSC.UserContext;
        }

        #endregion

        #region RetrieveLineIDs

        /// <summary>
        ///   This method adds all the line IDs from the current line item and all its lines items
        /// </summary>
        public void RetrieveLineIDs(List<Guid> LineItemIDs)
        {
            // Adds this line's ID before any child's ID, which gives a pre-order walk of the whole
            // subtree. For a parent with children A and B, where A has child A1, the order is
            // parent, A, A1, B. The caller owns the list, and IDs already in it are neither
            // checked nor removed.
            LineItemIDs.Add(gLineItemID);
            // When LineItems is null, only this line's ID is added.
            if (LineItems != null)
            {
                foreach (clsLineItem lineItem in LineItems)
                {
                    lineItem.RetrieveLineIDs(LineItemIDs);
                }
            }
        }

        #endregion

        #region RemoveOverriddenDealerPricing

        /// <summary>
        /// Drops a manual dealer price override. It clears the override flag, removes the override
        /// discount entry that Pricing.FindOverriddenDiscount finds, zeroes the dealer markup and
        /// clears the price-change type. RestoreOverriddenDealerPricing puts these values back from
        /// a saved line item.
        /// </summary>
        public void RemoveOverriddenDealerPricing()
        {
            OverrideDealerPrice = false;

            // remove the original discount
            clsNameValueVisible nvDiscount = Pricing.FindOverriddenDiscount(Discounts);
            // OverrideDealerDiscount is cleared only when an override discount entry was actually
            // found and removed.
            if (nvDiscount != null)
            {
                Discounts.Remove(nvDiscount);
                OverrideDealerDiscount = false;
            }

            DealerMarkupAmt = 0.0;
            DealerMarkupPct = 0.0;
            // Writes the field directly instead of going through PriceChangeType, while the
            // restore method sets the property.
            m_gPriceChangeType = Guid.Empty;
        }

        #endregion

        #region RestoreOverriddenDealerPricing

        /// <summary>
        /// Copies the dealer override state back from a saved line item, usually one captured
        /// before RemoveOverriddenDealerPricing ran. The saved line is only read.
        /// </summary>
        public void RestoreOverriddenDealerPricing(clsLineItem RestoreLineItem)
        {
            OverrideDealerPrice = RestoreLineItem.OverrideDealerPrice;
            // Looks up the override entry in the saved line's discounts, not in this line's own
            // list.
            clsNameValueVisible nvDiscountToRestore = Pricing.FindOverriddenDiscount(RestoreLineItem.Discounts);
            if (nvDiscountToRestore != null)
            {
                // Adds the same entry object that the saved line holds, so both lines' discount
                // lists then refer to one object. When no entry is found, OverrideDealerDiscount
                // keeps whatever value it had.
                Discounts.Add(nvDiscountToRestore);
                OverrideDealerDiscount = true;
            }

            DealerMarkupAmt = RestoreLineItem.DealerMarkupAmt;
            DealerMarkupPct = RestoreLineItem.DealerMarkupPct;
            
            PriceChangeType = RestoreLineItem.PriceChangeType;
        }

        #endregion

        #region RemoveOverriddenCustomerPricing

        /// <summary>
        /// Unlike the dealer version, this only clears the customer override flag. Customer
        /// discounts and markups are left alone.
        /// </summary>
        public void RemoveOverriddenCustomerPricing()
        {
            OverrideCustomerPrice = false;
        }

        #endregion

        #region RestoreOverriddenCustomerPricing

        /// <summary>
        /// Restores only the customer override flag from the saved line, which mirrors
        /// RemoveOverriddenCustomerPricing.
        /// </summary>
        public void RestoreOverriddenCustomerPricing(clsLineItem RestoreLineItem)
        {
            OverrideCustomerPrice = RestoreLineItem.OverrideCustomerPrice;
        }

        #endregion

        #region ChildLineItemVisible

        /// <summary>
        /// The constructor starts this at VisibleFlag.NotSet rather than at visible or hidden.
        /// </summary>
        public VisibleFlag ChildLineItemVisible { get; set; }

        #endregion

        #region CustomLineItemControlVisibility

        public bool CustomLineItemControlVisibility { get; set; }

        #endregion

        #region Image

        /// <summary>
        /// Exposes the drawing as PNG bytes and accepts image bytes to replace it. A null value on
        /// either side means "no drawing".
        /// </summary>
        [DealerXMLExport(false, false, true, "Image")]
        public byte[] Image
        {
            get
            {
                if (imDrawing == null)
                {
                    return null;
                }
                else
                {
                    Bitmap im;
                    // Clones under m_oLock so that another thread's setter cannot dispose the
                    // bitmap while it is being copied. The slower PNG encoding below then works on
                    // the private clone outside the lock.
                    lock (m_oLock)
                    {
                        im = (Bitmap) imDrawing.Clone();
                    }

                    MemoryStream ms = new MemoryStream();

                    // The clone is disposed right after encoding, so the stored bitmap is never
                    // handed to the caller.
                    im.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    im.Dispose();
                    // Returns the stream's underlying buffer rather than a fresh array.
                    return ms.GetBuffer();
                }
            }
            set
            {
                // Setting null disposes the current bitmap under the lock and leaves the line with
                // no drawing.
                if (value == null)
                {
                    lock (m_oLock)
                    {
                        if (imDrawing != null)
                        {
                            imDrawing.Dispose();
                        }

                        imDrawing = null;
                    }
                }
                else
                {
                    // The bytes are copied into a stream and rewound to position 0, because Bitmap
                    // reads from the current position. The stream is not disposed, since a GDI+
                    // bitmap built from a stream needs that stream to stay open for its lifetime.
                    var ms = new MemoryStream();
                    ms.Write(value, 0, value.Length);
                    ms.Position = 0;

                    lock (m_oLock)
                    {
                        if (imDrawing != null)
                        {
                            imDrawing.Dispose();
                        }

                        // The old bitmap is disposed before it is replaced, all inside the lock,
                        // so readers see either the old image or the new one.
                        imDrawing = new Bitmap(ms);
                    }
                }
            }
        }

        #endregion

        #region HasStartStopDates

        /// <summary>
        /// True when any of the six start or stop rollups finds a date anywhere in the subtree.
        /// Each getter walks the whole subtree, so one call can make up to six full traversals. It
        /// stops at the first non-MinValue date it finds.
        /// </summary>
        public bool HasStartStopDates()
        {
            return (GetStartQuoteDate() != DateTime.MinValue || GetStopQuoteDate() != DateTime.MinValue ||
                    GetStartOrderDate() != DateTime.MinValue || GetStopOrderDate() != DateTime.MinValue || GetStartShipDate() != DateTime.MinValue || GetStopShipDate() != DateTime.MinValue);
        }

        #endregion

        #region GetStopQuoteDate

        /// <summary>
        /// Returns the earliest stop-quote date in this line and all its descendants, ignoring
        /// unset (MinValue) dates. MaxValue is the starting point so that the first real date
        /// always wins the comparison.
        /// </summary>
        public DateTime GetStopQuoteDate()
        {
            // default to the largest time
            DateTime dtStopQuote = DateTime.MaxValue;

            // check the rollup
            if (StopQuoteDate != DateTime.MinValue)
            {
                // check against the min.  this is the earlist date
                if (StopQuoteDate < dtStopQuote)
                {
                    dtStopQuote = StopQuoteDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                // Recursing gives the child's whole subtree minimum. For example, if this line is
                // unset and the children return t2 and t1 with t1 earlier, the result is t1.
                DateTime dtTempDate = lineItem.GetStopQuoteDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate < dtStopQuote)
                    {
                        dtStopQuote = dtTempDate;
                    }
                }
            }

            // check if the calcuation changed
            if (dtStopQuote == DateTime.MaxValue)
            {
                // we did not find a valid quote so set to min date
                dtStopQuote = DateTime.MinValue;
            }

            // MaxValue at this point means no line in the subtree had a date. It has been turned
            // back into MinValue, so callers only ever see MinValue for "none".
            return dtStopQuote;
        }

        #endregion

        #region GetStartQuoteDate

        /// <summary>
        /// Returns the latest start-quote date in the subtree. Because the search starts from
        /// MinValue and only larger dates replace it, an empty subtree already yields MinValue and
        /// needs no sentinel conversion.
        /// </summary>
        public DateTime GetStartQuoteDate()
        {
            // default to the smallest time
            DateTime dtStartQuote = DateTime.MinValue;

            // check the rollup
            if (StartQuoteDate != DateTime.MinValue)
            {
                // check against the min.  this is the largest date
                if (StartQuoteDate > dtStartQuote)
                {
                    dtStartQuote = StartQuoteDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetStartQuoteDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate > dtStartQuote)
                    {
                        dtStartQuote = dtTempDate;
                    }
                }
            }

            // For example, if this line has t1 and a child reports a later t2, the result is t2,
            // the latest start anywhere below.
            return dtStartQuote;
        }

        #endregion

        #region GetShipDate

        /// <summary>
        /// Same earliest-date rollup as GetStopQuoteDate, applied to ShipDate. The earliest ship
        /// date across the line and its descendants is returned, or MinValue if none is set.
        /// </summary>
        public DateTime GetShipDate()
        {
            // default to the largest time
            DateTime dtShipDate = DateTime.MaxValue;

            // check the rollup
            if (ShipDate != DateTime.MinValue)
            {
                // check against the min.  this is the earlist date
                if (ShipDate < dtShipDate)
                {
                    dtShipDate = ShipDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetShipDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate < dtShipDate)
                    {
                        dtShipDate = dtTempDate;
                    }
                }
            }

            // check if the calcuation changed
            if (dtShipDate == DateTime.MaxValue)
            {
                // we did not find a valid quote so set to min date
                dtShipDate = DateTime.MinValue;
            }

            return dtShipDate;
        }

        #endregion

        #region GetDateRequested

        /// <summary>
        /// Earliest non-MinValue DateRequested across this line and its descendants, with MinValue
        /// returned when none is set.
        /// </summary>
        public DateTime GetDateRequested()
        {
            // default to the largest time
            DateTime dtDateRequested = DateTime.MaxValue;

            // check the rollup
            if (DateRequested != DateTime.MinValue)
            {
                // check against the min.  this is the earlist date
                if (DateRequested < dtDateRequested)
                {
                    dtDateRequested = DateRequested;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetDateRequested();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate < dtDateRequested)
                    {
                        dtDateRequested = dtTempDate;
                    }
                }
            }

            // check if the calcuation changed
            if (dtDateRequested == DateTime.MaxValue)
            {
                // we did not find a valid quote so set to min date
                dtDateRequested = DateTime.MinValue;
            }

            return dtDateRequested;
        }

        #endregion

        #region GetStopShipDate

        /// <summary>
        /// Earliest stop-ship date in the subtree. Stop dates take the minimum, so the tightest
        /// limit from any child governs the parent.
        /// </summary>
        public DateTime GetStopShipDate()
        {
            // default to the largest time
            DateTime dtStopShip = DateTime.MaxValue;

            // check the rollup
            if (StopShipDate != DateTime.MinValue)
            {
                // check against the min.  this is the earlist date
                if (StopShipDate < dtStopShip)
                {
                    dtStopShip = StopShipDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetStopShipDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate < dtStopShip)
                    {
                        dtStopShip = dtTempDate;
                    }
                }
            }

            // check if the calcuation changed
            if (dtStopShip == DateTime.MaxValue)
            {
                // we did not find a valid quote so set to min date
                dtStopShip = DateTime.MinValue;
            }

            return dtStopShip;
        }

        #endregion

        #region GetStartShipDate

        /// <summary>
        /// Latest start-ship date in the subtree. Start dates take the maximum, so the latest start
        /// from any child governs the parent.
        /// </summary>
        public DateTime GetStartShipDate()
        {
            // default to the smallest time
            DateTime dtStartShip = DateTime.MinValue;

            // check the rollup
            if (StartShipDate != DateTime.MinValue)
            {
                // check against the min.  this is the largest date
                if (StartShipDate > dtStartShip)
                {
                    dtStartShip = StartShipDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetStartShipDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate > dtStartShip)
                    {
                        dtStartShip = dtTempDate;
                    }
                }
            }

            return dtStartShip;
        }

        #endregion

        #region GetStopOrderDate

        /// <summary>
        /// Earliest stop-order date in the subtree, using the same MaxValue-to-MinValue conversion
        /// as the other stop rollups.
        /// </summary>
        public DateTime GetStopOrderDate()
        {
            // default to the largest time
            DateTime dtStopOrder = DateTime.MaxValue;

            // check the rollup
            if (StopOrderDate != DateTime.MinValue)
            {
                // check against the min.  this is the earlist date
                if (StopOrderDate < dtStopOrder)
                {
                    dtStopOrder = StopOrderDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetStopOrderDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate < dtStopOrder)
                    {
                        dtStopOrder = dtTempDate;
                    }
                }
            }

            // check if the calcuation changed
            if (dtStopOrder == DateTime.MaxValue)
            {
                // we did not find a valid quote so set to min date
                dtStopOrder = DateTime.MinValue;
            }

            return dtStopOrder;
        }

        #endregion

        #region GetStartOrderDate

        /// <summary>
        /// Latest start-order date in the subtree, or MinValue when no line sets one.
        /// </summary>
        public DateTime GetStartOrderDate()
        {
            // default to the smallest time
            DateTime dtStartOrder = DateTime.MinValue;

            // check the rollup
            if (StartOrderDate != DateTime.MinValue)
            {
                // check against the min.  this is the largest date
                if (StartOrderDate > dtStartOrder)
                {
                    dtStartOrder = StartOrderDate;
                }
            }

            // check against any child line items
            foreach (clsLineItem lineItem in LineItems)
            {
                DateTime dtTempDate = lineItem.GetStartOrderDate();
                if (dtTempDate != DateTime.MinValue)
                {
                    if (dtTempDate > dtStartOrder)
                    {
                        dtStartOrder = dtTempDate;
                    }
                }
            }

            return dtStartOrder;
        }

        #endregion

        #region CacheLineItemQuotePrices

        /// <summary>
        /// Returns a clone made under the lock, never the stored bitmap itself. The caller owns the
        /// result and is responsible for disposing it. Null means no drawing.
        /// </summary>
        public Bitmap GetImage()
        {
            if (imDrawing == null)
            {
                return null;
            }
            else
            {
                Bitmap im;
                lock (m_oLock)
                {
                    im = (Bitmap) imDrawing.Clone();
                }

                return im;
            }
        }

        #region ResetUnitDrawingSerialize

        /// <summary>
        /// Marks the unit drawing, every additional drawing and every descendant line for
        /// serialization again. This undoes earlier SetSerializationFlag calls across the whole
        /// subtree.
        /// </summary>
        public void ResetUnitDrawingSerialize()
        {
            UnitDrawingSerialize = true;
            foreach (LineItemDrawing drawing in AdditionalDrawings)
            {
                drawing.UnitDrawingSerialize = true;
            }

            foreach (clsLineItem lineItem in LineItems)
            {
                lineItem.ResetUnitDrawingSerialize();
            }
        }

        #endregion

        #region SetSerializationFlag

        /// <summary>
        /// Turns off serialization for the drawing whose FENMEROHashCodeID equals ID, whether it is
        /// this line's unit drawing, one of its additional drawings or one in a descendant line.
        /// The IDs must first be stamped by GetDrawingHashCodes, otherwise no drawing matches. The
        /// whole subtree is walked even after a match.
        /// </summary>
        public void SetSerializationFlag(short ID)
        {
            foreach (LineItemDrawing drawing in AdditionalDrawings)
            {
                if (drawing.FENMEROHashCodeID == ID)
                {
                    drawing.UnitDrawingSerialize = false;
                }
            }

            if (FENMEROHashCodeID == ID)
            {
                UnitDrawingSerialize = false;
            }

            foreach (clsLineItem lineItem in LineItems)
            {
                lineItem.SetSerializationFlag(ID);
            }
        }

        #endregion

        #region GetDrawingHashCodes

        /// <summary>
        /// Numbers each drawing in the subtree from one shared counter and collects its hash code
        /// and check digit. Each line adds one entry to the flat result list, and its additional
        /// drawings are nested inside that entry.
        /// </summary>
        public LineItemHashCodeDataList GetDrawingHashCodes(ref short ID)
        {
            LineItemHashCodeDataList hashCodeDataList = new LineItemHashCodeDataList();
            LineItemHashCodeData hashCodeData = new LineItemHashCodeData();

            // This line's unit drawing takes the counter's current value. For example, if ID
            // enters as 5, this drawing is 5 and the counter moves to 6 before the additional
            // drawings and child lines are numbered.
            hashCodeData.UnitDrawingHash.ID = ID;
            hashCodeData.UnitDrawingHash.HashCode = UnitDrawingHashCode;
            hashCodeData.UnitDrawingHash.CheckDigit = UnitDrawingHashCheckDigit;
            // Storing the number on the line is what lets SetSerializationFlag match it later.
            FENMEROHashCodeID = ID;
            // ID is passed by ref, so the increments made by drawings and children stay with the
            // caller. Numbers therefore do not repeat within one walk that starts from a single
            // counter.
            ID++;

            hashCodeDataList.Add(hashCodeData);

            foreach (LineItemDrawing drawing in AdditionalDrawings)
            {
                // Additional drawings are numbered before any child line, so a child's drawings
                // always get higher numbers than its parent's.
                hashCodeData.AdditionalDrawings.Add(drawing.GetDrawingHashCodes(ref ID));
            }

            foreach (clsLineItem lineItem in LineItems)
            {
                // Child lines are appended after this line's entry, which makes the list a
                // pre-order flattening of the tree.
                hashCodeDataList.AddRange(lineItem.GetDrawingHashCodes(ref ID));
            }


            return hashCodeDataList;
        }

        #endregion

        /// <summary>
        /// Stores a clone of the given bitmap, so the caller keeps ownership of its argument and
        /// may dispose it. Passing null clears the drawing. The old bitmap is disposed under the
        /// lock in both cases.
        /// </summary>
        public void SetImage(Bitmap drawing)
        {
            lock (m_oLock)
            {
                if (imDrawing != null)
                {
                    imDrawing.Dispose();
                }

                if (drawing != null)
                {
                    imDrawing = (Bitmap) drawing.Clone();
                }
                else
                {
                   imDrawing = null;
                }
            }
        }

        #endregion

        /// <summary>
        /// Takes a snapshot of the customer extended price, customer price, customer list price and
        /// dealer quote price for this line and every descendant. ResetCachedLineItemQuotePrices
        /// later writes these values back.
        /// </summary>
        public void CacheLineItemQuotePrices()
        {
            CachedCustomerExtendedPrice = CustomerExtendedPrice;
            CachedCustomerPrice = CustomerPrice;
            CachedCustomerListPrice = CustomerListPrice;
            CachedDealerQuotePrice = DealerQuotePrice;

            foreach (clsLineItem oChildLineItem in LineItems)
            {
                oChildLineItem.CacheLineItemQuotePrices();
            }
        }

        /// <summary>
        /// Writes the cached prices back into the live properties across the subtree. The values
        /// come from the last CacheLineItemQuotePrices call, or are zero if that was never called
        /// on a line.
        /// </summary>
        public void ResetCachedLineItemQuotePrices()
        {
            CustomerExtendedPrice = CachedCustomerExtendedPrice;
            CustomerPrice = CachedCustomerPrice;
            CustomerListPrice = CachedCustomerListPrice;
            DealerQuotePrice = CachedDealerQuotePrice;

            foreach (clsLineItem oChildLineItem in LineItems)
            {
                oChildLineItem.ResetCachedLineItemQuotePrices();
            }
        }

        #region DoesTieredPricingExist

        /// <summary>
        /// Returns true as soon as any applied customer promotion is tiered. An empty promotion
        /// list gives false.
        /// </summary>
        public bool DoesTieredPricingExist()
        {
            bool result = false;
            foreach (AppliedCustomerPromotion appliedPromo in AppliedCustomerPromotions)
            {
                if (appliedPromo.IsTieredPromotion)
                {
                    return true;
                }
            }

            return result;
        }

        #endregion

        /// <summary>
        /// True only when at least one installation charge is dirty and at least one charge is not
        /// deleted. The dirty charge and the undeleted charge may be different entries. For
        /// example, a dirty deleted charge beside a clean undeleted one gives true, while a set
        /// where every charge is deleted gives false even if some are dirty. An empty list gives
        /// false.
        /// </summary>
        public bool HasDirtyInstallationCharges()
        {
            var result = false;
            var allDeleted = true;
            foreach (var charge in InstallationCharges)
            {
                if (charge.Deleted == false)
                {
                    allDeleted = false;
                }

                if (charge.Dirty)
                {
                    result = true;
                }
            }

            return result && !allDeleted;
        }

        #region LeadTimeComplete

        /// <summary>
        ///   This method determines if all lead times are computed; This line item, and all child line items
        /// </summary>
        public bool LeadTimeComplete()
        {
            // A line is still incomplete only when all of these hold: it is configured by
            // the window and door configurator, not PK-generated, has no calculated lead time, and is neither deleted nor
            // canceled. Any other line counts as complete.
            if ((ConfiguratorType == ConfiguratorTypes.WindowAndDoor) && (IsPKGenerated == false) &&
                (LeadTime == LeadTimeStatic.LEAD_TIME_NOT_CALCULATED) && (Deleted == false) && (Canceled != CanceledStatus.True))

            {
                return false;
            }

            // Applies the same test to each direct child but does not recurse, so grandchildren
            // are not checked by this call.
            foreach (clsLineItem lineItem in LineItems)
            {
                if ((lineItem.ConfiguratorType == ConfiguratorTypes.WindowAndDoor) && (lineItem.IsPKGenerated == false) &&
                    (lineItem.LeadTime == LeadTimeStatic.LEAD_TIME_NOT_CALCULATED) && (lineItem.Deleted == false) && (lineItem.Canceled != CanceledStatus.True))
                {
                    return false;
                }
            }

            return true;
        }

        #endregion
        #region FENMEROHashCodeID

        /// <summary>
        /// Stamped by GetDrawingHashCodes and matched by SetSerializationFlag.
        /// </summary>
        public short FENMEROHashCodeID
        {
            get { return m_iFENMEROHashCodeID; }
            set { m_iFENMEROHashCodeID = value; }
        }

        #endregion

        #region AdditionalDrawings

        /// <summary>
        /// The list of extra drawings attached to this line. The drawing hash and serialization
        /// methods walk it, and the constructor starts it empty.
        /// </summary>
        public LineItemDrawingList AdditionalDrawings
        {
            get { return m_lDrawings; }
            set { m_lDrawings = value; }
        }

        #endregion

        #region LineItems

        /// <summary>
        /// The child lines of this line. The constructor creates it empty, and the recursive
        /// rollups, caching and drawing methods all walk it.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public LineItemList LineItems
        {
            get { return m_alLineItems; }
            set { m_alLineItems = value; }
        }

        #endregion

        #region DPPositive

        /// <summary>
        /// Plain access to fDPPositive, which starts at -1 in a new line item.
        /// </summary>
        public float DPPositive
        {
            get { return fDPPositive; }
            set { fDPPositive = value; }
        }

        #endregion

        #region DPNegative

        /// <summary>
        /// Plain access to fDPNegative, which starts at -1 in a new line item.
        /// </summary>
        public float DPNegative
        {
            get { return fDPNegative; }
            set { fDPNegative = value; }
        }

        #endregion

        #region ProjectName

        [DealerXMLExport(true, false, true, "Project Name")]
        public string ProjectName
        {
            get { return m_sProjectName; }
            set { m_sProjectName = value; }
        }

        #endregion

        #region LastRepriceDate

        [DealerXMLExport(true, false, true, "Last Reprice Date")]
        public DateTime LastRepriceDate
        {
            get { return m_dtLastRepriceDate; }
            set { m_dtLastRepriceDate = value; }
        }

        #endregion

        #region PONumber

        [DealerXMLExport(true, false, true, "PO Number")]
        public string PONumber
        {
            get { return m_sPONumber; }
            set { m_sPONumber = value; }
        }

        #endregion

        #region CPRNumber

        [DealerXMLExport(true, false, true, "CPR Number")]
        public string CPRNumber
        {
            get { return m_sCPRNumber; }
            set { m_sCPRNumber = value; }
        }

        #endregion

        #region OriginalLineItemID

        /// <summary>
        /// Not set by either constructor in this file, so it keeps the Guid default until it is
        /// assigned.
        /// </summary>
        public Guid OriginalLineItemID
        {
            get { return m_gOriginalLineItemID; }
            set { m_gOriginalLineItemID = value; }
        }

        #endregion

        #region EarliestLastRevisionDate

        /// <summary>
        ///   Get the earliest last revision date for this line item (including child line items)
        /// </summary>
        public DateTime EarliestLastRevisionDate
        {
            // Earliest non-MinValue LastRevisionDate across the line and its descendants, or
            // MinValue when none has one. Each child's property is read up to twice, and each read
            // computes that child's subtree again.
            get
            {
                // default to the largest time
                DateTime dtLastRevisionDate = DateTime.MaxValue;

                // check the rollup
                if (LastRevisionDate != DateTime.MinValue)
                {
                    // check against the min.  this is the earlist date
                    if (LastRevisionDate < dtLastRevisionDate)
                    {
                        dtLastRevisionDate = LastRevisionDate;
                    }
                }

                foreach (clsLineItem lineItem in LineItems)
                {
                    // Children whose rollup is MinValue have no revision date anywhere below them
                    // and are skipped.
                    if (lineItem.EarliestLastRevisionDate != DateTime.MinValue)
                    {
                        if (lineItem.EarliestLastRevisionDate < dtLastRevisionDate)
                        {
                            dtLastRevisionDate = lineItem.EarliestLastRevisionDate;
                        }
                    }
                }

                // MaxValue means no date was found, so it is turned into MinValue to keep the same
                // "unset" convention as the date getters.
                if (dtLastRevisionDate == DateTime.MaxValue)
                {
                    dtLastRevisionDate = DateTime.MinValue;
                }


                return dtLastRevisionDate;
            }
        }

        #endregion

        #region Comment

        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }

        #endregion

        #region LastRevisionDate

        /// <summary>
        /// Starts at MinValue in the constructor. EarliestLastRevisionDate treats that value as "no
        /// revision date".
        /// </summary>
        public DateTime LastRevisionDate
        {
            get { return m_dtLastRevisionDate; }
            set { m_dtLastRevisionDate = value; }
        }

        #endregion

        #region AssemblyType

        public AssemblyTypes AssemblyType
        {
            get { return m_eAssemblyType; }
            set { m_eAssemblyType = value; }
        }

        #endregion

        #region IsPKGenerated

        /// <summary>
        /// A true value exempts the line from the pending-lead-time check in LeadTimeComplete.
        /// </summary>
        public bool IsPKGenerated
        {
            get { return m_bIsPKGenerated; }
            set { m_bIsPKGenerated = value; }
        }

        #endregion
    }
}
