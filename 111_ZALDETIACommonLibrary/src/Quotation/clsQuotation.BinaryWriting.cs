/*
 * Serializes a quotation into a binary stream through a SerializationWriter, for the shared
 * binary-serialization base class. The method first writes a version marker. It then builds a set
 * of named bit flags, mostly by comparing each optional field against a freshly constructed quote,
 * and writes the flags ahead of the data. Fields and sub-objects follow in a fixed order, and
 * optional ones are written only when their flag is set. The private helper supplies the list of
 * flag names, and every flag the method sets or reads must appear in it. The writer's buffer is
 * shared by every nested GetBinarySerialization call, so the order of calls defines the stream
 * layout.
 */
using System;
using System.Web;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using Ionic.Zip;
using Microsoft.VisualBasic;

using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Header information
	/// </summary>
	public partial class clsQuotation : WELLERIABinarySerialization
	{
		/// <summary>
		/// Produces the quote's binary form by writing into the shared writer; CalledFromParent is
		/// passed on unchanged to SerializationWriter.ReturnData at the end, which decides what
		/// comes back.
		/// </summary>
		protected override byte[] GetBinarySerialization( SerializationWriter writer, bool CalledFromParent )
		{
			// The format version is written first, ahead of the flags, so it is the first value in
			// the quote's section of the stream.
			writer.WriteOptimized( (short)1 );//Version
			// A new quote serves as the baseline of default values. A field equal to what the
			// constructor leaves in it costs only its flag bit. Changing constructor defaults
			// therefore changes which fields end up in the stream.
			clsQuotation oDefaultValues = new clsQuotation( );
			//Create Bit Flags
			FENMEROBitContainerCollection bitCollection = CreateFENMEROBitContainerCollection();
			// Example: a quote whose BookDate still equals the fresh quote's BookDate gets false
			// here, and the guarded write of BookDate further down is skipped.
			bitCollection[ "BookDate" ] = oDefaultValues.BookDate != this.BookDate;
			bitCollection[ "CompletionDate" ] = oDefaultValues.CompletionDate != this.CompletionDate;
			bitCollection[ "ContractDate" ] = oDefaultValues.ContractDate != this.ContractDate;
			bitCollection[ "CPCMarginAmtPreference" ] = oDefaultValues.CPCMarginAmtPreference != this.CPCMarginAmtPreference;
			bitCollection[ "CPCMarginPctPreference" ] = oDefaultValues.CPCMarginPctPreference != this.CPCMarginPctPreference;
			bitCollection[ "CreationDate" ] = oDefaultValues.CreationDate != this.CreationDate;
			bitCollection[ "CreditCashDiscountPct" ] = oDefaultValues.CreditCashDiscountPct != this.CreditCashDiscountPct;
			bitCollection[ "CreditDiffAmt1" ] = oDefaultValues.CreditDiffAmt1 != this.CreditDiffAmt1;
			bitCollection[ "CreditDiffAmt2" ] = oDefaultValues.CreditDiffAmt2 != this.CreditDiffAmt2;
			bitCollection[ "CreditDiffAmt3" ] = oDefaultValues.CreditDiffAmt3 != this.CreditDiffAmt3;
			bitCollection[ "CustomerDeliveryDate" ] = oDefaultValues.CustomerDeliveryDate != this.CustomerDeliveryDate;
			bitCollection[ "DateRequested" ] = oDefaultValues.DateRequested != this.DateRequested;
			// Not a default comparison: the deposit block is written only when the object exists
			// and its HaveData reports content, so an empty but non-null deposit adds no bytes.
			bitCollection[ "DepositInformation" ] = ( DepositInformation != null && DepositInformation.HaveData( ) );
			bitCollection[ "DiscountAmount" ] = oDefaultValues.DiscountAmount != this.DiscountAmount;
			bitCollection[ "DiscountPercent" ] = oDefaultValues.DiscountPercent != this.DiscountPercent;
			bitCollection[ "EngineeringDate" ] = oDefaultValues.EngineeringDate != this.EngineeringDate;
			bitCollection[ "ExpirationDate" ] = oDefaultValues.ExpirationDate != this.ExpirationDate;
			bitCollection[ "FirstOrderDate" ] = oDefaultValues.FirstOrderDate != this.FirstOrderDate;
			bitCollection[ "FirstSentToEngineeringDate" ] = oDefaultValues.FirstSentToEngineeringDate != this.FirstSentToEngineeringDate;
			bitCollection[ "FreightAmtPreference" ] = oDefaultValues.FreightAmtPreference != this.FreightAmtPreference;
			bitCollection[ "FreightPctPreference" ] = oDefaultValues.FreightPctPreference != this.FreightPctPreference;
			bitCollection[ "LaborAmtPreference" ] = oDefaultValues.LaborAmtPreference != this.LaborAmtPreference;
			bitCollection[ "LaborPctPreference" ] = oDefaultValues.LaborPctPreference != this.LaborPctPreference;
			bitCollection[ "LoadDate" ] = oDefaultValues.LoadDate != this.LoadDate;
			// Flagged only for a non-null list with at least one entry; null and empty lists are
			// treated alike.
			bitCollection[ "ManagedAccessories" ] = ( ManagedAccessories != null && ManagedAccessories.Count > 0 );
			bitCollection[ "MarginAmtPreference" ] = oDefaultValues.MarginAmtPreference != this.MarginAmtPreference;
			bitCollection[ "MarginPctPreference" ] = oDefaultValues.MarginPctPreference != this.MarginPctPreference;
			// An opportunity whose ID is the string "-1" counts as absent, just like a null one,
			// so its block is not written.
			bitCollection[ "Opportunity" ] = ( ( this.Opportunity != null ) && ( this.Opportunity.ID != "-1" ) );
			bitCollection[ "OrderAcknowledgementDate" ] = oDefaultValues.OrderAcknowledgementDate != this.OrderAcknowledgementDate;
			bitCollection[ "OrderDate" ] = oDefaultValues.OrderDate != this.OrderDate;
			bitCollection[ "OrderDateTime" ] = oDefaultValues.OrderDateTime != this.OrderDateTime;
			bitCollection[ "PaymentDiscountAmount" ] = oDefaultValues.PaymentDiscountAmount != this.PaymentDiscountAmount;
			bitCollection[ "PaymentDiscountPercent" ] = oDefaultValues.PaymentDiscountPercent != this.PaymentDiscountPercent;
			// Same rule as DepositInformation: the object must be non-null and report data through
			// HaveData.
			bitCollection[ "PaymentInformation" ] = ( this.PaymentInformation != null && this.PaymentInformation.HaveData( ) ); 
			bitCollection[ "PriceAdjustmentFactor" ] = oDefaultValues.PriceAdjustmentFactor != this.PriceAdjustmentFactor;
			bitCollection[ "PriceLockExpiration" ] = oDefaultValues.PriceLockExpiration != this.PriceLockExpiration;
			bitCollection[ "PriceLockReference" ] = oDefaultValues.PriceLockReference != this.PriceLockReference;
			bitCollection[ "PriceProtectionDate" ] = oDefaultValues.PriceProtectionDate != this.PriceProtectionDate;
			// Flagged on presence, not on difference from the default. This guarantees that the
			// later PricingProfileID.Value read only happens when the nullable holds a value.
			bitCollection[ "PricingProfileID" ] = this.PricingProfileID != null;
			bitCollection[ "QuoteHeaderExpandableDateField" ] = oDefaultValues.QuoteHeaderExpandableDateField != this.QuoteHeaderExpandableDateField;
			bitCollection[ "RestockPct" ] = oDefaultValues.RestockPct != this.RestockPct;
			bitCollection[ "SessionDefaultDiscount" ] = oDefaultValues.SessionDefaultDiscount != this.SessionDefaultDiscount;
			bitCollection[ "ShipDate" ] = oDefaultValues.ShipDate != this.ShipDate;
			// Presence alone sets this flag; a non-null ShippingInfo is always written, whatever
			// it contains.
			bitCollection[ "ShippingInfo" ] = ( ShippingInfo != null );
			bitCollection[ "ShippingMethodID" ] = oDefaultValues.ShippingMethodID != this.ShippingMethodID;
			bitCollection[ "ShippingZoneID" ] = oDefaultValues.ShippingZoneID != this.ShippingZoneID;
			bitCollection[ "SiteMeasurementDate" ] = oDefaultValues.SiteMeasurementDate != this.SiteMeasurementDate;
			bitCollection[ "SpecialOrderExpireDate" ] = oDefaultValues.SpecialOrderExpireDate != this.SpecialOrderExpireDate;
			bitCollection[ "StartOrderDate" ] = oDefaultValues.StartOrderDate != this.StartOrderDate;
			bitCollection[ "StartQuoteDate" ] = oDefaultValues.StartQuoteDate != this.StartQuoteDate;
			bitCollection[ "StartShipDate" ] = oDefaultValues.StartShipDate != this.StartShipDate;
			bitCollection[ "StopOrderDate" ] = oDefaultValues.StopOrderDate != this.StopOrderDate;
			bitCollection[ "StopQuoteDate" ] = oDefaultValues.StopQuoteDate != this.StopQuoteDate;
			bitCollection[ "StopShipDate" ] = oDefaultValues.StopShipDate != this.StopShipDate;
			bitCollection[ "Tax1Preference" ] = oDefaultValues.Tax1Preference != this.Tax1Preference;
			bitCollection[ "Tax2Preference" ] = oDefaultValues.Tax2Preference != this.Tax2Preference;
			bitCollection[ "Tax3" ] = oDefaultValues.Tax3 != this.Tax3;
			bitCollection[ "Tax4" ] = oDefaultValues.Tax4 != this.Tax4;
			bitCollection[ "TaxRateAmount" ] = oDefaultValues.TaxRateAmount != this.TaxRateAmount;
			bitCollection[ "TaxRatePercent" ] = oDefaultValues.TaxRatePercent != this.TaxRatePercent;
			bitCollection[ "TotalDealerH" ] = oDefaultValues.TotalDealerH != this.TotalDealerH;
			bitCollection[ "TotalDealerMisc" ] = oDefaultValues.TotalDealerMisc != this.TotalDealerMisc;
			bitCollection[ "TotalDealerSH" ] = oDefaultValues.TotalDealerSH != this.TotalDealerSH;
			bitCollection[ "TotalDealerTax1" ] = oDefaultValues.TotalDealerTax1 != this.TotalDealerTax1;
			bitCollection[ "TotalDealerTax2" ] = oDefaultValues.TotalDealerTax2 != this.TotalDealerTax2;
			bitCollection[ "TotalFreightCharges" ] = oDefaultValues.TotalFreightCharges != this.TotalFreightCharges;
			bitCollection[ "TotalSalesTax" ] = oDefaultValues.TotalSalesTax != this.TotalSalesTax;
			bitCollection[ "TwoStepMarginAmtPreference" ] = oDefaultValues.TwoStepMarginAmtPreference != this.TwoStepMarginAmtPreference;
			bitCollection[ "TwoStepMarginPctPreference" ] = oDefaultValues.TwoStepMarginPctPreference != this.TwoStepMarginPctPreference;
			// Needs both a non-null object and a true ContainsData.
			bitCollection[ "WarrantyInfo" ] = ( ( WarrantyInfo != null ) && ( WarrantyInfo.ContainsData ) );
			bitCollection[ "TotalSurtaxAmt" ] = oDefaultValues.TotalSurtaxAmt != this.TotalSurtaxAmt;
			bitCollection[ "TotalSurtaxLimit" ] = oDefaultValues.TotalSurtaxLimit != this.TotalSurtaxLimit;
			bitCollection[ "TotalSurtaxRate" ] = oDefaultValues.TotalSurtaxRate != this.TotalSurtaxRate;
			// Reads WorkflowID without a null check, so QuoteWFInfo must be non-null here. Only a
			// positive workflow id causes the block to be written; 0 or a negative id leaves it
			// out.
			bitCollection[ "QuoteWFInfo" ] = this.QuoteWFInfo.WorkflowID > 0;
			// This flag follows the WasCreatedFromTemplate property rather than inspecting
			// TemplateInfo itself.
			bitCollection[ "TemplateInfo" ] = this.WasCreatedFromTemplate;
			// Compared with the baseline quote's ProjectInfo using the type's != operator; the
			// block is written only when that comparison reports a difference.
			bitCollection[ "ProjectInfo" ] = ProjectInfo != oDefaultValues.ProjectInfo;
			bitCollection[ "OrderVerificationFields" ] = OrderVerificationFields != oDefaultValues.OrderVerificationFields;
			// Uses the backing field on both sides, and the guarded write below also uses the
			// field, so the flag and the written value come from the same source.
			bitCollection[ "MarkupTypeFromDealerPoint" ] = this.m_eMarkupTypeFromDealerPoint != oDefaultValues.m_eMarkupTypeFromDealerPoint;
			bitCollection[ "ShipDateExclusions" ] = this.ShipDateExclusions != null && this.ShipDateExclusions.Count > 0;
			bitCollection[ "DevFundStatus" ] = DevFundStatus != oDefaultValues.DevFundStatus;
			bitCollection[ "DevFundDate" ] = DevFundDate != oDefaultValues.DevFundDate;
			bitCollection[ "DevFundEst" ] = DevFundEst != oDefaultValues.DevFundEst;
			// Set only when this quote holds more groups than a fresh quote. Example: baseline 0
			// and this quote 2 gives true; equal counts give false, and the list is not written.
			bitCollection[ "AssociatedProductGroups" ] = this.AssociatedProductGroups.Count > oDefaultValues.AssociatedProductGroups.Count;
			bitCollection[ "BaseProductGroups" ] = this.BaseProductGroups.Count > oDefaultValues.BaseProductGroups.Count;
			// TouchQuote, TestCodes and ViewPhotos are dereferenced without null checks, so each
			// must be non-null when serializing.
			bitCollection[ "TouchQuote" ] = this.TouchQuote.HasData( );
			bitCollection[ "TestCodes" ] = this.TestCodes.Count > 0;
			// Set whenever the nullable EffectiveDate has a value; the guarded write below relies
			// on this to call .Value.
			bitCollection[ "QuoteEffectiveDate" ] = this.EffectiveDate != null;
			bitCollection["ViewPhotos"] = ViewPhotos.Count > 0;
			// The flags go out before any field data, so a reader knows which optional values
			// follow before it reaches them.
			bitCollection.GetBinarySerialization( writer );	//save the flags


			// Fields without a guard are written every time, whatever their value; removing or
			// reordering any of them shifts every later value in the stream.
			writer.Write( AdditionalFields );
			// The line-item master collection is turned into bytes by the GUID helper, and the
			// result is written as one value.
			writer.Write( BaseSerializationHelper.GetGuidBinarySerialization( AllLineItemMasters ) );
			writer.Write( AuthorizationNumber );
			writer.Write( Block );
			if( bitCollection[ "BookDate" ] )
			{
				writer.Write( BookDate );
			}
			// Converted to int so it can use the writer's optimized integer encoding; enum-like
			// values below are handled the same way.
			writer.WriteOptimized( Convert.ToInt32( Cancled ) );
			// Child collections and objects serialize themselves into the same writer at this
			// point in the sequence, even when empty, because they have no flag.
			QuotePayments.GetBinarySerialization( writer );
			writer.Write( ChangeOrderNumber );
			writer.WriteOptimized( Convert.ToInt32( ChildType ) );
			ChildQuotes.GetBinarySerialization( writer );
			writer.Write( ClientID );
			clientinfo.GetBinarySerialization( writer );
			writer.Write( ClientIntegrationID );
			writer.Write( ClientIntegrationID2 );
			writer.Write( ClientTaxCodeID );
			if( bitCollection[ "CompletionDate" ] )
			{
				writer.Write( CompletionDate );
			}
			ConfiguratorPreferences.GetBinarySerialization( writer );
			if( bitCollection[ "ContractDate" ] )
			{
				writer.Write( ContractDate );
			}
			if( bitCollection[ "CPCMarginAmtPreference" ] )
			{
				writer.Write( CPCMarginAmtPreference );
			}
			if( bitCollection[ "CPCMarginPctPreference" ] )
			{
				writer.Write( CPCMarginPctPreference );
			}
			writer.Write( CPRNumber );
			if( bitCollection[ "CreationDate" ] )
			{
				writer.Write( CreationDate );
			}
			if( bitCollection[ "CreditCashDiscountPct" ] )
			{
				writer.Write( CreditCashDiscountPct );
			}
			writer.Write( CreditComments );
			if( bitCollection[ "CreditDiffAmt1" ] )
			{
				writer.Write( CreditDiffAmt1 );
			}
			if( bitCollection[ "CreditDiffAmt2" ] )
			{
				writer.Write( CreditDiffAmt2 );
			}
			if( bitCollection[ "CreditDiffAmt3" ] )
			{
				writer.Write( CreditDiffAmt3 );
			}
			writer.Write( CreditMemoNumber );
			writer.Write( CreditRGA );
			if( bitCollection[ "CustomerDeliveryDate" ] )
			{
				writer.Write( CustomerDeliveryDate );
			}
			writer.WriteOptimized( CustomerPaymentTermsID );
			writer.Write( CustomerTaxCodeID );
			writer.Write( Custom1Tiny );
			writer.Write( Custom2Tiny );
			writer.Write( Custom3Tiny );
			writer.Write( Custom4Tiny );
			writer.Write( Custom5Tiny );
			writer.Write( Custom6Tiny );
			if( bitCollection[ "DateRequested" ] )
			{
				writer.Write( DateRequested );
			}
			writer.Write( DealerPONumber );
			DealerVendors.GetBinarySerialization( writer );
			QuoteAttachments.GetBinarySerialization( writer );
			if( bitCollection[ "DepositInformation" ] )
			{
				// Reached only when the flag was set, which already ensured DepositInformation is
				// non-null.
				DepositInformation.GetBinarySerialization( writer );
			}
			writer.Write( DisclaimerPreference );
			DiscountCodePreferences.GetBinarySerialization( writer );
			writer.Write( DropNumber );
			if (bitCollection["EngineeringDate"])
			{
				writer.Write( EngineeringDate );
			}
			writer.Write( EventID );
			if( bitCollection[ "ExpirationDate" ] )
			{
				writer.Write( ExpirationDate );
			}
			// ExtraFields goes through the shared string helper instead of a direct Write call.
			BaseSerializationHelper.GetStringBinarySerialization( writer, ExtraFields );
			if( bitCollection[ "FirstOrderDate" ] )
			{
				writer.Write( FirstOrderDate );
			}
			if( bitCollection[ "FirstSentToEngineeringDate" ] )
			{
				writer.Write( FirstSentToEngineeringDate );
			}
			writer.WriteOptimized( Convert.ToInt32( FOB ) );
			if( bitCollection[ "FreightAmtPreference" ] )
			{
				writer.Write( FreightAmtPreference );
			}
			if( bitCollection[ "FreightPctPreference" ] )
			{
				writer.Write( FreightPctPreference );
			}
			writer.Write( IntegrationID );
			writer.Write( InvoiceID );
			writer.WriteOptimized( JobSiteID );
			if( bitCollection[ "LaborAmtPreference" ] )
			{
				writer.Write( LaborAmtPreference );
			}
			if( bitCollection[ "LaborPctPreference" ] )
			{
				writer.Write( LaborPctPreference );
			}
			writer.Write( LastServerUpdate );
			if( bitCollection[ "LoadDate" ] )
			{
				writer.Write( LoadDate );
			}
			writer.WriteOptimized( Convert.ToInt32( Location ) );
			writer.Write( Lot );
			if( bitCollection[ "ManagedAccessories" ] )
			{
				// The static ManagedAccessory serializer turns the whole list into a single value,
				// which is then written. The flag ensures the list is non-null and non-empty.
				writer.Write( ManagedAccessory.GetBinarySerialization( ManagedAccessories ) );
			}
			if( bitCollection[ "MarginAmtPreference" ] )
			{
				writer.Write( MarginAmtPreference );
			}
			if( bitCollection[ "MarginPctPreference" ] )
			{
				writer.Write( MarginPctPreference );
			}
			writer.WriteOptimized( Convert.ToInt32( MarkupType ) );
			if( bitCollection[ "MarkupTypeFromDealerPoint" ] )
			{
				// The markup type from the dealer point is stored as an int, and only when it
				// differs from the baseline quote's value.
				writer.WriteOptimized( Convert.ToInt32( m_eMarkupTypeFromDealerPoint ) );
			}
			writer.Write( Model );
			writer.Write( NewQuoteQuestionValuesNative );
			writer.Write( m_iNextChildNumber );
			writer.Write( NextItemID );
			writer.Write( Notes );
			writer.WriteOptimized( NumberOfTimesOrdered );
			if( bitCollection[ "Opportunity" ] )
			{
				// The flag guarantees Opportunity is non-null and its ID is not "-1" before its
				// own serializer runs.
				this.Opportunity.GetBinarySerialization( writer );
			}
			if( bitCollection[ "OrderAcknowledgementDate" ] )
			{
				writer.Write( OrderAcknowledgementDate );
			}
			writer.WriteOptimized( Convert.ToInt32( OrderAcknowledgementType ) );
			if( bitCollection[ "OrderDate" ] )
			{
				writer.Write( OrderDate );
			}
			if( bitCollection[ "OrderDateTime" ] )
			{
				writer.Write( OrderDateTime );
			}
			writer.WriteOptimized( ParentClientID );
			ParentQuotes.GetBinarySerialization( writer );
			if( bitCollection[ "PaymentDiscountAmount" ] )
			{
				writer.Write( PaymentDiscountAmount );
			}
			if( bitCollection[ "PaymentDiscountPercent" ] )
			{
				writer.Write( PaymentDiscountPercent );
			}
			if( bitCollection[ "PaymentInformation" ] )
			{
				this.PaymentInformation.GetBinarySerialization( writer );
			}
			writer.Write( PayTermsCode );
			// These two values come from PIT, not from the quote, so they reflect the state at the
			// moment of serialization.
			writer.Write( PIT.gMachineID );
			writer.Write( PIT.gUserID );
			writer.Write( PONumber );
			writer.WriteOptimized( POStatusCode );
			if( bitCollection[ "PricingProfileID" ] )
			{
				// PricingProfileID was flagged only when non-null, so reading .Value here cannot
				// meet an empty nullable.
				writer.WriteOptimized( PricingProfileID.Value );
			}
			writer.Write( Preferences );
			if( bitCollection[ "PriceAdjustmentFactor" ] )
			{
				writer.Write( PriceAdjustmentFactor );
			}
			writer.Write( PriceBook );
			writer.Write( PriceBookBackendName );
			if( bitCollection[ "PriceLockExpiration" ] )
			{
				writer.Write( PriceLockExpiration );
			}
			if( bitCollection[ "PriceLockReference" ] )
			{
				writer.Write( PriceLockReference );
			}
			if( bitCollection[ "PriceProtectionDate" ] )
			{
				writer.Write( PriceProtectionDate );
			}
			writer.Write( ProjectName );
			ProjectOwner.GetBinarySerialization( writer );
			LinePKAttributes.GetBinarySerialization( writer );
			writer.Write( QuotationAddress );
			writer.Write( QuotationID );
			writer.Write( QuotationName );
			writer.WriteOptimized( QuoteDataVersion );
			writer.WriteOptimized( Convert.ToInt32( QuoteError ) );
			writer.Write( QuoteErrorMessage );
			writer.WriteOptimized( Convert.ToInt32( QuoteFlag ) );
			writer.Write( QuoteFlagMessage );
			// The quote header serializes unconditionally, with no flag, so it must be non-null.
			QuoteHeader.GetBinarySerialization( writer );
			if( bitCollection[ "QuoteHeaderExpandableDateField" ] )
			{
				writer.Write( QuoteHeaderExpandableDateField );
			}
			writer.Write( QuoteHeaderExpandableField );
			writer.Write( QuoteNumber );
			// The lowercase quoteShippingInfo written here always goes out; it is separate from
			// the flagged ShippingInfo block written further down.
			quoteShippingInfo.GetBinarySerialization( writer );
			writer.Write( QuoteTemplateID );
			writer.WriteOptimized( Convert.ToInt32( QuoteType ) );
			writer.WriteOptimized( QuoteVerificationCompletedUserID );
			writer.WriteOptimized( Convert.ToInt32( QuoteVerificationStatus ) );
			writer.WriteOptimized( QuoteVerificationStatusModifiedUserID );
			writer.WriteOptimized( WorkflowQueueQuoteStatus );
			writer.Write(WorkflowQueueLastChangedDate);
			if( bitCollection[ "RestockPct" ] )
			{
				writer.Write( RestockPct );
			}
			writer.Write( RevisionNumber );
			writer.Write( SalesRepCode );
			if( bitCollection[ "SessionDefaultDiscount" ] )
			{
				writer.Write( SessionDefaultDiscount );
			}
			SetupCharges.GetBinarySerialization( writer );
			if( bitCollection[ "ShipDate" ] )
			{
				writer.Write( ShipDate );
			}
			writer.Write( ShipHash );
			if( bitCollection[ "ShippingInfo" ] )
			{
				ShippingInfo.GetBinarySerialization( writer );
			}
			if( bitCollection[ "ShippingMethodID" ] )
			{
				writer.Write( ShippingMethodID );
			}
			if( bitCollection[ "ShippingZoneID" ] )
			{
				writer.Write( ShippingZoneID );
			}
			if( bitCollection[ "SiteMeasurementDate" ] )
			{
				writer.Write( SiteMeasurementDate );
			}
			writer.WriteOptimized( Convert.ToInt32( SiteMeasurementStatus ) );
			writer.WriteOptimized( SourceQuoteID );
			writer.Write( SpecialOrderApprovalNotes );
			writer.WriteOptimized( SpecialOrderAssignedToUserID );
			writer.Write( SpecialOrderAttachmentData );
			// WriteObject is used for the multi-attachment data, so it is written through the
			// writer's general object path rather than a typed overload.
			writer.WriteObject( SpecialOrderAttachmentDataMulti );
			writer.Write( SpecialOrderAttachmentFileName );
			writer.Write( SpecialOrderAttachmentFileNameMulti );
			if( bitCollection[ "SpecialOrderExpireDate" ] )
			{
				writer.Write( SpecialOrderExpireDate );
			}
			writer.Write( SpecialOrderExtraFieldsXml );
			writer.WriteOptimized( SpecialOrderOwnerUserID );
			writer.WriteOptimized( SpecialOrderStatusID );
			writer.WriteOptimized( Convert.ToInt32( SpecialOrderWorkStatus ) );
			// SpecialRoutingCharge also goes through the general object path.
			writer.WriteObject( SpecialRoutingCharge );
			if( bitCollection[ "StartOrderDate" ] )
			{
				writer.Write( StartOrderDate );
			}
			if( bitCollection[ "StartQuoteDate" ] )
			{
				writer.Write( StartQuoteDate );
			}
			if( bitCollection[ "StartShipDate" ] )
			{
				writer.Write( StartShipDate );
			}
			// Status and the pre-server processing status go out as consecutive optimized ints, in
			// this order.
			writer.WriteOptimized( Convert.ToInt32( Status ) );
			writer.WriteOptimized( Convert.ToInt32( PreServerProcessingStatus ) );
			if( bitCollection[ "StopOrderDate" ] )
			{
				writer.Write( StopOrderDate );
			}
			if( bitCollection[ "StopQuoteDate" ] )
			{
				writer.Write( StopQuoteDate );
			}
			if( bitCollection[ "StopShipDate" ] )
			{
				writer.Write( StopShipDate );
			}
			if( bitCollection[ "Tax1Preference" ] )
			{
				writer.Write( Tax1Preference );
			}
			if( bitCollection[ "Tax2Preference" ] )
			{
				writer.Write( Tax2Preference );
			}
			if( bitCollection[ "Tax3" ] )
			{
				writer.Write( Tax3 );
			}
			if( bitCollection[ "Tax4" ] )
			{
				writer.Write( Tax4 );
			}
			if( bitCollection[ "TaxRateAmount" ] )
			{
				writer.Write( TaxRateAmount );
			}
			if( bitCollection[ "TaxRatePercent" ] )
			{
				writer.Write( TaxRatePercent );
			}
			writer.Write( Token );
			if( bitCollection[ "TotalDealerH" ] )
			{
				writer.Write( TotalDealerH );
			}
			if( bitCollection[ "TotalDealerMisc" ] )
			{
				writer.Write( TotalDealerMisc );
			}
			if( bitCollection[ "TotalDealerSH" ] )
			{
				writer.Write( TotalDealerSH );
			}
			if( bitCollection[ "TotalDealerTax1" ] )
			{
				writer.Write( TotalDealerTax1 );
			}
			if( bitCollection[ "TotalDealerTax2" ] )
			{
				writer.Write( TotalDealerTax2 );
			}
			if( bitCollection[ "TotalFreightCharges" ] )
			{
				writer.Write( TotalFreightCharges );
			}
			if( bitCollection[ "TotalSalesTax" ] )
			{
				writer.Write( TotalSalesTax );
			}
			writer.Write( TrackingNumber );
			writer.WriteOptimized( TwoStepCompanyID );
			if( bitCollection[ "TwoStepMarginAmtPreference" ] )
			{
				writer.Write( TwoStepMarginAmtPreference );
			}
			if( bitCollection[ "TwoStepMarginPctPreference" ] )
			{
				writer.Write( TwoStepMarginPctPreference );
			}
			writer.Write( UserQuoteNumber );
			if( bitCollection[ "WarrantyInfo" ] )
			{
				WarrantyInfo.GetBinarySerialization( writer );
			}
			if( bitCollection[ "TotalSurtaxAmt" ] )
			{
				writer.Write( TotalSurtaxAmt );
			}
			if( bitCollection[ "TotalSurtaxLimit" ] )
			{
				writer.Write( TotalSurtaxLimit );
			}
			if( bitCollection[ "TotalSurtaxRate" ] )
			{
				writer.Write( TotalSurtaxRate );
			}
			writer.WriteOptimized( WasCertified );
			writer.Write( WindowStore );
			writer.Write( XMLAcknowledgement );
			writer.Write( XMLCertificate );
			// The construction type and subtype use plain Write rather than WriteOptimized, so
			// they are encoded differently from the other enum values; switching methods changes
			// the byte layout.
			writer.Write( Convert.ToInt32( ConstructionType ) );
			writer.Write( Convert.ToInt32( ConstructionSubType ) );
			writer.WriteOptimized( BusinessSegment );
			writer.WriteOptimized( OrderType );
			writer.Write( TeamMember );
			writer.Write( CurrencyID );
			writer.Write( LastQuoteHeaderChange );
			writer.WriteOptimized( Convert.ToInt32( ServiceType ) );
			writer.Write( m_bPKCustomSetupChargeRemoved );
			// Written only for a positive workflow id, matching the flag set earlier.
			if( bitCollection[ "QuoteWFInfo" ] )
			{
				this.QuoteWFInfo.GetBinarySerialization( writer );
			}
			if( bitCollection[ "TemplateInfo" ] )
			{
				// Guarded by WasCreatedFromTemplate rather than by a check on TemplateInfo, so
				// TemplateInfo must be usable whenever that property is true.
				this.TemplateInfo.GetBinarySerialization( writer );
			}
			writer.WriteOptimized( RetentionBillDate );
			writer.WriteOptimized( ShippingBranchID );
			writer.Write( ClientDisclaimerID );
			// Insurance charges, the deletion list of line-item masters and billing info are
			// always written, so each must be non-null.
			InsuranceCharges.GetBinarySerialization( writer );
			LineItemMasterListToDelete.GetBinarySerialization( writer );
			this.QuoteBillingInfo.GetBinarySerialization( writer );
			writer.WriteOptimized( ProjectID );
			if( bitCollection[ "ProjectInfo" ] )
			{
				this.ProjectInfo.GetBinarySerialization( writer );
			}
			writer.Write( PromotionID );
			writer.WriteOptimized( (int)TwoStepCompanyMarkupPriceType );
			if( bitCollection[ "OrderVerificationFields" ] )
			{
				// Written only when the verification fields differ from the baseline quote's.
				OrderVerificationFields.GetBinarySerialization( writer );
			}
			writer.WriteOptimized( (Int32)PriceProtectionStatus );
			writer.WriteOptimized( Convert.ToInt32( ManufacturingStatus ) );
			TwoStepCompanyDiscounts.GetBinarySerialization( writer );
			QuoteDiscounts.GetBinarySerialization( writer );
			QuoteDiscountTotal.GetBinarySerialization( writer );
			// Totals are written from their backing fields and the without-discount properties on
			// every call, with no default comparison.
			writer.Write( m_dTotalDealerPrice );
			writer.Write( m_dTotalTwoStepPrice );
			writer.Write( m_dTotalCustomerPrice );
			writer.Write( m_dbOriginalTotalCustomerPrice );
			writer.Write( TotalCustomerPriceWithoutDiscount );
			writer.Write( TotalDealerPriceWithoutDiscount );
			if( bitCollection[ "ShipDateExclusions" ] )
			{
				ShipDateExclusions.GetBinarySerialization( writer );
			}
			writer.Write( ShipDateLocked );
			writer.Write( IntegrationID2 );
			writer.Write( IntegrationIDINT );
			writer.Write( IntegrationIDINT2 );
			if( bitCollection[ "DevFundStatus" ] )
			{
				// The dev-fund status is cast to int and written with plain Write, unlike the
				// optimized enum writes elsewhere.
				writer.Write( (int)DevFundStatus );
			}
			if( bitCollection[ "DevFundDate" ] )
			{
				writer.Write( DevFundDate );
			}
			if( bitCollection[ "DevFundEst" ] )
			{
				writer.Write( DevFundEst );
			}
			if( bitCollection[ "AssociatedProductGroups" ] )
			{
				// The whole group list is handed to the writer's Write overload, and only when
				// this quote has more entries than the baseline.
				writer.Write( this.AssociatedProductGroups );
			}
			if( bitCollection[ "BaseProductGroups" ] )
			{
				writer.Write( this.BaseProductGroups );
			}
			if( bitCollection[ "TouchQuote" ] )
			{
				this.TouchQuote.GetBinarySerialization( writer );
			}
			writer.WriteOptimized( Convert.ToInt32(this.WebContainerType));
			writer.Write( POOrderRoutingID );
			// Tests the same Count > 0 condition that set the TestCodes flag instead of reading
			// the flag, so both agree as long as TestCodes is not changed in between.
			if( TestCodes.Count > 0 )
			{
				TestCodes.GetBinarySerialization( writer );
			}
			if (bitCollection["QuoteEffectiveDate"])
			{
				// Safe to unwrap because the QuoteEffectiveDate flag is true only when
				// EffectiveDate has a value.
				writer.Write(EffectiveDate.Value);
			}
			// The hash-code type version is stored as an optimized int after the effective date.
			writer.WriteOptimized(Convert.ToInt32(HashCodeTypeVersion));

			writer.WriteOptimized(MyBuildTokenId);
			if(bitCollection["ViewPhotos"])
			{
				// The photo collection is written only when it holds at least one entry.
				ViewPhotos.GetBinarySerialization(writer);
			}

			writer.WriteOptimized(OrderBy);
			writer.WriteOptimized( WebCustomerID );
			// This second flag block is separate from bitCollection and comes from
			// GetBinarySerializationBitFlags.
			GetBinarySerializationBitFlags().GetBinarySerialization( writer );//THIS HAS TO BE THE LAST THING CALLED......

			// The method's result comes from ReturnData, which receives the writer together with
			// the parent-call indicator.
			return SerializationWriter.ReturnData( writer, CalledFromParent );
		}
		/// <summary>
		/// Builds the name-keyed flag container used above. Every key the serializer sets or reads
		/// is listed here, and flags are addressed by name, so this list's order need not match the
		/// order of the assignments. A new optional field needs its name added here, plus a flag
		/// assignment and a guarded write.
		/// </summary>
		private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
		{
			return new FENMEROBitContainerCollection( new System.Collections.Generic.List<string>( )
																							  { "BookDate", "CompletionDate", "ContractDate",   
																								  "CPCMarginAmtPreference", "CPCMarginPctPreference", 
																								  "CreationDate", "CreditCashDiscountPct", "CreditDiffAmt1", "CreditDiffAmt2", "CreditDiffAmt3", "CustomerDeliveryDate", "DateRequested",  
																								  "DepositInformation", 
																								  "DiscountAmount", "DiscountPercent", "EngineeringDate", "ExpirationDate", "FirstOrderDate",  
																								  "FirstSentToEngineeringDate", "FreightAmtPreference", "FreightPctPreference", "LaborAmtPreference", "LaborPctPreference", 
																								  "LoadDate",  
																								  "ManagedAccessories", 
																								  "MarginAmtPreference", "MarginPctPreference", "Opportunity", "OrderAcknowledgementDate", "OrderDate", "OrderDateTime", "OrderVerificationFields",  
																								  "PaymentDiscountAmount", "PaymentDiscountPercent", "PaymentInformation", "POOrderRouting",
																								  "PriceAdjustmentFactor", "PriceLockExpiration", "PriceLockReference", "PriceProtectionDate", "PricingProfileID", "ProjectInfo",  
																								  "QuoteHeaderExpandableDateField", "RestockPct",  
																								  "SessionDefaultDiscount", "ShipDate", "ShippingInfo", "ShippingMethodID", "ShippingZoneID", "SiteMeasurementDate", "SpecialOrderExpireDate", "StartOrderDate", "StartQuoteDate", "StartShipDate", "StopOrderDate", "StopQuoteDate", "StopShipDate", "Tax1Preference", "Tax2Preference", "Tax3", "Tax4", "TaxRateAmount", "TaxRatePercent",  
																								  "TotalDealerH", "TotalDealerMisc", "TotalDealerSH", "TotalDealerTax1", "TotalDealerTax2", "TotalFreightCharges", "TotalSalesTax", "TwoStepMarginAmtPreference", "TwoStepMarginPctPreference", "WarrantyInfo", "TotalSurtaxAmt",  
																								  "TotalSurtaxLimit", "TotalSurtaxRate", "QuoteWFInfo", "TemplateInfo", 
																								  "MarkupTypeFromDealerPoint", 
																								  "ShipDateExclusions", "DevFundStatus", "DevFundDate", "DevFundEst", "AssociatedProductGroups", "BaseProductGroups", "TouchQuote", "TestCodes", "QuoteEffectiveDate", "ViewPhotos" } );
		}
	}
}
