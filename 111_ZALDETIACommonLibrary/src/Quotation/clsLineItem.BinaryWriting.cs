/*
 * Serializes a line item into a binary stream by writing only the values that differ from a
 * freshly constructed line item, along with the values that are always stored.
 * GetBinarySerialization first writes a version number. It then compares the current object with a
 * default instance to build a container of presence bits, and writes that container ahead of the
 * data. Next it writes every field in one fixed sequence, skipping each optional field whose bit
 * is false. Last, it appends a second bit container from GetBinarySerializationBitFlags that holds
 * the line item's boolean properties themselves.
 */
#region Usings

using System;
using System.Drawing;
using System.Linq;
using System.Xml.Serialization;
using System.Xml.XPath;
using WeltaRia.WebCommon;

#endregion

namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
	{
		
		
		/// <summary>This FENMEROSerialization writes out the objects starting value and subtracts the newly passed in object to only serialize the differences between the objects</summary>
		/// <param name="writer">The memory writer to write to</param>
		/// <param name="CalledFromParent">if called from parent, then don't add a serialization version header.</param>
		/// <returns>The serialized bits</returns>
		/// <remarks></remarks>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			//Set the serialization version to a version 1
			
			writer.WriteOptimized((short) 1);

			// The baseline is built fresh on every call. Its property values decide which optional
			// fields are left out, so an omitted field can only come back with the same value if
			// the reading side starts from an object constructed the same way.
			clsLineItem objDefault = new clsLineItem();

			//Create a collection of the bit flags that we are going to write.
			WeltaRia.WebCommon.FENMEROBitContainerCollection objBitCont = CreateFENMEROBitContainerCollection();

			// Each bit is true when the current value differs from the default. For example, if
			// DealerFreight still equals what a new clsLineItem holds, its bit is false and
			// nothing is written for it further down. If it has been set to something else, such
			// as 12.5, the bit is true and 12.5 is written in DealerFreight's slot after
			// DealerExtendedPrice.
			objBitCont["CustomerDiscountableAmount"] = (objDefault.CustomerDiscountableAmount == CustomerDiscountableAmount) == false;
			objBitCont["DealerFreight"] = (objDefault.DealerFreight == DealerFreight) == false;
			objBitCont["DealerHandling"] = (objDefault.DealerHandling == DealerHandling) == false;
			objBitCont["DealerMarkupAmt"] = (objDefault.DealerMarkupAmt == DealerMarkupAmt) == false;
			objBitCont["DealerMarkupPct"] = (objDefault.DealerMarkupPct == DealerMarkupPct) == false;
			objBitCont["DealerMisc"] = (objDefault.DealerMisc == DealerMisc) == false;
			objBitCont["DealerQuotePrice"] = (objDefault.DealerQuotePrice == DealerQuotePrice) == false;
			objBitCont["DPNegative"] = (objDefault.DPNegative == DPNegative) == false;
			objBitCont["DPPositive"] = (objDefault.DPPositive == DPPositive) == false;
			objBitCont["FreightCharge"] = (objDefault.FreightCharge == FreightCharge) == false;
			objBitCont["FreightPct"] = (objDefault.FreightPct == FreightPct) == false;
			objBitCont["JambDepth"] = (objDefault.JambDepth == JambDepth) == false;
			objBitCont["LaborBucketAmt"] = (objDefault.LaborBucketAmt == LaborBucketAmt) == false;
			objBitCont["LaborBucketPct"] = (objDefault.LaborBucketPct == LaborBucketPct) == false;
			objBitCont["ManufacturerCost"] = (objDefault.ManufacturerCost == ManufacturerCost) == false;
			objBitCont["ManufacturerExtendedCost"] = (objDefault.ManufacturerExtendedCost == ManufacturerExtendedCost) == false;
			objBitCont["ManufacturerFreight"] = (objDefault.ManufacturerFreight == ManufacturerFreight) == false;
			objBitCont["MarkupAmt"] = (objDefault.MarkupAmt == MarkupAmt) == false;
			objBitCont["MarkupPct"] = (objDefault.MarkupPct == MarkupPct) == false;
			objBitCont["MaximumQty"] = (objDefault.MaximumQty == MaximumQty) == false;
			objBitCont["OriginalDealerPrice"] = (objDefault.OriginalDealerPrice == OriginalDealerPrice) == false;
			objBitCont["OriginalCustomerPrice"] = (objDefault.OriginalCustomerPrice == OriginalCustomerPrice) == false;
			objBitCont["OriginalListPrice"] = (objDefault.OriginalListPrice == OriginalListPrice) == false;
			objBitCont["OriginalManufacturerPrice"] = (objDefault.OriginalManufacturerPrice == OriginalManufacturerPrice) == false;
			objBitCont["OverriddenDealerPrice"] = (objDefault.OverriddenDealerPrice == OverriddenDealerPrice) == false;
			objBitCont["PackingCharge"] = (objDefault.PackingCharge == PackingCharge) == false;
			// This bit is not a comparison with the default: it is true only when POLineItem
			// exists and reports data. A null or empty POLineItem is therefore never written, and
			// the guarded call further down never touches a null reference.
			objBitCont["POLineItem"] = POLineItem != null && POLineItem.HaveData();
			objBitCont["PriceAdjustmentFactor"] = (objDefault.PriceAdjustmentFactor == PriceAdjustmentFactor) == false;
			objBitCont["RoughOpeningHeight"] = (objDefault.RoughOpeningHeight == RoughOpeningHeight) == false;
			objBitCont["RoughOpeningWidth"] = (objDefault.RoughOpeningWidth == RoughOpeningWidth) == false;
			// Two conditions must both hold for the drawing primes to be stored:
			// UnitDrawingSerialize must be set, and the array must be non-null and non-empty. A
			// populated array is still left out while UnitDrawingSerialize is false.
			objBitCont["SerializedDrawingPrimes"] = UnitDrawingSerialize && SerializedDrawingPrimesNative != null && SerializedDrawingPrimesNative.Length > 0;
			objBitCont["ServiceCharge"] = (objDefault.ServiceCharge == ServiceCharge) == false;

			//DateTime Fields
			objBitCont["CustomerDeliveryDate"] = objDefault.CustomerDeliveryDate != CustomerDeliveryDate;
			// This group uses != directly, which has the same meaning as the (== ) == false form
			// above; both give a true bit for a value that differs from the baseline.
			objBitCont["ExpectedPurchaseDate"] = objDefault.ExpectedPurchaseDate != ExpectedPurchaseDate;
			objBitCont["ExpectedReleaseToManufacturingDate"] = objDefault.ExpectedReleaseToManufacturingDate != ExpectedReleaseToManufacturingDate;
			objBitCont["LastRepriceDate"] = objDefault.LastRepriceDate != LastRepriceDate;
			objBitCont["PurchaseDate"] = objDefault.PurchaseDate != PurchaseDate;
			objBitCont["ReasonCodeDate"] = objDefault.ReasonCodeDate != ReasonCodeDate;
			objBitCont["ReleasedToManufacturingDate"] = objDefault.ReleasedToManufacturingDate != ReleasedToManufacturingDate;
			objBitCont["RestockPct"] = objDefault.RestockPct != RestockPct;
			objBitCont["ShipDate"] = objDefault.ShipDate != ShipDate;
			objBitCont["DateInvoiced"] = objDefault.DateInvoiced != this.DateInvoiced;
			objBitCont["DateShipped"] = objDefault.DateShipped != this.DateShipped;
			objBitCont["ShippingMethodID"] = objDefault.ShippingMethodID != ShippingMethodID;
			objBitCont["ShippingVolume"] = objDefault.ShippingVolume != ShippingVolume;
			objBitCont["ShippingZoneID"] = objDefault.ShippingZoneID != ShippingZoneID;
			objBitCont["SpecialOrderApprovalDate"] = objDefault.SpecialOrderApprovalDate != SpecialOrderApprovalDate;
			objBitCont["SpecialOrderDate"] = objDefault.SpecialOrderDate != SpecialOrderDate;
			objBitCont["SpecialOrderEmailSent"] = objDefault.SpecialOrderEmailSent != SpecialOrderEmailSent;
			objBitCont["SpecialOrderExpireDate"] = objDefault.SpecialOrderExpireDate != SpecialOrderExpireDate;
			// Like the drawing primes, this is a content check rather than a comparison with the
			// default: a null or zero-length SpecialUnitDrawingNative sets the bit to false.
			objBitCont["SpecialUnitDrawing"] = SpecialUnitDrawingNative != null && SpecialUnitDrawingNative.Length > 0;
			objBitCont["StartByDate"] = objDefault.StartByDate != StartByDate;
			objBitCont["StartOrderDate"] = objDefault.StartOrderDate != StartOrderDate;
			objBitCont["StartQuoteDate"] = objDefault.StartQuoteDate != StartQuoteDate;
			objBitCont["StartShipDate"] = objDefault.StartShipDate != StartShipDate;
			objBitCont["StopOrderDate"] = objDefault.StopOrderDate != StopOrderDate;
			objBitCont["StopQuoteDate"] = objDefault.StopQuoteDate != StopQuoteDate;
			objBitCont["StopShipDate"] = objDefault.StopShipDate != StopShipDate;

			objBitCont["Tax1"] = (objDefault.Tax1 == Tax1) == false;
			objBitCont["Tax2"] = (objDefault.Tax2 == Tax2) == false;
			objBitCont["Tax3"] = (objDefault.Tax3 == Tax3) == false;
			objBitCont["Tax4"] = (objDefault.Tax4 == Tax4) == false;
			objBitCont["TwoStepMarkupAmt"] = (objDefault.TwoStepMarkupAmt == TwoStepMarkupAmt) == false;
			objBitCont["TwoStepMarkupPct"] = (objDefault.TwoStepMarkupPct == TwoStepMarkupPct) == false;
			objBitCont["Weight"] = (objDefault.Weight == Weight) == false;
			objBitCont["OrderDate"] = objDefault.OrderDate != OrderDate;
			objBitCont["InstallationCharge"] = objDefault.InstallationCharge != InstallationCharge;
			objBitCont["CustomTextField1"] = objDefault.CustomTextField1 != CustomTextField1;
			// The key here is "TotalSurtaxAmount" while the property is TotalSurtaxAmt; the later
			// test must use this exact key string, because the container is looked up by name.
			objBitCont["TotalSurtaxAmount"] = objDefault.TotalSurtaxAmt != TotalSurtaxAmt;
			objBitCont["PriceChangeType"] = objDefault.PriceChangeType != PriceChangeType;

			// Only null-ness decides this bit, so a ClientSKU that exists is always written, even
			// if it is empty.
			objBitCont["ClientSKU"] = ClientSKU != null;

			objBitCont["Tax1ClientsTaxCodeID"] = objDefault.Tax1ClientsTaxCodeID != Tax1ClientsTaxCodeID;
			objBitCont["Tax2ClientsTaxCodeID"] = objDefault.Tax2ClientsTaxCodeID != Tax2ClientsTaxCodeID;
			objBitCont["Tax3ClientsTaxCodeID"] = objDefault.Tax3ClientsTaxCodeID != Tax3ClientsTaxCodeID;
			objBitCont["Tax4ClientsTaxCodeID"] = objDefault.Tax4ClientsTaxCodeID != Tax4ClientsTaxCodeID;
			objBitCont["ContractAdjustedQuantity"] = objDefault.ContractAdjustedQuantity != ContractAdjustedQuantity;
			// This bit depends only on what TouchQuote.HasData returns, and it guards the
			// TouchQuote write near the end of the stream.
			objBitCont["TouchQuote"] = TouchQuote.HasData();

			// The presence bits go into the stream before any field value. Whatever reads the
			// stream must therefore know which optional values follow before it reaches them.
			objBitCont.GetBinarySerialization(writer);

			//Serialize All The Fields
			AdditionalDrawings.GetBinarySerialization(writer);
			// These values are passed through Convert.ToInt32 and written in optimized form, so
			// each is carried as an integer whatever its declared type.
			writer.WriteOptimized(Convert.ToInt32(AssemblyType));
			writer.WriteOptimized(Convert.ToInt32(Canceled));
			writer.WriteOptimized(Convert.ToInt32(VendorIndependentCanceled));
			writer.Write(Category1);
			writer.Write(Category2);
			writer.Write(Category3);
			writer.Write(Category4);
			writer.Write(Category5);
			writer.Write(CategoryCode);
			writer.Write(Comment);
			writer.WriteOptimized(Convert.ToInt32(this.ConfigurationStatus));
			writer.Write(ConfiguratorID);
			writer.WriteOptimized(Convert.ToInt32(ConfiguratorType));
			// Nested objects and collections write themselves into the same writer at this exact
			// position, so their place in the sequence is part of the format just as much as the
			// scalar fields.
			CostMods.GetBinarySerialization(writer);
			writer.Write(CPRNumber);
			CustomColor.GetBinarySerialization(writer);
			writer.Write(CustomColorType);

			// From here on, the order of the write calls, not the order in which the bits were
			// set, defines the layout. Optional and unconditional fields are interleaved, and
			// inserting or moving a write shifts every value after it.
			if (objBitCont["CustomerDeliveryDate"]) writer.Write(CustomerDeliveryDate);
			if (objBitCont["CustomerDiscountableAmount"]) writer.Write(CustomerDiscountableAmount);

			// These price fields are not checked against the default and are written on every
			// call.
			writer.Write(CustomerExtendedPrice);
			writer.Write(CustomerListPrice);
			writer.Write(CustomerListPriceService);
			writer.Write(CustomerPrice);
			writer.WriteOptimized(CustomLineType);
			writer.Write(DealerExtendedPrice);
			if (objBitCont["DealerFreight"]) writer.Write(DealerFreight);
			writer.WriteOptimized(Convert.ToInt32(DealerFreightTaxable));
			if (objBitCont["DealerHandling"]) writer.Write(DealerHandling);
			writer.WriteOptimized(Convert.ToInt32(DealerHandlingTaxable));
			if (objBitCont["DealerMarkupAmt"]) writer.Write(DealerMarkupAmt);
			if (objBitCont["DealerMarkupPct"]) writer.Write(DealerMarkupPct);
			if (objBitCont["DealerMisc"]) writer.Write(DealerMisc);
			writer.WriteOptimized(Convert.ToInt32(DealerMiscTaxable));
			writer.Write(DealerPrice);
			if (objBitCont["DealerQuotePrice"]) writer.Write(DealerQuotePrice);
			writer.Write(Description);
			writer.Write(DescriptionXML);
			DiscountCodes.GetBinarySerialization(writer);
			Discounts.GetBinarySerialization(writer);
			if (objBitCont["DPNegative"]) writer.Write(DPNegative);
			if (objBitCont["DPPositive"]) writer.Write(DPPositive);
			if (objBitCont["ExpectedPurchaseDate"]) writer.Write(ExpectedPurchaseDate);
			if (objBitCont["ExpectedReleaseToManufacturingDate"]) writer.Write(ExpectedReleaseToManufacturingDate);
			// ExtraFields goes through the string helper on BaseSerializationHelper rather than a
			// direct Write, while LineColors and ManagedAccessoryCodeList below use that helper's
			// general overload.
			writer.Write(ExtraDataNative);
			BaseSerializationHelper.GetStringBinarySerialization(writer, ExtraFields);
			writer.Write(Family);
			if (objBitCont["FreightCharge"]) writer.Write(FreightCharge);
			if (objBitCont["FreightPct"]) writer.Write(FreightPct);
			writer.Write(GLCode);
			writer.Write(Image);
			writer.WriteOptimized(Convert.ToInt32(this.Installable));
			writer.Write(IntegrationData);
			writer.Write(IntegrationID);
			if (objBitCont["JambDepth"]) writer.Write(JambDepth);
			writer.Write(JambDepthText);
			if (objBitCont["LaborBucketAmt"]) writer.Write(LaborBucketAmt);
			if (objBitCont["LaborBucketPct"]) writer.Write(LaborBucketPct);
			writer.Write(LastModified);
			if (objBitCont["LastRepriceDate"]) writer.Write(LastRepriceDate);
			writer.Write(LastRevisionDate);
			writer.Write(LeadTime);
			writer.Write(LimitationsNative);
			BaseSerializationHelper.GetBinarySerialization(writer, LineColors);
			LineItemHashCode.GetBinarySerialization(writer);
			writer.Write(LineItemID);
			writer.Write(LineItemName);
			writer.WriteOptimized(LineItemOrder);
			writer.Write(LineItemQuantity);
			// The child line items collection serializes inline at this point. Everything it
			// writes sits between LineItemQuantity and LineLevel in the stream.
			LineItems.GetBinarySerialization(writer);
			writer.WriteOptimized(LineLevel);
			writer.Write(LINotes);
			writer.Write(ListPrice);
			writer.Write(ManagedAccessoryCode);
			BaseSerializationHelper.GetBinarySerialization(writer, ManagedAccessoryCodeList);
			ManagedAccessoryInformationList.GetBinarySerialization(writer);
			if (objBitCont["ManufacturerCost"]) writer.Write(ManufacturerCost);
			if (objBitCont["ManufacturerExtendedCost"]) writer.Write(ManufacturerExtendedCost);
			writer.Write(ManufacturerExtendedPrice);
			if (objBitCont["ManufacturerFreight"]) writer.Write(ManufacturerFreight);
			writer.Write(ManufacturerPrice);
			writer.WriteOptimized(ManufacturingStatus);
			if (objBitCont["MarkupAmt"]) writer.Write(MarkupAmt);
			if (objBitCont["MarkupPct"]) writer.Write(MarkupPct);
			if (objBitCont["MaximumQty"]) writer.Write(MaximumQty);
			writer.WriteOptimized(Number);
			if (objBitCont["OrderDate"]) writer.Write(OrderDate);
			if (objBitCont["OriginalDealerPrice"]) writer.Write(OriginalDealerPrice);
			if (objBitCont["OriginalCustomerPrice"]) writer.Write(OriginalCustomerPrice);
			writer.WriteOptimized(OriginalLineItemID);
			if (objBitCont["OriginalListPrice"]) writer.Write(OriginalListPrice);
			if (objBitCont["OriginalManufacturerPrice"]) writer.Write(OriginalManufacturerPrice);
			writer.WriteOptimized(OrigNumber);
			writer.Write(OSMCount);
			if (objBitCont["OverriddenDealerPrice"]) writer.Write(OverriddenDealerPrice);
			if (objBitCont["PackingCharge"]) writer.Write(PackingCharge);
			writer.Write(PartNumber);
			writer.Write(PKNotes);
			// This write is guarded by the bit computed from the null and HaveData check, so
			// nothing is written for this slot when the bit is false.
			if (objBitCont["POLineItem"]) POLineItem.GetBinarySerialization(writer);
			writer.Write(PONumber);
			if (objBitCont["PriceAdjustmentFactor"]) writer.Write(PriceAdjustmentFactor);
			if (objBitCont["PriceChangeType"]) writer.Write(PriceChangeType);
			PricingModifiers.GetBinarySerialization(writer);
			PricingModifiersCustomer.GetBinarySerialization(writer);
			writer.Write(ProductCode);
			writer.WriteOptimized(Convert.ToInt32(productionStatus));
			writer.Write(ProjectName);
			if (objBitCont["PurchaseDate"]) writer.Write(PurchaseDate);
			writer.Write(PurchasingLeadTime);
			writer.WriteOptimized(PurchasingStatus);
			writer.Write(Quantity);
			writer.WriteOptimized(this.ReasonCode);
			if (objBitCont["ReasonCodeDate"]) writer.Write(ReasonCodeDate);
			writer.Write(RefItemNum);
			writer.Write(RefOrderNum);
			writer.Write(RefSequenceNum);
			writer.Write(RefSpacerNum);
			if (objBitCont["ReleasedToManufacturingDate"]) writer.Write(ReleasedToManufacturingDate);
			writer.WriteOptimized(this.ResponsibilityCode);
			if (objBitCont["RestockPct"]) writer.Write(RestockPct);
			writer.Write(Room);
			if (objBitCont["RoughOpeningHeight"]) writer.Write(RoughOpeningHeight);
			if (objBitCont["RoughOpeningWidth"]) writer.Write(RoughOpeningWidth);
			writer.WriteOptimized(SaveToServerOrigNumber);
			writer.WriteOptimized(SeqID);
			// The primes are written only when UnitDrawingSerialize was set and the array held
			// data. Otherwise the slot is simply absent from the stream.
			if (objBitCont["SerializedDrawingPrimes"]) writer.Write(SerializedDrawingPrimesNative);
			writer.Write(this.Series);
			if (objBitCont["ServiceCharge"]) writer.Write(ServiceCharge);
			if (objBitCont["ShipDate"]) writer.Write(ShipDate);
			if (objBitCont["DateInvoiced"]) writer.Write(DateInvoiced);
			if (objBitCont["DateShipped"]) writer.Write(DateShipped);
			if (objBitCont["ShippingMethodID"]) writer.Write(ShippingMethodID);
			if (objBitCont["ShippingVolume"]) writer.Write(ShippingVolume);
			if (objBitCont["ShippingZoneID"]) writer.Write(ShippingZoneID);
			writer.WriteOptimized(SourceLineItem);
			writer.WriteOptimized(BackorderSource);
			if (objBitCont["SpecialOrderApprovalDate"]) writer.Write(SpecialOrderApprovalDate);
			writer.Write(SpecialOrderAttachementFileName);
			writer.Write(SpecialOrderAttachmentData);
			// This is the only field written with WriteObject in this method; the attachment file
			// names on the next line use a different overload.
			writer.WriteObject(SpecialOrderAttachmentDataMulti);
			// The cast to object[] selects the writer's object-array overload for the file-name
			// list.
			writer.Write((object[]) SpecialOrderAttachmentFileNameMulti);
			writer.Write(SpecialOrderBOM);
			writer.Write(SpecialOrderChangesDocument);
			writer.Write(SpecialOrderChangesInternalNotes);
			writer.Write(SpecialOrderChangesNotApproved);
			writer.Write(SpecialOrderCustomField1);
			writer.Write(SpecialOrderCustomField2);
			if (objBitCont["SpecialOrderDate"]) writer.Write(SpecialOrderDate);
			if (objBitCont["SpecialOrderEmailSent"]) writer.Write(SpecialOrderEmailSent);
			if (objBitCont["SpecialOrderExpireDate"]) writer.Write(SpecialOrderExpireDate);
			writer.Write(SpecialOrderExtraFieldsXml);
			writer.Write(SpecialOrderIntegrationData);
			writer.Write(SpecialOrderRouting);
			writer.WriteOptimized(Convert.ToInt32(SpecialOrderSchedulingType));
			writer.WriteOptimized(Convert.ToInt32(specialOrderStatus));
			writer.WriteOptimized(SpecialOrderStatusID);
			writer.WriteOptimized(SpecialOrderStatusIDOriginal);
			writer.WriteOptimized(Convert.ToInt32(SpecialOrderWorkStatus));
			// This write is paired with the content check made when the bits were built. A null or
			// empty drawing occupies no space in the stream.
			if (objBitCont["SpecialUnitDrawing"]) writer.Write(SpecialUnitDrawingNative);
			if (objBitCont["StartByDate"]) writer.Write(StartByDate);
			if (objBitCont["StartOrderDate"]) writer.Write(StartOrderDate);
			if (objBitCont["StartQuoteDate"]) writer.Write(StartQuoteDate);
			if (objBitCont["StartShipDate"]) writer.Write(StartShipDate);
			if (objBitCont["StopOrderDate"]) writer.Write(StopOrderDate);
			if (objBitCont["StopQuoteDate"]) writer.Write(StopQuoteDate);
			if (objBitCont["StopShipDate"]) writer.Write(StopShipDate);
			writer.WriteOptimized(Convert.ToInt32(StopType));
			writer.Write(TaskID);
			if (objBitCont["Tax1"]) writer.Write(Tax1);
			if (objBitCont["Tax2"]) writer.Write(Tax2);
			if (objBitCont["Tax3"]) writer.Write(Tax3);
			if (objBitCont["Tax4"]) writer.Write(Tax4);
			writer.Write(TwoStepExtendedPrice);
			if (objBitCont["TwoStepMarkupAmt"]) writer.Write(TwoStepMarkupAmt);
			if (objBitCont["TwoStepMarkupPct"]) writer.Write(TwoStepMarkupPct);
			writer.Write(TwoStepPrice);
			writer.Write(UnitDrawingHashCheckDigit);
			writer.Write(UnitDrawingHashCode);
			writer.Write(UnitType);
			writer.Write(Warehouse);
			if (objBitCont["Weight"]) writer.Write(Weight);
			// The hash code ID is always written, in optimized form, between Weight and the
			// installation charge.
			writer.WriteOptimized(FENMEROHashCodeID);
			if (objBitCont["InstallationCharge"]) writer.Write(InstallationCharge);
			if (objBitCont["CustomTextField1"]) writer.Write(CustomTextField1);
			if (objBitCont["TotalSurtaxAmount"]) writer.Write(TotalSurtaxAmt);
			writer.WriteOptimized(Convert.ToInt32(this.DelayedReleaseStatus));
			writer.WriteOptimized(ClientSKUID);
			writer.WriteOptimized(ClientSKUVersion);

			// ClientSKU serializes itself only when it is non-null, matching the bit set earlier.
			// Its output follows ClientSKUID and ClientSKUVersion, which are always written.
			if (objBitCont["ClientSKU"]) ClientSKU.GetBinarySerialization(writer);

			// TouchTimes and Warranties are written on every call, with no presence bit guarding
			// them.
			TouchTimes.GetBinarySerialization(writer);
			Warranties.GetBinarySerialization(writer);

			// Several private backing fields are written directly from here onward. The user
			// context and lock type are cast to int and written in optimized form.
			writer.Write(m_sPKGeneratedLineID);
			writer.WriteOptimized((int) m_iUserContext);
			m_oInstallationCharges.GetBinarySerialization(writer);
			writer.WriteOptimized((int) m_oLockType);
			writer.Write(WorkOrderPricingAdjusted);
			writer.Write(ProductTypeID);
			// The retention and held-item lists serialize themselves unconditionally, in that
			// order, before the two branch IDs.
			m_lRetentions.GetBinarySerialization(writer);
			m_lHeldItems.GetBinarySerialization(writer);
			writer.WriteOptimized(ManufacturingBranchID);
			writer.WriteOptimized(ShippingBranchID);

			// The four tax code IDs are optional like the earlier tax amounts, but they are stored
			// near the end, after the branch IDs, using optimized writes.
			if (objBitCont["Tax1ClientsTaxCodeID"]) writer.WriteOptimized(Tax1ClientsTaxCodeID);
			if (objBitCont["Tax2ClientsTaxCodeID"]) writer.WriteOptimized(Tax2ClientsTaxCodeID);
			if (objBitCont["Tax3ClientsTaxCodeID"]) writer.WriteOptimized(Tax3ClientsTaxCodeID);
			if (objBitCont["Tax4ClientsTaxCodeID"]) writer.WriteOptimized(Tax4ClientsTaxCodeID);
			if (objBitCont["ContractAdjustedQuantity"]) writer.Write(ContractAdjustedQuantity);

			TwoStepCompanyDiscounts.GetBinarySerialization(writer);
			AppliedPromotions.GetBinarySerialization(writer);

			// The frame dimensions come straight from their backing fields rather than through
			// properties.
			writer.Write(m_fFrameHeight);
			writer.Write(m_fFrameWidth);
			writer.Write(PackageName);
			writer.Write(PackageNumber);
			writer.Write(SentToBackendSystem);
			writer.Write(CatalogItemType);
			writer.Write(EDIString);

			// TouchQuote is written only when its HasData bit was true, and it comes before
			// OriginalOrderNumber.
			if (objBitCont["TouchQuote"]) TouchQuote.GetBinarySerialization(writer);
			writer.Write(OriginalOrderNumber);
			// SpecialOrderLeadTime is the only field written through WriteNullable, unlike the
			// Write and WriteOptimized calls used for everything else.
			writer.WriteNullable(SpecialOrderLeadTime);
			writer.WriteOptimized((int)CustomerPricingOption);
			writer.Write(BOMXML);

			// The second bit container is written after all field values. Unlike the first one,
			// its bits are the boolean property values themselves, not markers for whether a value
			// follows.
			GetBinarySerializationBitFlags().GetBinarySerialization(writer);
			// CalledFromParent is passed through to ReturnData, which produces the byte array
			// returned from the writer's contents.
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		
		
		/// <summary>
		/// Builds a fresh container that maps each boolean property name to its current value. The
		/// entries for "SpecialOrderApprovalSaved" and "OnceSpecialOrderApproved" read the private
		/// fields m_bSpecialOrderApprovalSaved and m_bOnceApprovedSpecialOrder, so their keys
		/// differ from the field names. Because values are looked up by key, renaming a key changes
		/// what is written, and the reading side must use the same string. Adding an entry puts one
		/// more bit into the trailing container of every serialized line item.
		/// </summary>
		private WeltaRia.WebCommon.FENMEROBitContainerCollection GetBinarySerializationBitFlags()
		{
			//Return a collection of the booleans to write out as a container.
			return new WeltaRia.WebCommon.FENMEROBitContainerCollection()
			{
				["ApplyDiscToOverriddenDealerPrice"] = ApplyDiscToOverriddenDealerPrice,
				["Backordered"] = Backordered,
				["CalculatePrice"] = CalculatePrice,
				["CanHaveServiceCharge"] = CanHaveServiceCharge,
				["Commissionable"] = Commissionable,
				["CreatedByInternalUser"] = CreatedByInternalUser,
				["CustomerListPriceLocked"] = CustomerListPriceLocked,
				["CustomerPriceLocked"] = CustomerPriceLocked,
				["DealerPriceLocked"] = DealerPriceLocked,
				["DealerQuotePriceLocked"] = DealerQuotePriceLocked,
				["Deleted"] = Deleted,
				["Discountable"] = Discountable,
				["FreightTaxable"] = FreightTaxable,
				["HasHadPrimesLoaded"] = HasHadPrimesLoaded,
				["IsManagedAccessory"] = IsManagedAccessory,
				["IsPKGenerated"] = IsPKGenerated,
				["LaborTaxable"] = LaborTaxable,
				["LockOutServiceFlag"] = LockOutServiceFlag,
				["MarginPreferencesSet"] = MarginPreferencesSet,
				["MarkupPctSetByConfigurator"] = MarkupPctSetByConfigurator,
				["NeedsCustomColor"] = NeedsCustomColor,
				["OverrideCustomerPrice"] = OverrideCustomerPrice,
				["OverrideDealerDiscount"] = OverrideDealerDiscount,
				["OverrideDealerPrice"] = OverrideDealerPrice,
				["PackageSeparate"] = PackageSeparate,
				["PreFinished"] = this.PreFinished,
				["QuantityCanHaveDecimal"] = QuantityCanHaveDecimal,
				["RushOrder"] = RushOrder,
				["SendToManufacturing"] = SendToManufacturing,
				["ShowInPOView"] = ShowInPOView,
				["SpecialOrderApproval"] = SpecialOrderApproval,
				["SpecialOrderCanCopy"] = SpecialOrderCanCopy,
				["SpecialOrderOpened"] = SpecialOrderOpened,
				["SpecialOrderProcessComplete"] = SpecialOrderProcessComplete,
				["SpecialOrderQuantityReapproval"] = SpecialOrderQuantityReapproval,
				["SpecialOrderUnit"] = SpecialOrderUnit,
				["SpecialUnitDrawingSet"] = SpecialUnitDrawingSet,
				["SpecialUnitPricingSet"] = SpecialUnitPricingSet,
				["Tax3Frozen"] = Tax3Frozen,
				["Tax4Frozen"] = Tax4Frozen,
				["CustomerIsTaxable"] = CustomerIsTaxable,
				["UpdateLine"] = UpdateLine,
				["ZeroPrice"] = ZeroPrice,
				["ManufacturerPricingLocked"] = ManufacturerPricingLocked,
				["SpecialOrderApprovalSaved"] = m_bSpecialOrderApprovalSaved,
				["OnceSpecialOrderApproved"] = m_bOnceApprovedSpecialOrder,
				["DealerIsTaxable"] = DealerIsTaxable,
				["DealerTaxableLocked"] = DealerTaxableLocked,
				["CustomerTaxableLocked"] = CustomerTaxableLocked,
				["ManufacturingNotRequired"] = ManufacturingNotRequired,
				["HasPKCustomSetupCharge"] = HasPKCustomSetupCharge,
				["IsDoor"] = IsDoor,
				["IsScreen"] = IsScreen,
				["UseLinealFeet"] = UseLinealFeet,
				["ProductCodeLocked"] = ProductCodeLocked,
				["HiddenLine"] = HiddenLine,
				["IndependentCustomerPrice"] = IndependentCustomerPrice,
				["Invoiceable"] = Invoiceable,
				["PrintSuppressFlag"] = PrintSuppressFlag,
				["PKPreFinished"] = PKPreFinished,
				["PricingComplete"] = PricingComplete,
				["ExtendedInstallWarranty"] = ExtendedInstallWarranty,
				["PKExtendedInstallWarranty"] = PKExtendedInstallWarranty,
				["IsRemake"] = IsRemake,
				//Special Order Bit Flags below

				["SpecialOrderGlass"] = SpecialOrderGlass,
				["SpecialOrderWoodType"] = SpecialOrderWoodType,
				["SpecialOrderSize"] = SpecialOrderSize,
				["SpecialOrderGrilles"] = SpecialOrderGrilles,
				["SpecialOrderAccessory"] = SpecialOrderAccessory,
				["SpecialOrderOther"] = SpecialOrderOther
			};
		}
	}
}
