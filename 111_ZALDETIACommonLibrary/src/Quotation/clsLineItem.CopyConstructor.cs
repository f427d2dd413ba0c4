/*
 * Builds a clsLineItem as a copy of an existing line item and declares a few per-instance fields
 * of the partial class with their starting values. The copy constructor first fixes the new item's
 * LineItemID and original-ID pair from its two flags. It then clones the child line items with
 * those same flags and copies the master's descriptive, date, pricing, tax, special-order and
 * status values. Byte buffers, lists and helper objects are handled one by one: some are cloned,
 * some are rebuilt from the master, some start empty, and a few state flags are forced to false
 * whatever the master holds.
 */
using System;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization.Formatters.Binary;
using System.Security;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary.NameValue;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        /// <summary>
        /// Set by an initializer, so every instance, including one made by the copy constructor,
        /// gets its own lock object rather than sharing the master's.
        /// </summary>
        private object m_oLock = new object();

        /// <summary>
        /// Starts empty on a new instance; the copy constructor replaces it with the master's
        /// UnitDrawingHashCode.
        /// </summary>
        private string m_sUnitDrawingHashCode = "";

        /// <summary>
        /// These four flags default to true on a new instance and stay true until something assigns
        /// them.
        /// </summary>
        private bool m_bTaxable = true;
        private bool m_bDiscountable = true;
        private bool m_bCommissionable = true;
        private bool m_bDealerTaxable = true;

        private string m_sJambDepth = string.Empty;

        /// <summary>
        /// Created empty for each instance by its initializer; the copy constructor does not copy
        /// the master's two-step company discounts into it, so a copy starts with none.
        /// </summary>
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList m_lTwoStepCompanyDiscounts = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();

        /// <summary>
        /// Starts true for every new instance; the copy constructor does not assign it directly,
        /// even though it copies Number from the master.
        /// </summary>
        private bool m_bNumberHasNotBeenSet = true;

        /// <summary>
        /// Instantiate a new line item based upon an existing line item.
        /// </summary>
        /// <param name="oMaster">Line item to use as a template for the new line item.</param>
        /// <param name="GenerateNewLineItemIDs">True to generate a new LineItemID and record the other LineItemID's as the original LineItemID, false to just copy the LineItemID.</param>
        /// <param name="SetMasterIDAsOriginalID">True to set the master line item ID as the original ID, false to just copy the original ID of the master.</param>
        public clsLineItem(clsLineItem oMaster, bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID)
            : base()
        {
            //Set these first so the other code will be sure to have the correct value.
            if (GenerateNewLineItemIDs)
            {
                // With GenerateNewLineItemIDs true the copy gets a fresh Guid and records the
                // master's own ID as its original: master ID A and original O give ID G (new) and
                // original A, whatever SetMasterIDAsOriginalID is.
                this.gLineItemID = System.Guid.NewGuid();
                this.m_gOriginalLineItemID = oMaster.gLineItemID;            
            }
            else
            {
                // Without new IDs the copy keeps the master's ID, and the second flag picks the
                // original: master ID A and original O give (A, A) when SetMasterIDAsOriginalID is
                // true and (A, O) when it is false.
                this.gLineItemID = oMaster.gLineItemID;
                this.m_gOriginalLineItemID = (SetMasterIDAsOriginalID) ? oMaster.gLineItemID : oMaster.m_gOriginalLineItemID;
            }
            // The purchase-order line item is built from the master's through the clsPOLineItem
            // constructor, so the two line items hold separate PO objects.
            this.m_oPOLineItem = new clsPOLineItem(oMaster.POLineItem);
            this.IsRemake = oMaster.IsRemake;
            this.OriginalOrderNumber = oMaster.OriginalOrderNumber;
            // Child line items are cloned with the same two flags, so the ID rule above is applied
            // to every item in the tree and not just to this one.
            this.m_alLineItems = oMaster.LineItems.CloneMe(GenerateNewLineItemIDs, SetMasterIDAsOriginalID);
            this.m_sLineItemControlErrorMessage = oMaster.LineItemControlErrorMessage;

            this.sLineItemName = oMaster.LineItemName;
            this.LastRevisionDate = oMaster.LastRevisionDate;
            this.IsPKGenerated = oMaster.IsPKGenerated;
            this.AssemblyType = oMaster.AssemblyType;
            this.lLineItemOrder = oMaster.LineItemOrder;

            // The drawing primes buffer is cloned only when the master's is non-null and
            // non-empty; array Clone makes a separate byte array, so later edits to one item's
            // bytes do not reach the other. A null or empty master buffer leaves this field as it
            // was.
            if (oMaster.SerializedDrawingPrimesNative != null && oMaster.SerializedDrawingPrimesNative.Length > 0)
            {
                this.m_btSerializedDrawingPrimes = (byte[])oMaster.SerializedDrawingPrimesNative.Clone();
            }

            // The special unit drawing bytes follow the same rule: cloned into a new array when
            // present and non-empty, left alone otherwise.
            if (oMaster.SpecialUnitDrawingNative != null && oMaster.SpecialUnitDrawingNative.Length > 0)
            {
                this.m_btSpecialUnitDrawing = (byte[])oMaster.SpecialUnitDrawingNative.Clone();
            }

            this.Description = oMaster.Description;
            this.LeadTime = oMaster.LeadTime;
            this.Quantity = oMaster.Quantity;
            this.QuantityCanHaveDecimal = oMaster.QuantityCanHaveDecimal;
            this.Room = oMaster.Room;
            this.Number = oMaster.Number;
            this.OrigNumber = oMaster.OrigNumber;
            this.SaveToServerOrigNumber = oMaster.SaveToServerOrigNumber;
            this.ProductCode = oMaster.ProductCode;
            this.CategoryCode = oMaster.CategoryCode;
            this.configuratorID = oMaster.configuratorID;
            this.ConfiguratorType = oMaster.ConfiguratorType;
            // Unlike the drawing buffers, the extra-data bytes are cloned whenever they are
            // non-null, so an empty array is copied as an empty array.
            if (oMaster.ExtraDataNative != null)
            {
                this.ExtraDataNative = (byte[])oMaster.ExtraDataNative.Clone();
            }

            // Only a master whose extra data class is loaded is copied through the ExtraData copy
            // constructor; otherwise the copy gets a new ExtraData built from an empty argument,
            // while its raw bytes still come from ExtraDataNative above.
            if (oMaster.ExtraDataClassIsLoaded == true)
            {
                this.extraDataClass = new ExtraData(oMaster.extraDataClass);
            }
            else
            {
                this.extraDataClass = new ExtraData("");
            }

            this.dMarkupPct = oMaster.dMarkupPct;
            this.dMarkupAmt = oMaster.dMarkupAmt;
            this.dDealerMarkupPct = oMaster.dDealerMarkupPct;
            this.dDealerMarkupAmt = oMaster.dDealerMarkupAmt;
            this.dFreightCharge = oMaster.dFreightCharge;
            this.ExpectedPurchaseDate = oMaster.ExpectedPurchaseDate;
            this.PurchaseDate = oMaster.PurchaseDate;
            this.ShipDate = oMaster.ShipDate;
            this.DateInvoiced = oMaster.DateInvoiced;
            this.DateShipped = oMaster.DateShipped;
            this.LastModified = oMaster.LastModified;
            this.OrderDate = oMaster.OrderDate;
            this.IntegrationData = oMaster.IntegrationData;
            this.alLineColors = oMaster.LineColors;
            this.m_bShowInPOView = oMaster.ShowInPOView;
            this.btLimitations = oMaster.LimitationsNative;
            this.m_sUnitDrawingHashCode = oMaster.UnitDrawingHashCode;
            this.m_iUnitDrawingHashCheckDigit = oMaster.UnitDrawingHashCheckDigit;
            this.m_bUnitDrawingSerialize = oMaster.UnitDrawingSerialize;
            this.fLineItemQuantity = oMaster.LineItemQuantity;
            this.IsLocked = oMaster.IsLocked;
            this.productionstatus = oMaster.productionStatus;
            this.fPackingCharge = oMaster.PackingCharge;
            this.dtSpecialOrderEmailSent = oMaster.SpecialOrderEmailSent;
            this.SpecialOrderChangesNotApproved = oMaster.SpecialOrderChangesNotApproved;
            this.fShippingVolume = oMaster.ShippingVolume;
            this.eConfigurationStatus = oMaster.ConfigurationStatus;
            this.sWarehouse = oMaster.Warehouse;
            this.bMarginPreferencesSet = oMaster.MarginPreferencesSet;
            this.m_dtCustomerDeliveryDate = oMaster.CustomerDeliveryDate;
            // The line item hash code and touch quote are taken through their own Clone methods
            // instead of by plain assignment.
            this.LineItemHashCode = oMaster.LineItemHashCode.Clone();
            this.TouchQuote = oMaster.TouchQuote.Clone();
            this.RefOrderNum = oMaster.RefOrderNum;
            this.RefItemNum = oMaster.RefItemNum;
            this.RefSpacerNum = oMaster.RefSpacerNum;
            this.RefSequenceNum = oMaster.RefSequenceNum;
            this.m_dtLastRepriceDate = oMaster.LastRepriceDate;
            this.BOMXML = oMaster.BOMXML;
            this.m_sProjectName = oMaster.ProjectName;
            this.m_sPONumber = oMaster.PONumber;
            this.m_sCPRNumber = oMaster.CPRNumber;
            this.m_sComment = oMaster.Comment;
            this.SpecialOrderAttachementFileName = oMaster.SpecialOrderAttachementFileName;
            this.SpecialOrderAttachmentData = oMaster.SpecialOrderAttachmentData;
            // The attachment file-name array is cloned only when present; because strings are
            // immutable, the new array gives the copy its own list of names.
            if (oMaster.SpecialOrderAttachmentFileNameMulti != null)
            {
                this.SpecialOrderAttachmentFileNameMulti = (string[])oMaster.SpecialOrderAttachmentFileNameMulti.Clone();
            }

            // Cloning a jagged array copies only the outer array, so the copy gets its own list of
            // attachments while each inner byte array is the same object the master holds.
            if (oMaster.SpecialOrderAttachmentDataMulti != null)
            {
                this.SpecialOrderAttachmentDataMulti = (byte[][])oMaster.SpecialOrderAttachmentDataMulti.Clone();
            }
            this.gShippingMethodID = oMaster.ShippingMethodID;
            this.gShippingZoneID = oMaster.ShippingZoneID;
            this.Series = oMaster.Series;
            this.dtSpecialOrderDate = oMaster.SpecialOrderDate;
            this.ClientSKUID = 0;
            this.ClientSKUVersion = 0;
            this.ClientSKU = null;
            m_sGLCode = oMaster.GLCode;
            m_dRestockPct = oMaster.RestockPct;
            m_gSourceLineItem = oMaster.SourceLineItem;
            BackorderSource = oMaster.BackorderSource;
            m_dDealerQuotePrice = oMaster.DealerQuotePrice;
            m_bDealerQuotePriceLocked = oMaster.DealerQuotePriceLocked;
            m_bCustomerListPriceLocked = oMaster.CustomerListPriceLocked;
            m_bDealerPriceLocked = oMaster.DealerPriceLocked;
            m_bCustomerPriceLocked = oMaster.CustomerPriceLocked;
            m_dCustomerListPriceService = oMaster.CustomerListPriceService;
            m_bManufacturerPricingLocked = oMaster.ManufacturerPricingLocked;
            m_oInstallable = oMaster.Installable;
            m_iOSMCount = oMaster.m_iOSMCount;
            m_dInstallationCharge = oMaster.m_dInstallationCharge;
            m_eDelayedReleaseStatus = oMaster.m_eDelayedReleaseStatus;
            m_bIsScreen = oMaster.m_bIsScreen;
            m_bIsDoor = oMaster.m_bIsDoor;
            m_dCustomerListPrice = oMaster.m_dCustomerListPrice;
            this.dManufacturerCost = oMaster.dManufacturerCost;
            this.dManufacturerExtendedCost = oMaster.dManufacturerExtendedCost;
            this.imDrawing = oMaster.GetImage();
            this.fDPPositive = oMaster.DPPositive;
            this.fDPNegative = oMaster.DPNegative;
            this.Family = oMaster.Family;
            this.UnitType = oMaster.UnitType;
            this.Category1 = oMaster.Category1;
            this.Category2 = oMaster.Category2;
            this.Category3 = oMaster.Category3;
            this.Category4 = oMaster.Category4;
            this.Category5 = oMaster.Category5;
            this.sIntegrationID = oMaster.IntegrationID;
            this.fWeight = oMaster.Weight;
            this.bSendToManufacturing = oMaster.SendToManufacturing;

            SpecialOrderApproval = oMaster.SpecialOrderApproval;
            SpecialOrderBOM = oMaster.SpecialOrderBOM;
            SpecialOrderCanCopy = oMaster.SpecialOrderCanCopy;
            SpecialOrderChangesDocument = oMaster.SpecialOrderChangesDocument;
            SpecialOrderChangesInternalNotes = oMaster.SpecialOrderChangesInternalNotes;
            SpecialOrderIntegrationData = oMaster.SpecialOrderIntegrationData;
            SpecialOrderRouting = oMaster.SpecialOrderRouting;
            SpecialOrderUnit = oMaster.SpecialOrderUnit;

            SpecialOrderExpireDate = oMaster.SpecialOrderExpireDate;
            SpecialOrderApprovalDate = oMaster.SpecialOrderApprovalDate;
            specialOrderStatus = oMaster.specialOrderStatus;
            SpecialUnitPricingSet = oMaster.SpecialUnitPricingSet;
            SpecialOrderOpened = oMaster.SpecialOrderOpened;
            SpecialUnitDrawingSet = oMaster.SpecialUnitDrawingSet;
            SpecialOrderStatusID = oMaster.SpecialOrderStatusID;
            SpecialOrderWorkStatus = oMaster.SpecialOrderWorkStatus;
            SpecialOrderSchedulingType = oMaster.SpecialOrderSchedulingType;
            SpecialOrderQuantityReapproval = oMaster.SpecialOrderQuantityReapproval;
            this.SpecialOrderExtraFieldsXml = oMaster.SpecialOrderExtraFieldsXml;
            this.PKNotes = oMaster.PKNotes;
            this.SpecialOrderProcessComplete = oMaster.SpecialOrderProcessComplete;
            SpecialOrderStatusIDOriginal = oMaster.SpecialOrderStatusIDOriginal;
            this.SpecialOrderCustomField1 = oMaster.SpecialOrderCustomField1;
            this.SpecialOrderCustomField2 = oMaster.SpecialOrderCustomField2;

            // These assignments run after ClientSKUID, ClientSKUVersion and ClientSKU were set to
            // 0, 0 and null above, so the master's values are what the copy ends up with.
            this.ClientSKUID = oMaster.ClientSKUID;
            this.ClientSKUVersion = oMaster.ClientSKUVersion;
            this.ClientSKU = oMaster.ClientSKU;
            this.PurchasingStatus = oMaster.PurchasingStatus;
            this.ManufacturingStatus = oMaster.ManufacturingStatus;
            this.ExpectedReleaseToManufacturingDate = oMaster.ExpectedReleaseToManufacturingDate;
            this.ReleasedToManufacturingDate = oMaster.ReleasedToManufacturingDate;
            this.StartByDate = oMaster.StartByDate;
            
            this.canceled = oMaster.Canceled;
            m_eVendorIndependentCanceled = oMaster.VendorIndependentCanceled;
            this.dListPrice = oMaster.dListPrice;
            this.dOriginalListPrice = oMaster.dOriginalListPrice;
            this.dCustomerExtendedPrice = oMaster.dCustomerExtendedPrice;
            this.dCustomerPrice = oMaster.dCustomerPrice;
            m_dOriginalCustomerPrice = oMaster.OriginalCustomerPrice;
            this.dDealerPrice = oMaster.dDealerPrice;
            this.dDealerExtendedPrice = oMaster.dDealerExtendedPrice;
            this.dOriginalDealerPrice = oMaster.dOriginalDealerPrice;
            this.dOverriddenDealerPrice = oMaster.dOverriddenDealerPrice;
            this.ApplyDiscToOverriddenDealerPrice = oMaster.ApplyDiscToOverriddenDealerPrice;
            this.dTwoStepExtendedPrice = oMaster.dTwoStepExtendedPrice;
            this.dTwoStepPrice = oMaster.dTwoStepPrice;
            this.dManufacturerPrice = oMaster.dManufacturerPrice;
            this.dOriginalManufacturerPrice = oMaster.dOriginalManufacturerPrice;
            this.dManufacturerExtendedPrice = oMaster.dManufacturerExtendedPrice;
            this.dTax1 = oMaster.dTax1;
            this.dTax2 = oMaster.dTax2;
            this.dTax3 = oMaster.dTax3;
            this.dTax4 = oMaster.dTax4;
            m_bTax3Frozen = oMaster.Tax3Frozen;
            m_bTax4Frozen = oMaster.Tax4Frozen;

            this.dDealerFreight = oMaster.dDealerFreight;
            this.dDealerHandling = oMaster.dDealerHandling;
            this.dDealerMisc = oMaster.dDealerMisc;

            DealerFreightTaxable = oMaster.DealerFreightTaxable;
            DealerHandlingTaxable = oMaster.DealerHandlingTaxable;
            DealerMiscTaxable = oMaster.DealerMiscTaxable;
            
            this.ChildLineItemVisible = oMaster.ChildLineItemVisible;
            this.CustomLineItemControlVisibility = oMaster.CustomLineItemControlVisibility;
            this.fFreightPct = oMaster.fFreightPct;
            this.FreightTaxable = oMaster.FreightTaxable;
            this.dLaborBucketAmt = oMaster.dLaborBucketAmt;
            this.fLaborBucketPct = oMaster.fLaborBucketPct;
            this.LaborTaxable = oMaster.LaborTaxable;
            this.fTwoStepMarkupAmt = oMaster.fTwoStepMarkupAmt;
            this.fTwoStepMarkupPct = oMaster.fTwoStepMarkupPct;
            this.dManufacturerFreight = oMaster.dManufacturerFreight;
            this.UpdateLine = oMaster.UpdateLine;
            this.CalculatePrice = oMaster.CalculatePrice;
            this.OverrideDealerPrice = oMaster.OverrideDealerPrice;
            this.OverrideDealerDiscount = oMaster.OverrideDealerDiscount;
            this.bOverrideCustomerPrice = oMaster.OverrideCustomerPrice;
            this.bZeroPrice = oMaster.ZeroPrice;
            this.bRushOrder = oMaster.RushOrder;
            this.StopType = oMaster.StopType;
            this.Deleted = oMaster.Deleted;
            this.TaskID = oMaster.TaskID;
            this.JambDepth = oMaster.JambDepth;
            this.CustomerIsTaxable = oMaster.CustomerIsTaxable;
            this.Discountable = oMaster.Discountable;
            this.Commissionable = oMaster.Commissionable;
            this.PreFinished = oMaster.PreFinished;
            this.RoughOpeningWidth = oMaster.RoughOpeningWidth;
            this.RoughOpeningHeight = oMaster.RoughOpeningHeight;
            this.PackageName = oMaster.PackageName;
            this.PackageNumber = oMaster.PackageNumber;
            this.EDIString = oMaster.EDIString;
            this.PKGeneratedLineID = oMaster.PKGeneratedLineID;
            this.SentToBackendSystem = oMaster.SentToBackendSystem;
            this.ManufacturingBranchID = oMaster.ManufacturingBranchID;
            this.ShippingBranchID = oMaster.ShippingBranchID;
            this.DealerIsTaxable = oMaster.DealerIsTaxable;
            this.DealerTaxableLocked = oMaster.DealerTaxableLocked;
            this.CustomerTaxableLocked = oMaster.CustomerTaxableLocked;
            this.JambDepthText = oMaster.JambDepthText;
            this.CustomTextField1 = oMaster.CustomTextField1;
            this.LINotes = oMaster.LINotes;
            this.MaximumQty = oMaster.MaximumQty;
            this.CreatedByInternalUser = oMaster.CreatedByInternalUser;
            this.IsManagedAccessory = oMaster.IsManagedAccessory;
            this.ManagedAccessoryCode = oMaster.ManagedAccessoryCode;
            // The managed accessory codes are copied through the property; if
            // m_oManagedAccessoryCodeList is still null afterwards it is given an empty list, so
            // later code can enumerate it without a null check.
            this.ManagedAccessoryCodeList = oMaster.ManagedAccessoryCodeList;            
            if (m_oManagedAccessoryCodeList == null)
            {
                m_oManagedAccessoryCodeList = new List<string>();
            }
            // The accessory information list is always rebuilt empty and then filled with a Clone
            // of each master entry; a null master list leaves the copy with an empty list rather
            // than null.
            m_oManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList();
            if (oMaster.ManagedAccessoryInformationList != null)
            {
                foreach (LineItemManagedAccessoryInformation oMAI in oMaster.ManagedAccessoryInformationList)
                {
                    ManagedAccessoryInformationList.Add(oMAI.Clone());
                }
            }
            this.NeedsCustomColor = oMaster.NeedsCustomColor;
            this.CustomColorType = oMaster.CustomColorType;
            // The custom colour is built from the master's through the ColorCode constructor,
            // giving the copy its own ColorCode object.
            this.CustomColor = new ColorCode(oMaster.CustomColor);
            this.CanHaveServiceCharge = oMaster.CanHaveServiceCharge;
            this.LineLevel = oMaster.LineLevel;
            this.ServiceCharge = oMaster.ServiceCharge;
            this.GLCode = oMaster.GLCode;
            // Extra fields go into a new ArrayList one element at a time, so adding or removing
            // fields on the copy does not change the master's list. The master's ExtraFields must
            // be non-null, and each element is cast to string by the foreach, so any non-string
            // entry would throw InvalidCastException.
            this.alExtraFields = new System.Collections.ArrayList();
            foreach (string sValue in oMaster.ExtraFields)
            {
                this.alExtraFields.Add(sValue);
            }            
            // The discount, pricing-modifier, customer price-modifier, cost-modifier, customer
            // discount-amount, discount-code and promotion lists all start empty here and are not
            // copied from the master.
            this.discounts = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            this.pricemods = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            this.m_alCustomerPriceMods = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            this.PricingModifiersCustomerBase = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            this.m_alCostMods = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            this.m_alCustomerDiscAmtMods = new System.Collections.ArrayList();
            discountcodes = new NameValue.DiscountCodeList();
            AppliedPromotions = new AppliedPromotionList();

            this.m_iCustomLineType = oMaster.CustomLineType;
            this.m_iPartNumber = oMaster.PartNumber;
            this.m_iReasonCode = oMaster.ReasonCode;
            this.m_iResponsibilityCode = oMaster.ResponsibilityCode;
            this.m_dtReasonDate = oMaster.ReasonCodeDate;

            this.m_iProductTypeID = oMaster.ProductTypeID;

            this.m_dtStartQuoteDate = oMaster.StartQuoteDate;
            this.m_dtStartOrderDate = oMaster.StartOrderDate;
            this.m_dtStartShipDate = oMaster.StartShipDate;
            this.m_dtStopQuoteDate = oMaster.StopQuoteDate;
            this.m_dtStopOrderDate = oMaster.StopOrderDate;
            this.m_dtStopShipDate = oMaster.StopShipDate;

            this.m_sDescriptionXML = oMaster.DescriptionXML;
            this.m_isBackordered = oMaster.Backordered;

            // The additional drawings are passed to the LineItemDrawingList constructor to make a
            // list owned by the copy.
            this.m_lDrawings = new LineItemDrawingList(oMaster.AdditionalDrawings);
            this.SeqID = oMaster.SeqID;

            // Cached customer and dealer prices are carried over as they stand, so the copy
            // reports the master's cached figures until something refreshes them.
            this.m_dCachedCustomerExtendedPrice = oMaster.CachedCustomerExtendedPrice;
            this.m_dCachedCustomerPrice = oMaster.CachedCustomerPrice;
            this.m_dCachedCustomerListPrice = oMaster.CachedCustomerListPrice;
            this.m_dCachedDealerQuotePrice = oMaster.CachedDealerQuotePrice;
            // Both flags are forced to false whatever the master holds: the copy is treated as not
            // yet having loaded primes and as having no dirty accessory state.
            m_bHasHadPrimesLoaded = false;
            m_bAccIsDirty = false;
            m_mTotalSurtaxAmt = oMaster.TotalSurtaxAmt;

            // Whether the special-order approval was saved is reset to false for the copy, while
            // the record that it was once approved is carried over from the master.
            this.m_bSpecialOrderApprovalSaved = false;
            this.m_bOnceApprovedSpecialOrder = oMaster.m_bOnceApprovedSpecialOrder;

            m_gPriceChangeType = oMaster.m_gPriceChangeType;
            m_bManufacturingNotRequired = oMaster.ManufacturingNotRequired;
            m_bHasPKCustomSetupCharge = oMaster.m_bHasPKCustomSetupCharge;

            m_bUseLinealFeet = oMaster.UseLinealFeet;

            // Touch times, warranties, installation charges, retentions and held items are taken
            // through their Clone methods with no null check, so the master must have each of them
            // set; applied customer promotions further down are the only clone here guarded by a
            // null test.
            m_lTouchTimes = oMaster.TouchTimes.Clone();

            m_lWarranties = oMaster.Warranties.Clone();

            m_iUserContext = oMaster.m_iUserContext;

            // The installation charges are read straight from the master's field rather than
            // through a property, as are several of the fields that follow.
            m_oInstallationCharges = oMaster.m_oInstallationCharges.Clone();

            m_oLockType = oMaster.m_oLockType;

            m_bWorkOrderPricingAdjusted = oMaster.m_bWorkOrderPricingAdjusted;
            m_bProducCodeLocked = oMaster.m_bProducCodeLocked;

            m_bHiddenLine = oMaster.m_bHiddenLine;

            m_fMultiplier = oMaster.m_fMultiplier;
            m_bIndependentCustomerPrice = oMaster.m_bIndependentCustomerPrice;

            m_lRetentions = oMaster.m_lRetentions.Clone();

            m_lHeldItems = oMaster.m_lHeldItems.Clone();

            // Each of the four tax slots keeps its own tax-code ID, copied one by one so the copy
            // is taxed under the same codes as the master.
            m_iTax1ClientsTaxCodeID = oMaster.m_iTax1ClientsTaxCodeID;
            m_iTax2ClientsTaxCodeID = oMaster.m_iTax2ClientsTaxCodeID;
            m_iTax3ClientsTaxCodeID = oMaster.m_iTax3ClientsTaxCodeID;
            m_iTax4ClientsTaxCodeID = oMaster.m_iTax4ClientsTaxCodeID;

            m_bInvoiceable = oMaster.m_bInvoiceable;
            m_bSuppressPrint = oMaster.m_bSuppressPrint;

            m_fFrameWidth = oMaster.m_fFrameWidth;
            m_fFrameHeight = oMaster.m_fFrameHeight;

            this.PKPreFinished = oMaster.PKPreFinished;
            this.PricingComplete = oMaster.PricingComplete;
            this.ExtendedInstallWarranty = oMaster.ExtendedInstallWarranty;
            this.PKExtendedInstallWarranty = oMaster.PKExtendedInstallWarranty;

            // Applied customer promotions are cloned only when the master has them; otherwise this
            // property keeps whatever the new instance already holds.
            if (oMaster.AppliedCustomerPromotions != null)
            {
                this.AppliedCustomerPromotions = oMaster.AppliedCustomerPromotions.Clone();
            }

            // The special-order detail values are copied by plain assignment and are not cloned
            // here.
            SpecialOrderGlass = oMaster.SpecialOrderGlass;
            SpecialOrderWoodType = oMaster.SpecialOrderWoodType;
            SpecialOrderSize = oMaster.SpecialOrderSize;
            SpecialOrderGrilles = oMaster.SpecialOrderGrilles;
            SpecialOrderAccessory = oMaster.SpecialOrderAccessory;
            SpecialOrderOther = oMaster.SpecialOrderOther;
            SpecialOrderLeadTime = oMaster.SpecialOrderLeadTime;

            // The customer pricing option is the last value copied, after all the price, tax and
            // list fields above have been set.
            this.CustomerPricingOption = oMaster.CustomerPricingOption;

        }//Constructor       
    }//clsLineItem
}
