/*
 * Builds the comparison, brand and serialization views of a quotation. GetLineItemMasters
 * regenerates each line item master's hash from its own serialization and keeps only the masters
 * whose hash differs from a caller-supplied list, or that the list does not mention. The brand
 * methods collect brand IDs from branded masters and check a line against BrandsAllowed. Every
 * serialization overload forwards to one GetSerial call with a fixed argument pattern. The
 * remaining members expose backing fields as properties tagged with DealerXMLExport.
 * GetLineItemMasters rewrites hash fields on every master it visits, including the ones it leaves
 * out of the result.
 */
using System;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;
using System.Collections;
using System.Collections.Generic;
using Ionic.Zlib;
using System.Linq;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// clsQuotation.
	/// </summary>
	public partial class clsQuotation : WELLERIABinarySerialization
	{
        /// <summary>
        /// Returns the masters that are new or changed relative to HashCodes. An empty or null
        /// LineItemMasters yields an empty list.
        /// </summary>
        public List<clsLineItemMaster> GetLineItemMasters(bool IncludeCustomerPricing, LineItemMasterHashCodeList HashCodes)
        {
            var LineItemMastersToReturn = new List<clsLineItemMaster>();

            if (LineItemMasters != null && LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster liLineItemMaster in LineItemMasters)
                {
                    bool bIncludeItem = true;
                    string HashCode = null;

                    liLineItemMaster.HashCode = null; // Have to reset this, as it gets set when calling GetSerialization
                    // The two other hash fields are cleared along with HashCode, so none keeps a
                    // value from an earlier pass when the hashes are regenerated.
                    liLineItemMaster.HashCodeNoLineNumbers = null;
                    liLineItemMaster.HashCodeLineItemNumbers = null;
                    // The serialization text is the hash input, and IncludeCustomerPricing is
                    // passed through, so the comparison is made over the serialization for that
                    // setting.
                    HashCode = liLineItemMaster.GetSerialization(IncludeCustomerPricing, true, false);
                    liLineItemMaster.GenerateStandardHashCodes(HashCode, HashCodeTypeVersion);

                    // Example: if HashCodes holds {ID 5, hash "A"}, master 5 is excluded when its
                    // new HashCode is "A" and kept when it is "B".
                    foreach (LineItemMasterHashCode liHashCode in HashCodes)
                    {
                        if (liHashCode.LineItemMasterID == liLineItemMaster.LineItemMasterID)
                        {
                            if (liHashCode.HashCode == liLineItemMaster.HashCode)
                            {
                                bIncludeItem = false; // Both LineItemMasters are the same.  Exclude this one.
                            }
                            // The search stops at the first entry with a matching ID even when the
                            // hashes differ, so later entries for the same ID are never checked.
                            break;
                        }
                    }

                    // A master with no entry in HashCodes keeps bIncludeItem true and is returned.
                    if (bIncludeItem) LineItemMastersToReturn.Add(liLineItemMaster);
                }
            }

            return LineItemMastersToReturn;
        }

        /// <summary>
        /// Returns the distinct brand IDs of all branded masters, in the order they are first seen,
        /// or an empty list when there are no masters.
        /// </summary>
        public List<int> GetBrandIDs()
        {
            var brandIDs = new List<int>();

            if (LineItemMasters != null && LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster liLineItemMaster in LineItemMasters)
                {
                    // Unbranded masters are skipped without asking them for brand IDs.
                    if (!liLineItemMaster.Branded) continue;
                    foreach (var brandID in liLineItemMaster.GetBrandIDs())
                    {
                        if (!brandIDs.Contains(brandID))
                            brandIDs.Add(brandID);
                    }
                }
            }

            return brandIDs;
        }

        /// <summary>
        /// Checks the line against this quotation's BrandsAllowed list.
        /// </summary>
        public bool LineHasDisallowedBrand(clsLineItemMaster line)
        {
            return LineHasDisallowedBrand(line, BrandsAllowed);
        }

        static bool LineHasDisallowedBrand(clsLineItemMaster line, List<int> brandsAllowed)
        {
            // A null allowed list means no restriction, so nothing is disallowed. An empty list
            // disallows every brand, so any branded line that reports at least one ID is flagged.
            if (brandsAllowed == null || !line.Branded) return false;

            // One brand outside the list is enough. Example: allowed {1,2} and line brands {2,7}
            // returns true at 7, while a branded line reporting no IDs returns false.
            foreach (var brandID in line.GetBrandIDs())
            {
                if (!brandsAllowed.Contains(brandID))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// This is the only overload that passes true as GetSerial's first argument, and it also
        /// passes isTwoSteper through.
        /// </summary>
        public string GetExportSerialization(bool isTwoSteper)
        {
            return GetSerial(true, null, isTwoSteper, true, true, true, true, null, null, false, false, true, true);;
        }


        /// <summary>
        /// Unlike the ArrayList-only overload below, this one lets the caller choose whether
        /// customer pricing is included.
        /// </summary>
        public string GetSerialization( ArrayList alLineItemMasters , bool IncludeCustomerPricing )
		{
			return GetSerial( false , alLineItemMasters , false , true , IncludeCustomerPricing , false , true , null, null, false, false, true, true);
		}

		public string GetSerialization( bool SerializeLineItems, bool IncludeCustomerPricing )
		{
			return GetSerialization(SerializeLineItems, IncludeCustomerPricing, false, false);
		}

		/// <summary>
		/// The two-flag overload above forwards here with IgnoreAttachmentData and SaveToServer set
		/// to false.
		/// </summary>
		public string GetSerialization(bool SerializeLineItems, bool IncludeCustomerPricing, bool IgnoreAttachmentData, bool SaveToServer)
		{
			return GetSerial(false, null, false, SerializeLineItems, IncludeCustomerPricing, false, true, null, null, IgnoreAttachmentData, SaveToServer, true, true);
 		}

        public string GetSerialization(ArrayList alLineItemMasters)
		{
            return GetSerial(false, alLineItemMasters, false, true, true, false, true, null, null, false, false, true, true);
        }

        /// <summary>
        /// This is the only overload that passes the comparison objects. It is also the only one
        /// where the last two GetSerial arguments can be false, since both follow
        /// FixUnitConfigIfAppropriate.
        /// </summary>
        public string GetSerializationForQuoteImport(QuoteUnitDrawingComparison QUDC, QuoteUnitConfigurationComparison QUCC, bool FixUnitConfigIfAppropriate)
        {
			return GetSerial(false, null, false, true, true, false, true, QUDC, QUCC, false, false, FixUnitConfigIfAppropriate, FixUnitConfigIfAppropriate);;
        }

        /// <summary>
        /// Customer pricing is always included here.
        /// </summary>
        public string GetSerialization( bool SerializeLineItems )
		{
			return GetSerial( false , null , false , SerializeLineItems , true , false, true, null, null, false, false, true, true);
		}

		[DealerXMLExport(false, true, false, "")]
		public clsNamefValueList AdditionalDiscounts
		{
			get {return alAdditionalDiscounts;}
			set {alAdditionalDiscounts = value;}
		}
		
		[DealerXMLExport(false, true, false, "")]
		public SetupChargeList SetupCharges
		{
			get {return alSetupCharges;}
			set {alSetupCharges = value;}
		}

		[DealerXMLExport(false, true, true, "Quote shipping information")]
		public QuoteShippingInfo quoteShippingInfo
		{
			get {return m_oQuoteShippingInfo;}
			set {m_oQuoteShippingInfo = value;}
		}

		[DealerXMLExport(false, true, true, "Quote Billing Information")]
		public QuoteBillingInfo QuoteBillingInfo
		{
			get {return m_oQuoteBillingInfo;}
			set {m_oQuoteBillingInfo = value;}
		}

		[DealerXMLExport(true, false, false, "Tax Code ID")]
		public int ClientTaxCodeID
		{
			get{return m_iClientTaxCodeID;}
			set{m_iClientTaxCodeID = value;}
		}


		[DealerXMLExport(true, false, false, "Customer Payment TermsID")]
		public int CustomerPaymentTermsID
		{
			get {return m_iCustomerPaymentTermsID;}
			set {m_iCustomerPaymentTermsID = value;}
		}

		/// <summary>
		/// The new modifier hides the inherited ReadOnly member, so code that reaches this object
		/// through a base-type reference uses the base member and not bReadOnly.
		/// </summary>
		[DealerXMLExport(false, false, false, "")]
		new public bool ReadOnly
		{
			get{return bReadOnly;}
			set{bReadOnly = value;}
		}

		[DealerXMLExport(false, true, false, "")]
		public QuoteErrors QuoteError
		{
			get {return quoteError;}
			set {quoteError = value;}
		}
		
		[DealerXMLExport(true, false, true, "Current Error Message")]
		public string QuoteErrorMessage

		{
			get {return quoteErrorMessage;}
			set {quoteErrorMessage = value;}
		}


		[DealerXMLExport(true, false, true, "Canceled Status")]
		public CanceledStatus Cancled
		{
			get {return m_eCanceled;}
			set {m_eCanceled = value;}
		}

		[DealerXMLExport(true, false, true, "Shipping Method")]
		public Guid ShippingMethodID
		{
			get {return gShippingMethodID;}
			set {gShippingMethodID = value;}
		}

		[DealerXMLExport(true, false, true, "IsAlternateQuote")]
		public bool IsAlternateQuote
		{
			get {return m_bIsAlternateQuote;}
			set {m_bIsAlternateQuote = value;}
		}

		[DealerXMLExport(false, false, true, "")]
		public MarkupTypes MarkupType
		{
			get {return markupType;}
			set {markupType = value;}
		}

		[DealerXMLExport(false, false, true, "")]
		public MarkupTypes MarkupTypeFromDealerPoint
		{
			get {return m_eMarkupTypeFromDealerPoint;}
			set {m_eMarkupTypeFromDealerPoint = value;}
		}

		[DealerXMLExport(true,false,true, "Quote Type")]
		public QuoteTypes QuoteType
		{
			get {return qtQuoteType;}
			set {qtQuoteType = value;}
		}

		[DealerXMLExport(true, false, true, "Child Type")]
		public ChildQuoteTypes ChildType
		{
			get { return m_eChildType; }
			set { m_eChildType = value; }
		}

		[DealerXMLExport(true,false,true, "Rush Order")]
		public bool Rush
		{
			get {return bRush;}
			set {bRush = value;}
		}

		[DealerXMLExport(true, false, true, "Skip Credit Hold")]
		public bool SkipCreditHold
		{
			get { return bSkipCreditHold; }
			set { bSkipCreditHold = value; }
		}

        [DealerXMLExport(true, false, true, "Hold")]
        public bool Hold
        {
            get
            {
                return m_bHold;
            }
            set
            {
                m_bHold = value;
            }
        }

        /// <summary>
        /// This auto-property has no DealerXMLExport attribute, unlike its neighbours, and it is
        /// stored apart from Hold, so setting one never changes the other.
        /// </summary>
        public bool RemoveOrderHolds { get; set; }

		[DealerXMLExport(false, true, true, "Two Step Company")]
		public Guid TwoStepCompanyID
		{
			get {return gTwoStepCompanyID;}
			set {gTwoStepCompanyID = value;}
		}

		[DealerXMLExport(false, false, false, "Two Step Company Markup Price Type")]
		public TwoStepCompanyMarkupPriceTypes TwoStepCompanyMarkupPriceType
		{
			get {return m_eTwoStepCompanyMarkupPriceType;}
			set {m_eTwoStepCompanyMarkupPriceType = value;}
		}

		[DealerXMLExport(false, false, false, "Two Step Company Discounts")]
		public TwoStepCompanyDiscountList TwoStepCompanyDiscounts
		{
			get {return m_lTwoStepCompanyDiscounts;}
			set {m_lTwoStepCompanyDiscounts = value;}
		}

				
		/// <summary>
		/// The property shares its name with its type FOB, which C# allows; inside this class a
		/// bare FOB can refer to either.
		/// </summary>
		[DealerXMLExport(true, false, true, "Freight on Board")]
		public FOB FOB
		{
			get { return eFOB; }
			set { eFOB = value; }	
		}
	}
}
