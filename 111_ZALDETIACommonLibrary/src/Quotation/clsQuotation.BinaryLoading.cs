/*
 * Rebuilds one quotation revision from a binary stream whose fields must be read in exactly the
 * order the writer produced them. A version marker comes first, then a bit-flag collection that
 * records which optional fields were written. Each optional field is read only when its flag is
 * set, and every other field is read unconditionally. Nested members load themselves in place from
 * the same reader, so they consume their own bytes in sequence. A second flag collection at the
 * very end is passed to ReadBinarySerializationBitFlags, and the reader is closed only for a
 * top-level load.
 */
using QuoteStatusGroups = ZALDETIA.CommonLibrary.Quotation;
using QuoteServiceTypes = ZALDETIA.CommonLibrary.Quotation;
namespace ZALDETIA.CommonLibrary.Quotation
{
	using System;
	using System.Data.SqlClient;
	using System.Xml.Serialization;

	using ZALDETIA.CommonLibrary.Scheduling;

	using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary.ABTesting;

	/// <summary>
	///     A single versioned revision of a quotation.  Objects of this class are meant to be stored as
	///     part of Quotation
	/// </summary>
	public partial class clsQuotation : WELLERIABinarySerialization
	{
		/// <summary>
		/// Loads every member from the reader in a fixed order, so inserting, removing, reordering
		/// or resizing any read shifts all following reads onto the wrong bytes. CalledFromParent
		/// is true when this quotation is embedded in a larger stream that the caller is still
		/// reading.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Only format version 1 is accepted. Any other marker throws before a single field is
			// assigned.
			if (reader.ReadOptimizedInt16() != 1)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			// The presence flags have to be loaded before any field, because the optional reads
			// below test them by string key. Those keys must match the writer's keys exactly.
			FENMEROBitContainerCollection bitFlags = CreateFENMEROBitContainerCollection();
			bitFlags.LoadBinarySerialization(reader);
			this.AdditionalFields = reader.ReadString();
			// The line-item master list arrives as one byte array that the helper decodes
			// separately. Its internal layout therefore does not affect the reader's position
			// beyond that array.
			this.AllLineItemMasters = BaseSerializationHelper.LoadGuidBinarySerialization(reader.ReadByteArray());
			this.AuthorizationNumber = reader.ReadString();
			this.Block = reader.ReadString();
			// When a date flag is clear, nothing is read and the property keeps whatever value it
			// held before loading began.
			if (bitFlags["BookDate"])
				this.BookDate = reader.ReadDateTime();
			// Enums are stored as optimized integers and cast directly. A number with no matching
			// member still casts without error and yields an unnamed enum value.
			this.Cancled = (QuoteStatusGroups.CanceledStatus)reader.ReadOptimizedInt32();
			// Nested collections load in place from the shared reader. They must already be
			// non-null here, or the call throws before reading.
			this.QuotePayments.LoadBinarySerialization(reader);
			this.ChangeOrderNumber = reader.ReadInt32();
			this.ChildType = (ChildQuoteTypes)reader.ReadOptimizedInt32();
			this.ChildQuotes.LoadBinarySerialization(reader);
			this.ClientID = reader.ReadGuid();
			this.clientinfo.LoadBinarySerialization(reader);
			this.ClientIntegrationID = reader.ReadString();
			this.ClientIntegrationID2 = reader.ReadString();
			this.ClientTaxCodeID = reader.ReadInt32();
			if (bitFlags["CompletionDate"])
				this.CompletionDate = reader.ReadDateTime();
			this.ConfiguratorPreferences.LoadBinarySerialization(reader);
			if (bitFlags["ContractDate"])
				this.ContractDate = reader.ReadDateTime();
			// The margin and other preference values are read as singles into the f-prefixed
			// members. The flag keys use the unprefixed names.
			if (bitFlags["CPCMarginAmtPreference"])
				this.fCPCMarginAmtPreference = reader.ReadSingle();
			if (bitFlags["CPCMarginPctPreference"])
				this.fCPCMarginPctPreference = reader.ReadSingle();
			this.CPRNumber = reader.ReadString();
			if (bitFlags["CreationDate"])
				this.CreationDate = reader.ReadDateTime();
			if (bitFlags["CreditCashDiscountPct"])
				this.CreditCashDiscountPct = reader.ReadDouble();
			this.CreditComments = reader.ReadString();
			if (bitFlags["CreditDiffAmt1"])
				this.CreditDiffAmt1 = reader.ReadDouble();
			if (bitFlags["CreditDiffAmt2"])
				this.CreditDiffAmt2 = reader.ReadDouble();
			if (bitFlags["CreditDiffAmt3"])
				this.CreditDiffAmt3 = reader.ReadDouble();
			this.CreditMemoNumber = reader.ReadString();
			this.CreditRGA = reader.ReadString();
			if (bitFlags["CustomerDeliveryDate"])
				this.CustomerDeliveryDate = reader.ReadDateTime();
			// Payment terms use the optimized integer read while the tax code next to it uses a
			// full Int32. The writer must use the same width for each one.
			this.CustomerPaymentTermsID = reader.ReadOptimizedInt32();
			this.CustomerTaxCodeID = reader.ReadInt32();
			// Six single-byte custom slots, which are always present.
			this.Custom1Tiny = reader.ReadByte();
			this.Custom2Tiny = reader.ReadByte();
			this.Custom3Tiny = reader.ReadByte();
			this.Custom4Tiny = reader.ReadByte();
			this.Custom5Tiny = reader.ReadByte();
			this.Custom6Tiny = reader.ReadByte();
			if (bitFlags["DateRequested"])
				this.DateRequested = reader.ReadDateTime();
			this.DealerPONumber = reader.ReadString();
			this.DealerVendors.LoadBinarySerialization(reader);
			this.QuoteAttachments.LoadBinarySerialization(reader);
			// A new PaymentInformation is created only when the flag is set. Otherwise
			// DepositInformation keeps its prior value.
			if (bitFlags["DepositInformation"])
			{
				this.DepositInformation = new PaymentInformation();
				this.DepositInformation.LoadBinarySerialization(reader);
			}
			this.sDisclaimerPreference = reader.ReadString();
			this.DiscountCodePreferences.LoadBinarySerialization(reader);
			this.DropNumber = reader.ReadString();
			if (bitFlags["EngineeringDate"])
				this.EngineeringDate = reader.ReadDateTime();
			this.EventID = reader.ReadInt32();
			if (bitFlags["ExpirationDate"])
				this.ExpirationDate = reader.ReadDateTime();
			// ExtraFields is read by a helper straight from the reader, unlike AllLineItemMasters,
			// which is first pulled out as a byte array.
			this.ExtraFields = BaseSerializationHelper.LoadStringBinarySerialization(reader);
			if (bitFlags["FirstOrderDate"])
				this.FirstOrderDate = reader.ReadDateTime();
			if (bitFlags["FirstSentToEngineeringDate"])
				this.FirstSentToEngineeringDate = reader.ReadDateTime();
			this.FOB = (FOB)reader.ReadOptimizedInt32();
			if (bitFlags["FreightAmtPreference"])
				this.fFreightAmtPreference = reader.ReadSingle();
			if (bitFlags["FreightPctPreference"])
				this.fFreightPctPreference = reader.ReadSingle();
			this.IntegrationID = reader.ReadString();
			this.InvoiceID = reader.ReadString();
			this.JobSiteID = reader.ReadOptimizedGuid();
			if (bitFlags["LaborAmtPreference"])
				this.fLaborAmtPreference = reader.ReadSingle();
			if (bitFlags["LaborPctPreference"])
				this.fLaborPctPreference = reader.ReadSingle();
			this.LastServerUpdate = reader.ReadDateTime();
			if (bitFlags["LoadDate"])
				this.LoadDate = reader.ReadDateTime();
			this.Location = (QuoteLocations)reader.ReadOptimizedInt32();
			this.Lot = reader.ReadString();
			// Managed accessories are decoded from their own byte array only when flagged.
			if (bitFlags["ManagedAccessories"])
				this.ManagedAccessories = ManagedAccessory.LoadBinarySerialization(reader.ReadByteArray());
			if (bitFlags["MarginAmtPreference"])
				this.fMarginAmtPreference = reader.ReadSingle();
			if (bitFlags["MarginPctPreference"])
				this.fMarginPctPreference = reader.ReadSingle();
			this.MarkupType = (MarkupTypes)reader.ReadOptimizedInt32();
			if (bitFlags["MarkupTypeFromDealerPoint"])
				this.m_eMarkupTypeFromDealerPoint = (MarkupTypes)reader.ReadOptimizedInt32();
			this.Model = reader.ReadString();
			// The new-quote question values are kept as raw bytes and are not decoded here.
			this.NewQuoteQuestionValuesNative = reader.ReadByteArray();
			this.m_iNextChildNumber = reader.ReadInt32();
			this.NextItemID = reader.ReadInt32();
			this.Notes = reader.ReadString();
			this.NumberOfTimesOrdered = reader.ReadOptimizedInt32();
			// Opportunity loads into its existing instance rather than a new one, so the instance
			// must exist whenever the flag is set.
			if (bitFlags["Opportunity"])
				this.Opportunity.LoadBinarySerialization(reader);
			if (bitFlags["OrderAcknowledgementDate"])
				this.OrderAcknowledgementDate = reader.ReadDateTime();
			this.OrderAcknowledgementType = (OrderAcknowledgementTypes)reader.ReadOptimizedInt32();
			if (bitFlags["OrderDate"])
				this.OrderDate = reader.ReadDateTime();
			if (bitFlags["OrderDateTime"])
				this.OrderDateTime = reader.ReadDateTime();
			this.ParentClientID = reader.ReadOptimizedGuid();
			this.ParentQuotes.LoadBinarySerialization(reader);
			if (bitFlags["PaymentDiscountAmount"])
				this.PaymentDiscountAmount = reader.ReadDouble();
			if (bitFlags["PaymentDiscountPercent"])
				this.PaymentDiscountPercent = reader.ReadDouble();
			if (bitFlags["PaymentInformation"])
			{
				this.PaymentInformation = new PaymentInformation();
				this.PaymentInformation.LoadBinarySerialization(reader);
			}
			this.PayTermsCode = reader.ReadString();
			// The tag is filled in a local copy, machine GUID first and then user GUID, and
			// assigned to PIT in one step.
			PersonalInfoTag personalInfoTag = default(PersonalInfoTag);
			personalInfoTag.gMachineID = reader.ReadGuid();
			personalInfoTag.gUserID = reader.ReadGuid();
			this.PIT = personalInfoTag;
			this.PONumber = reader.ReadString();
			// This flagged block reads twelve values but keeps only POOrderRoutingID. The others
			// are read and discarded so the reader moves past them in the order double, bool, int,
			// double, string, bool, double, bool, double, double, bool, bool.
			if (bitFlags["POOrderRouting"])
			{
				reader.ReadDouble();
				reader.ReadBoolean();
				this.POOrderRoutingID = reader.ReadInt32();
				reader.ReadDouble();
				reader.ReadString();
				reader.ReadBoolean();
				reader.ReadDouble();
				reader.ReadBoolean();
				reader.ReadDouble();
				reader.ReadDouble();
				reader.ReadBoolean();
				reader.ReadBoolean();
			}
			// The purchase-order status is always present, even when the routing block above was
			// absent.
			this.POStatusCode = reader.ReadOptimizedInt32();
			if (bitFlags["PricingProfileID"])
				this.PricingProfileID = reader.ReadOptimizedInt32();
			this.Preferences = reader.ReadString();
			if (bitFlags["PriceAdjustmentFactor"])
				this.PriceAdjustmentFactor = reader.ReadSingle();
			this.PriceBook = reader.ReadInt32();
			this.PriceBookBackendName = reader.ReadString();
			if (bitFlags["PriceLockExpiration"])
				this.PriceLockExpiration = reader.ReadDateTime();
			if (bitFlags["PriceLockReference"])
				this.PriceLockReference = reader.ReadDateTime();
			if (bitFlags["PriceProtectionDate"])
				this.PriceProtectionDate = reader.ReadDateTime();
			this.ProjectName = reader.ReadString();
			this.ProjectOwner.LoadBinarySerialization(reader);
			// LinePKAttributes loads in the middle of the header strings. Its position in the
			// sequence matters, not its meaning.
			this.LinePKAttributes.LoadBinarySerialization(reader);
			this.QuotationAddress = reader.ReadString();
			this.QuotationID = reader.ReadGuid();
			this.QuotationName = reader.ReadString();
			this.QuoteDataVersion = reader.ReadOptimizedInt32();
			this.QuoteError = (Quotation.QuoteErrors)reader.ReadOptimizedInt32();
			this.QuoteErrorMessage = reader.ReadString();
			this.QuoteFlag = (Quotation.QuoteFlags)reader.ReadOptimizedInt32();
			this.QuoteFlagMessage = reader.ReadString();
			// The quote header loads itself from the reader before its flagged expandable date and
			// the always-present expandable integer are read.
			this.QuoteHeader.LoadBinarySerialization(reader);
			if (bitFlags["QuoteHeaderExpandableDateField"])
				this.QuoteHeaderExpandableDateField = reader.ReadDateTime();
			this.QuoteHeaderExpandableField = reader.ReadInt32();
			this.QuoteNumber = reader.ReadString();
			this.quoteShippingInfo.LoadBinarySerialization(reader);
			this.QuoteTemplateID = reader.ReadInt32();
			this.QuoteType = (QuoteStatusGroups.QuoteTypes)reader.ReadOptimizedInt32();
			this.QuoteVerificationCompletedUserID = reader.ReadOptimizedGuid();
			this.QuoteVerificationStatus = (QuoteStatusGroups.QuoteVerificationStatuses)reader.ReadOptimizedInt32();
			this.QuoteVerificationStatusModifiedUserID = reader.ReadOptimizedGuid();
			// The workflow queue status and its last-changed date are both unconditional. They
			// have no presence flags.
			this.WorkflowQueueQuoteStatus = reader.ReadOptimizedInt32();
			this.WorkflowQueueLastChangedDate = reader.ReadDateTime();
			if (bitFlags["RestockPct"])
				this.RestockPct = reader.ReadDouble();
			this.RevisionNumber = reader.ReadInt32();
			this.SalesRepCode = reader.ReadString();
			if (bitFlags["SessionDefaultDiscount"])
				this.SessionDefaultDiscount = reader.ReadDouble();
			this.SetupCharges.LoadBinarySerialization(reader);
			if (bitFlags["ShipDate"])
				this.ShipDate = reader.ReadDateTime();
			this.ShipHash = reader.ReadString();
			// ShippingInfo loads only when flagged, yet quoteShippingInfo was loaded
			// unconditionally earlier. The two are separate reads from the stream.
			if (bitFlags["ShippingInfo"])
				this.ShippingInfo.LoadBinarySerialization(reader);
			if (bitFlags["ShippingMethodID"])
				this.ShippingMethodID = reader.ReadGuid();
			if (bitFlags["ShippingZoneID"])
				this.ShippingZoneID = reader.ReadGuid();
			if (bitFlags["SiteMeasurementDate"])
				this.SiteMeasurementDate = reader.ReadDateTime();
			this.SiteMeasurementStatus = (QuoteStatusGroups.SiteMeasurementStatuses)reader.ReadOptimizedInt32();
			this.SourceQuoteID = reader.ReadOptimizedGuid();
			this.SpecialOrderApprovalNotes = reader.ReadString();
			this.SpecialOrderAssignedToUserID = reader.ReadOptimizedGuid();
			this.SpecialOrderAttachmentData = reader.ReadByteArray();
			// The multi-attachment data comes back as a general object and is cast to an array of
			// byte arrays. A stored object of another type throws InvalidCastException.
			this.SpecialOrderAttachmentDataMulti = (byte[][])reader.ReadObject();
			this.SpecialOrderAttachmentFileName = reader.ReadString();
			this.SpecialOrderAttachmentFileNameMulti = reader.ReadStringArray();
			if (bitFlags["SpecialOrderExpireDate"])
				this.SpecialOrderExpireDate = reader.ReadDateTime();
			this.SpecialOrderExtraFieldsXml = reader.ReadString();
			this.SpecialOrderOwnerUserID = reader.ReadOptimizedGuid();
			this.SpecialOrderStatusID = reader.ReadOptimizedInt32();
			this.SpecialOrderWorkStatus = (QuoteStatusGroups.SpecialOrderWorkStatuses)reader.ReadOptimizedInt32();
			// The routing charge is unboxed from a general object. A stored null throws
			// NullReferenceException, and a boxed value of another type, such as an int, throws
			// InvalidCastException.
			this.SpecialRoutingCharge = (double)reader.ReadObject();
			if (bitFlags["StartOrderDate"])
				this.StartOrderDate = reader.ReadDateTime();
			if (bitFlags["StartQuoteDate"])
				this.StartQuoteDate = reader.ReadDateTime();
			if (bitFlags["StartShipDate"])
				this.StartShipDate = reader.ReadDateTime();
			// Status and PreServerProcessingStatus share the same enum type and are read back to
			// back.
			this.Status = (QuoteStatusGroups.QuoteStatus)reader.ReadOptimizedInt32();
			this.PreServerProcessingStatus = (QuoteStatusGroups.QuoteStatus)reader.ReadOptimizedInt32();
			if (bitFlags["StopOrderDate"])
				this.StopOrderDate = reader.ReadDateTime();
			if (bitFlags["StopQuoteDate"])
				this.StopQuoteDate = reader.ReadDateTime();
			if (bitFlags["StopShipDate"])
				this.StopShipDate = reader.ReadDateTime();
			if (bitFlags["Tax1Preference"])
				this.dTax1Preference = reader.ReadDouble();
			if (bitFlags["Tax2Preference"])
				this.dTax2Preference = reader.ReadDouble();
			// Tax3 and Tax4 are stored as doubles but narrowed to float. For example, 8.123456789
			// comes back as about 8.123457.
			if (bitFlags["Tax3"])
				this.Tax3 = (float)reader.ReadDouble();
			if (bitFlags["Tax4"])
				this.Tax4 = (float)reader.ReadDouble();
			if (bitFlags["TaxRateAmount"])
				this.TaxRateAmount = reader.ReadDouble();
			if (bitFlags["TaxRatePercent"])
				this.TaxRatePercent = reader.ReadDouble();
			this.Token = reader.ReadString();
			if (bitFlags["TotalDealerH"])
				this.TotalDealerH = reader.ReadDouble();
			if (bitFlags["TotalDealerMisc"])
				this.TotalDealerMisc = reader.ReadDouble();
			if (bitFlags["TotalDealerSH"])
				this.TotalDealerSH = reader.ReadDouble();
			if (bitFlags["TotalDealerTax1"])
				this.TotalDealerTax1 = reader.ReadDouble();
			if (bitFlags["TotalDealerTax2"])
				this.TotalDealerTax2 = reader.ReadDouble();
			if (bitFlags["TotalFreightCharges"])
				this.TotalFreightCharges = reader.ReadDouble();
			if (bitFlags["TotalSalesTax"])
				this.TotalSalesTax = reader.ReadDouble();
			this.TrackingNumber = reader.ReadString();
			this.TwoStepCompanyID = reader.ReadOptimizedGuid();
			if (bitFlags["TwoStepMarginAmtPreference"])
				this.TwoStepMarginAmtPreference = reader.ReadSingle();
			if (bitFlags["TwoStepMarginPctPreference"])
				this.TwoStepMarginPctPreference = reader.ReadSingle();
			this.UserQuoteNumber = reader.ReadString();
			if (bitFlags["WarrantyInfo"])
				this.WarrantyInfo.LoadBinarySerialization(reader);
			// The surtax amount, limit and rate are stored as decimals, each behind its own flag.
			if (bitFlags["TotalSurtaxAmt"])
				this.TotalSurtaxAmt = reader.ReadDecimal();
			if (bitFlags["TotalSurtaxLimit"])
				this.TotalSurtaxLimit = reader.ReadDecimal();
			if (bitFlags["TotalSurtaxRate"])
				this.TotalSurtaxRate = reader.ReadDecimal();
			this.WasCertified = reader.ReadOptimizedInt32();
			this.WindowStore = reader.ReadInt32();
			this.XMLAcknowledgement = reader.ReadString();
			this.XMLCertificate = reader.ReadString();
			// The construction type and subtype are read as full 32-bit integers rather than
			// optimized ones, unlike most enums here.
			this.ConstructionType = (QuoteConstructionType)reader.ReadInt32();
			this.ConstructionSubType = (QuoteConstructionSubType)reader.ReadInt32();
			this.BusinessSegment = reader.ReadOptimizedInt32();
			this.OrderType = reader.ReadOptimizedInt32();
			this.TeamMember = reader.ReadString();
			this.CurrencyID = reader.ReadInt32();
			this.LastQuoteHeaderChange = reader.ReadDateTime();
			this.ServiceType = (QuoteServiceTypes.ServiceTypes)reader.ReadOptimizedInt32();
			this.PKCustomSetupChargeRemoved = reader.ReadBoolean();
			if (bitFlags["QuoteWFInfo"])
				this.QuoteWFInfo.LoadBinarySerialization(reader);
			if (bitFlags["TemplateInfo"])
				this.TemplateInfo.LoadBinarySerialization(reader);
			// The retention bill date uses the optimized DateTime read and has no presence flag.
			this.RetentionBillDate = reader.ReadOptimizedDateTime();
			this.m_ShippingBranchID = reader.ReadOptimizedGuid();
			this.ClientDisclaimerID = reader.ReadInt32();
			// Insurance charges, the deletion list and the billing info each load in place, one
			// after another.
			this.InsuranceCharges.LoadBinarySerialization(reader);
			this.LineItemMasterListToDelete.LoadBinarySerialization(reader);
			this.QuoteBillingInfo.LoadBinarySerialization(reader);
			this.ProjectID = reader.ReadOptimizedInt32();
			if (bitFlags["ProjectInfo"])
				this.ProjectInfo.LoadBinarySerialization(reader);
			this.PromotionID = reader.ReadInt32();
			this.TwoStepCompanyMarkupPriceType = (WeltaRia.WebCommon.TwoStepCompanyMarkupPriceTypes)reader.ReadOptimizedInt32();
			if (bitFlags["OrderVerificationFields"])
				this.OrderVerificationFields.LoadBinarySerialization(reader);
			this.PriceProtectionStatus = (QuoteStatusGroups.PriceProtectionStatuses)reader.ReadOptimizedInt32();
			this.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)reader.ReadOptimizedInt32();
			this.TwoStepCompanyDiscounts.LoadBinarySerialization(reader);
			this.QuoteDiscounts.LoadBinarySerialization(reader);
			this.QuoteDiscountTotal.LoadBinarySerialization(reader);
			// Stored price totals are loaded directly into their members, so the values come back
			// exactly as saved.
			this.m_dTotalDealerPrice = reader.ReadDouble();
			this.m_dTotalTwoStepPrice = reader.ReadDouble();
			this.m_dTotalCustomerPrice = reader.ReadDouble();
			this.m_dbOriginalTotalCustomerPrice = reader.ReadDouble();
			this.TotalCustomerPriceWithoutDiscount = reader.ReadDouble();
			this.TotalDealerPriceWithoutDiscount = reader.ReadDouble();
			// Ship date exclusions load only when flagged. The locked flag that follows is always
			// read.
			if (bitFlags["ShipDateExclusions"])
				this.ShipDateExclusions.LoadBinarySerialization(reader);
			this.ShipDateLocked = reader.ReadBoolean();
			this.IntegrationID2 = reader.ReadString();
			// Both integer integration IDs are 64-bit reads.
			this.IntegrationIDINT = reader.ReadInt64();
			this.IntegrationIDINT2 = reader.ReadInt64();
			// Unlike the other enums, DevFundStatus is stored by member name and parsed with
			// Enum.Parse. An unknown name throws ArgumentException, and renaming a member breaks
			// older data while reordering members does not.
			if (bitFlags["DevFundStatus"])
				this.DevFundStatus = (QuoteStatusGroups.DevFundStatuses)Enum.Parse(typeof(QuoteStatusGroups.DevFundStatuses), reader.ReadString());
			if (bitFlags["DevFundDate"])
				this.DevFundDate = reader.ReadDateTime();
			if (bitFlags["DevFundEst"])
				this.DevFundEst = reader.ReadDecimal();
			// Product group lists are read as string lists only when flagged. Otherwise the
			// properties keep their prior values.
			if (bitFlags["AssociatedProductGroups"])
				this.AssociatedProductGroups = reader.ReadList<string>();
			if (bitFlags["BaseProductGroups"])
				this.BaseProductGroups = reader.ReadList<string>();
			if (bitFlags["TouchQuote"])
				this.TouchQuote.LoadBinarySerialization(reader);
			this.WebContainerType = (WebContainerType)reader.ReadOptimizedInt32();
			// This unconditional read assigns POOrderRoutingID again. Whatever value the flagged
			// routing block set earlier is replaced here.
			this.POOrderRoutingID = reader.ReadInt32();
			// A new test-code collection is built from the reader only when flagged.
			if (bitFlags["TestCodes"])
				this.TestCodes = new ABTestCodeCollection(reader);
			// The flag key QuoteEffectiveDate differs from the property name EffectiveDate. The
			// keys follow the writer, not the property names.
			if (bitFlags["QuoteEffectiveDate"])
				this.EffectiveDate = reader.ReadDateTime();
			this.HashCodeTypeVersion = (QuoteHashCodeTypeVersion)reader.ReadOptimizedInt32();
			this.MyBuildTokenId = reader.ReadOptimizedGuid();
			if (bitFlags["ViewPhotos"])
				this.ViewPhotos.LoadBinarySerialization(reader);
			this.OrderBy = reader.ReadOptimizedGuid();
			this.WebCustomerID = reader.ReadOptimizedInt32();
			// A second flag collection is read after every field, so the writer must emit it last.
			// ReadBinarySerializationBitFlags receives it once it has been fully loaded.
			FENMEROBitContainerCollection bitFlags2 = new FENMEROBitContainerCollection();
			bitFlags2.LoadBinarySerialization(reader);
			this.ReadBinarySerializationBitFlags(bitFlags2);
			// The reader is closed only for a top-level load. When a parent is streaming this
			// quotation inside its own data, closing here would cut off the parent's remaining
			// reads.
			if (!CalledFromParent)
				reader.Close();
		}
	}
}
