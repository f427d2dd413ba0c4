/*
 * Builds a new quotation from an existing one through a copy constructor, and declares several
 * private fields whose initializers run before that constructor body. Most header, pricing, tax,
 * date, preference, credit and integration values are read from the source's properties and
 * assigned one at a time. Some members go through the source's Clone, CloneMe or SmartClone calls
 * or through a copy constructor, while others are assigned straight across with no such call.
 * Identity and per-session state are not carried over: the copy gets a fresh quotation ID, empty
 * line-item master lists, reset item and child counters, and new workflow information. Some
 * assignments depend on earlier ones, such as the test-code copy reading the alternate-quote flag
 * set further up.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsQuotation:WELLERIABinarySerialization {
		///FIELDS
		private QuoteBillingInfo m_oQuoteBillingInfo = new QuoteBillingInfo();
		/// <summary>
		/// Field initializers like this one give each new quote a non-null starting object before
		/// any constructor body runs, so a field that the copy constructor does not assign keeps
		/// this value.
		/// </summary>
		private WeltaRia.WebCommon.TwoStepCompanyDiscountList m_lTwoStepCompanyDiscounts = new WeltaRia.WebCommon.TwoStepCompanyDiscountList();
		/// <summary>
		/// Date fields here start at DateTime.MinValue and string fields at an empty string rather
		/// than null until something assigns them.
		/// </summary>
		private DateTime m_dtQuoteHeaderExpandableDateField = DateTime.MinValue;
		private string m_sPriceBookBackendName = "";
		private string m_sAuthorizationNumber = "";
		private DateTime m_dtContractDate = DateTime.MinValue;
		private DateTime m_dtBookDate = DateTime.MinValue;
		private clsNameValueList m_oLinePKAttributes = new clsNameValueList();
		private string m_sClientIntegrationID = "";
		private string m_sClientIntegrationID2 = "";
		private string m_sLot = "";
		private string m_sBlock = "";
		private string m_sModel = "";
		private string m_sTeamMember = "";
		/// <summary>
		/// The surtax totals start at zero; in the copy constructor only the amount is written
		/// through this field directly, while limit and rate go through their properties.
		/// </summary>
		private decimal m_mTotalSurtaxAmt = (decimal)0.0;
		private decimal m_mTotalSurtaxLimit = (decimal)0.0;
		private decimal m_mTotalSurtaxRate = (decimal)0.0;
		private ShipDateExclusionDictionary m_dcShipDateExclusions = new ShipDateExclusionDictionary();
		private CustomerPriceItemList m_oCustomerPriceItems = new CustomerPriceItemList();
		private List<string> m_lAssociatedProductGroups = new List<string>();
		private List<string> m_lBaseProductGroups = new List<string>();
		/// <summary>
		/// Starts at -1 rather than 0; the copy constructor overwrites it with whatever the source
		/// reports as OriginalTotalCustomerPrice.
		/// </summary>
		private double m_dbOriginalTotalCustomerPrice = -1;
		/// <summary>
		/// Creates a new quote instance base on the supplied quote that is passed.
		/// </summary>
		/// <param name="cQMaster"></param>
		public clsQuotation(clsQuotation cQMaster) {
			oPIT = cQMaster.PIT;
			// A fresh Guid rather than the source's ID gives the copy its own identity, while
			// ClientID and the parent client ID just below are carried over unchanged.
			gQuotationID = Guid.NewGuid();
			// set new quoteid
			gClientID = cQMaster.ClientID;
			m_gParentClientID = cQMaster.ParentClientID;
			sQuotationName = cQMaster.QuotationName;
			sProjectName = cQMaster.ProjectName;
			ProjectID = cQMaster.ProjectID;
			// ProjectInfo and OrderVerificationFields are rebuilt with their types' copy
			// constructors, so the copy holds new objects for these instead of the source's
			// instances.
			ProjectInfo = new ProjectData(cQMaster.ProjectInfo);
			OrderVerificationFields = new CustomOrderVerificationFields(cQMaster.OrderVerificationFields);
			m_sQuotationAddress = cQMaster.QuotationAddress;
			// Parent and child quote lists go through CloneMe, and discounts, discount total and
			// touch data through Clone; how deep those calls copy is decided in their own types.
			alParentQuotes = cQMaster.ParentQuotes.CloneMe();
			alChildQuotes = cQMaster.ChildQuotes.CloneMe();
			dtLastServerUpdate = cQMaster.LastServerUpdate;
			QuoteDiscounts = cQMaster.QuoteDiscounts.Clone();
			QuoteDiscountTotal = cQMaster.QuoteDiscountTotal.Clone();
			TouchQuote = cQMaster.TouchQuote.Clone();
			// The loaded-IDs list starts empty because this constructor loads no line-item masters
			// into the copy, while the deleted-IDs list is filled into a new List from the
			// source's array, so changing either list on the copy leaves the source's lists as
			// they were.
			m_alLoadedLineItemMasterIDs = new List<Guid>();
			// copy list of deleted line items too 
			m_alDeleteLineItemMasterIDs = new List<Guid>(cQMaster.m_alDeleteLineItemMasterIDs.ToArray());
			sxmlCertification = cQMaster.XMLCertificate;
			sxmlAcknowledgement = cQMaster.XMLAcknowledgement;
			sAdditionalFields = cQMaster.AdditionalFields;
			m_eCanceled = cQMaster.Cancled;
			m_oQuoteShippingInfo = cQMaster.quoteShippingInfo.Clone();
			m_oQuoteBillingInfo = cQMaster.QuoteBillingInfo.Clone();
			status = cQMaster.Status;
			m_eManufacturingStatus = cQMaster.ManufacturingStatus;
			quotedataversion = cQMaster.QuoteDataVersion;
			alSpecialHeaderData = cQMaster.SpecialHeaderData;
			LinePKAttributes = cQMaster.LinePKAttributes;
			m_alQuoteAttachments = cQMaster.m_alQuoteAttachments.Clone(false);
			m_alDealerVendors = cQMaster.DealerVendors.Clone();
			m_btNewQuoteQuestionValues = cQMaster.NewQuoteQuestionValuesNative;
			m_sToken = cQMaster.Token;
			m_bPrefinishSelected = cQMaster.PrefinishSelected;
			m_bPrefinishDefaulted = cQMaster.PrefinishDefaulted;
			PromotionID = cQMaster.PromotionID;
			sUserQuoteNumber = cQMaster.UserQuoteNumber;
			client = cQMaster.clientinfo;
			ProjectOwner = cQMaster.ProjectOwner;
			lineitems = cQMaster.edilineitems;
			Notes = cQMaster.Notes;
			Opportunity = cQMaster.Opportunity;
			WindowStore = cQMaster.WindowStore;
			sPONumber = cQMaster.PONumber;
			m_sCPRNumber = cQMaster.CPRNumber;
			sDealerPONumber = cQMaster.DealerPONumber;
			gJobSiteID = cQMaster.JobSiteID;
			dtExpirationDate = cQMaster.ExpirationDate;
			dtCreationDate = cQMaster.CreationDate;
			dtDateRequested = cQMaster.DateRequested;
			dtOrderDate = cQMaster.OrderDate;
			dtShipDate = cQMaster.ShipDate;
			PriceLockExpiration = cQMaster.PriceLockExpiration;
			PriceLockReference = cQMaster.PriceLockReference;
			WebCustomerID = cQMaster.WebCustomerID;
			QuotePayments = cQMaster.QuotePayments.Clone();
			oShippingInfo = cQMaster.ShippingInfo;
			alSetupCharges = cQMaster.SetupCharges.SmartClone();
			// ReadOnly is copied as it stands, so a read-only source yields a read-only copy.
			bReadOnly = cQMaster.ReadOnly;
			IntegrationID = cQMaster.IntegrationID;
			IntegrationID2 = cQMaster.IntegrationID2;
			IntegrationIDINT = cQMaster.IntegrationIDINT;
			IntegrationIDINT2 = cQMaster.IntegrationIDINT2;
			m_dtCustomerDeliveryDate = cQMaster.CustomerDeliveryDate;
			MyBuildTokenId = cQMaster.MyBuildTokenId;
			dtLoadDate = cQMaster.LoadDate;
			dtCompletionDate = cQMaster.CompletionDate;
			// The header-changed flag is carried over rather than reset, unlike the item and child
			// counters further down.
			bQuoteHeaderFieldsChanged = cQMaster.QuoteHeaderFieldsChanged;
			markupType = cQMaster.MarkupType;
			m_eMarkupTypeFromDealerPoint = cQMaster.m_eMarkupTypeFromDealerPoint;
			qtQuoteType = cQMaster.QuoteType;
			ChildType = cQMaster.ChildType;
			sDropNumber = cQMaster.DropNumber;
			gShippingZoneID = cQMaster.ShippingZoneID;
			sTrackingNumber = cQMaster.TrackingNumber;
			EventID = cQMaster.EventID;
			bRush = cQMaster.Rush;
			m_bHold = cQMaster.Hold;
			RemoveOrderHolds = cQMaster.RemoveOrderHolds;
			bSkipCreditHold = cQMaster.SkipCreditHold;
			gShippingMethodID = cQMaster.ShippingMethodID;
			// This flag is read again at the end of the constructor to choose between
			// CloneForAlternate and CloneForCopy for the test codes, so this assignment has to
			// stay ahead of that branch.
			m_bIsAlternateQuote = cQMaster.IsAlternateQuote;
			TotalFreightCharges = cQMaster.TotalFreightCharges;
			TotalSalesTax = cQMaster.TotalSalesTax;
			TotalDealerTax1 = cQMaster.TotalDealerTax1;
			TotalDealerTax2 = cQMaster.TotalDealerTax2;
			TotalDealerSH = cQMaster.TotalDealerSH;
			TotalDealerH = cQMaster.TotalDealerH;
			TotalDealerMisc = cQMaster.TotalDealerMisc;
			// The surtax amount is read from the source's field directly, while the limit and rate
			// go through the TotalSurtaxLimit and TotalSurtaxRate properties on both sides.
			m_mTotalSurtaxAmt = cQMaster.m_mTotalSurtaxAmt;
			TotalSurtaxLimit = cQMaster.TotalSurtaxLimit;
			TotalSurtaxRate = cQMaster.TotalSurtaxRate;
			RevisionNumber = cQMaster.RevisionNumber;
			ChangeOrderNumber = cQMaster.ChangeOrderNumber;
			TotalDealerHOverRide = cQMaster.TotalDealerHOverRide;
			TotalDealerMiscOverRide = cQMaster.TotalDealerMiscOverRide;
			TotalDealerSHOverRide = cQMaster.TotalDealerSHOverRide;
			TotalDealerTax1OverRide = cQMaster.TotalDealerTax1OverRide;
			TotalDealerTax2OverRide = cQMaster.TotalDealerTax2OverRide;
			Custom1Tiny = cQMaster.Custom1Tiny;
			Custom2Tiny = cQMaster.Custom2Tiny;
			Custom3Tiny = cQMaster.Custom3Tiny;
			Custom4Tiny = cQMaster.Custom4Tiny;
			Custom5Tiny = cQMaster.Custom5Tiny;
			Custom6Tiny = cQMaster.Custom6Tiny;
			dtFirstOrderDate = cQMaster.FirstOrderDate;
			m_iPOStatusCode = cQMaster.POStatusCode;
			bDepositRequired = cQMaster.DepositRequired;
			bDepositReceived = cQMaster.DepositReceived;
			eFOB = cQMaster.FOB;
			dtOrderAcknowledgementDate = cQMaster.OrderAcknowledgementDate;
			etOrderAcknowledgementType = cQMaster.OrderAcknowledgementType;
			bSendOrderAcknowledgement = cQMaster.SendOrderAcknowledgement;
			m_iClientTaxCodeID = cQMaster.ClientTaxCodeID;
			m_iCustomerPaymentTermsID = cQMaster.CustomerPaymentTermsID;
			gTwoStepCompanyID = cQMaster.TwoStepCompanyID;
			m_eTwoStepCompanyMarkupPriceType = cQMaster.TwoStepCompanyMarkupPriceType;
			m_lTwoStepCompanyDiscounts = cQMaster.TwoStepCompanyDiscounts;
			// Both counters restart at 1 instead of taking the source's values, and the invoiced
			// flag starts false whatever the source's state, so the copy numbers its items and
			// children from the beginning.
			m_iNextItemID = 1;
			// preset to get the right next available item id
			m_iNextChildNumber = 1;
			//  preset to get the right next available child numer
			m_bIsInvoiced = false;
			// The line-item master list is created empty and handed this new quote, not the
			// source, so no source line-item masters are attached here; the to-delete list and
			// both ArrayLists below also start empty.
			oLineItemMasterList = new LineItemMasterList(this);
			LineItemMasterListToDelete = new LineItemMasterList();
			alExtraFields = new ArrayList();
			alAllLineItemMasters = new ArrayList();
			// Extra fields are added one by one into the fresh ArrayList rather than sharing the
			// source's collection object.
			foreach (string Val0 in cQMaster.ExtraFields) {
				alExtraFields.Add(Val0);
			}
			alAdditionalDiscounts = cQMaster.AdditionalDiscounts;
			oQuoteHeader = cQMaster.QuoteHeader;
			// Error and flag state, together with their messages, carry over from the source
			// rather than being cleared.
			QuoteError = cQMaster.QuoteError;
			QuoteErrorMessage = cQMaster.QuoteErrorMessage;
			eQuoteFlag = cQMaster.QuoteFlag;
			sQuoteFlagMessage = cQMaster.QuoteFlagMessage;
			sPreferences = cQMaster.sPreferences;
			fMarginAmtPreference = cQMaster.MarginAmtPreference;
			fMarginPctPreference = cQMaster.MarginPctPreference;
			fCPCMarginAmtPreference = cQMaster.CPCMarginAmtPreference;
			fCPCMarginPctPreference = cQMaster.CPCMarginPctPreference;
			dTax1Preference = cQMaster.Tax1Preference;
			dTax2Preference = cQMaster.Tax2Preference;
			fFreightAmtPreference = cQMaster.FreightAmtPreference;
			fFreightPctPreference = cQMaster.FreightPctPreference;
			fLaborAmtPreference = cQMaster.LaborAmtPreference;
			fLaborPctPreference = cQMaster.LaborPctPreference;
			bFreightTaxablePreference = cQMaster.FreightTaxablePreference;
			bLaborTaxablePreference = cQMaster.LaborTaxablePreference;
			sDisclaimerPreference = cQMaster.DisclaimerPreference;
			fTwoStepMarginAmtPreference = cQMaster.TwoStepMarginAmtPreference;
			fTwoStepMarginPctPreference = cQMaster.TwoStepMarginPctPreference;
			// Each of these three preference lists is copied only when the source's is not null;
			// on null the target is left at whatever it started with. ConfiguratorPreferences is
			// cloned with the source's own UseOverrideName setting, and the two discount-code
			// lists are rebuilt through DiscountCodeList's constructor.
			if (cQMaster.ConfiguratorPreferences != null) {
				alConfiguratorPreferences = cQMaster.ConfiguratorPreferences.CloneMe(cQMaster.ConfiguratorPreferences.UseOverrideName);
			}
			if (cQMaster.DiscountCodePreferences != null) {
				alDiscountCodePreferences = new DiscountCodeList(cQMaster.DiscountCodePreferences);
			}
			if (cQMaster.CustomerListPriceCodePreferences != null) {
				alCustomerListPriceCodePreferences = new DiscountCodeList(cQMaster.CustomerListPriceCodePreferences);
			}
			m_alTouchTimePreferences = cQMaster.TouchTimePreferences.Clone();
			// PricingProfile is cloned only when present, while PricingProfileID on the next line
			// is copied either way, so a null profile with a set ID leaves the copy holding just
			// the ID.
			if (cQMaster.PricingProfile != null) {
				PricingProfile = cQMaster.PricingProfile.Clone();
			}
			PricingProfileID = cQMaster.PricingProfileID;
			sPayTermsCode = cQMaster.PayTermsCode;
			sSalesRepCode = cQMaster.SalesRepCode;
			m_bStartedAsPO = cQMaster.StartedAsPO;
			m_oWarrantyInfo = cQMaster.WarrantyInfo;
			m_dtStartQuoteDate = cQMaster.StartQuoteDate;
			m_dtStartOrderDate = cQMaster.StartOrderDate;
			m_dtStartShipDate = cQMaster.StartShipDate;
			m_dtStopQuoteDate = cQMaster.StopQuoteDate;
			m_dtStopOrderDate = cQMaster.StopOrderDate;
			m_dtStopShipDate = cQMaster.StopShipDate;
			m_dSpecialRoutingCharge = cQMaster.SpecialRoutingCharge;
			m_bShipFullOrder = cQMaster.ShipFullOrder;
			m_bPackedForExport = cQMaster.PackedForExport;
			m_iClientDisclaimerID = cQMaster.ClientDisclaimerID;
			m_iPOOrderRoutingID = cQMaster.m_iPOOrderRoutingID;
			m_fPriceAdjustmentFactor = cQMaster.PriceAdjustmentFactor;
			SpecialOrderApproval = cQMaster.SpecialOrderApproval;
			SpecialOrderQuote = cQMaster.SpecialOrderQuote;
			SpecialOrderUserRequestedReview = cQMaster.SpecialOrderUserRequestedReview;
			SpecialOrderStatusID = cQMaster.SpecialOrderStatusID;
			SpecialOrderWorkStatus = cQMaster.SpecialOrderWorkStatus;
			SpecialOrderExtraFieldsXml = cQMaster.SpecialOrderExtraFieldsXml;
			SpecialOrderProcessComplete = cQMaster.SpecialOrderProcessComplete;
			SpecialOrderApprovalNotes = cQMaster.SpecialOrderApprovalNotes;
			SpecialOrderAttachmentFileName = cQMaster.SpecialOrderAttachmentFileName;
			SpecialOrderAttachmentData = cQMaster.SpecialOrderAttachmentData;
			SpecialOrderAttachmentFileNameMulti = cQMaster.SpecialOrderAttachmentFileNameMulti;
			SpecialOrderAttachmentDataMulti = cQMaster.SpecialOrderAttachmentDataMulti;
			SpecialOrderQuoteSoft = cQMaster.SpecialOrderQuoteSoft;
			SpecialOrderExpireDate = cQMaster.SpecialOrderExpireDate;
			SpecialOrderQuantityReapproval = cQMaster.SpecialOrderQuantityReapproval;
			ShipHash = cQMaster.ShipHash;
			m_iCustomerTaxCodeID = cQMaster.CustomerTaxCodeID;
			m_dtPriceProtectionDate = cQMaster.PriceProtectionDate;
			m_PriceProtection = cQMaster.PriceProtection;
			m_ePriceProtectionStatus = cQMaster.PriceProtectionStatus;
			m_dTaxRatePercent = cQMaster.TaxRatePercent;
			m_sCreditRGA = cQMaster.CreditRGA;
			m_CreditInternal = cQMaster.CreditInternal;
			m_CreditPriorYear = cQMaster.CreditPriorYear;
			m_dRestockPct = cQMaster.RestockPct;
			m_sCreditMemoNumber = cQMaster.CreditMemoNumber;
			m_sCreditComments = cQMaster.CreditComments;
			m_dCreditCashDiscountPct = cQMaster.CreditCashDiscountPct;
			m_sInvoiceID = cQMaster.InvoiceID;
			m_dCreditDiffAmt1 = cQMaster.CreditDiffAmt1;
			m_dCreditDiffAmt2 = cQMaster.CreditDiffAmt2;
			m_dCreditDiffAmt3 = cQMaster.CreditDiffAmt3;
			m_dtEngineeringDate = cQMaster.EngineeringDate;
			m_gSpecialOrderAssignedToUserID = cQMaster.SpecialOrderAssignedToUserID;
			m_gSpecialOrderOwnerUserID = cQMaster.SpecialOrderOwnerUserID;
			// The first-sent-to-engineering date is not copied but reset to the value
			// SQLHelper.GetMinSmallDateTime returns, even though EngineeringDate just above is
			// carried over.
			m_dtFirstSentToEngineeringDate = SQLHelper.GetMinSmallDateTime();
			m_dtOrderDateTime = cQMaster.m_dtOrderDateTime;
            m_gSourceQuoteID = cQMaster.SourceQuoteID;
			
			m_oPreServerProcessingStatus = cQMaster.PreServerProcessingStatus;
			// Each managed accessory is rebuilt through ManagedAccessory's copy constructor into a
			// new list, and the dirty flag is then raised. For example, a source with three
			// accessories gives the copy three new ManagedAccessory objects and
			// ManagedAccessoriesDirty set to true; an empty source list gives an empty list that
			// is still marked dirty.
			List<ManagedAccessory> list = new List<ManagedAccessory>();
			foreach (var accessory in cQMaster.ManagedAccessories) {
				list.Add(new ManagedAccessory(accessory));
			}
			ManagedAccessories = list;
			ManagedAccessoriesDirty = true;
			WindowStore = cQMaster.WindowStore;
			
			// Quote Header Expandable Fields
			m_dtSiteMeasurementDate = cQMaster.SiteMeasurementDate;
			m_iSiteMeasurementStatus = cQMaster.SiteMeasurementStatus;
			m_iPriceBookID = cQMaster.PriceBook;
			m_sPriceBookBackendName = cQMaster.PriceBookBackendName;
			m_iQuoteHeaderExpandableField = cQMaster.QuoteHeaderExpandableField;
			m_dtQuoteHeaderExpandableDateField = cQMaster.QuoteHeaderExpandableDateField;
			m_bQuoteHeaderExpandableBitField = cQMaster.QuoteHeaderExpandableBitField;
			
			m_eQuoteVerificationStatus = cQMaster.QuoteVerificationStatus;
			m_gQuoteVerificationCompletedUserID = cQMaster.QuoteVerificationCompletedUserID;
			m_gQuoteVerificationStatusModifiedUserID = cQMaster.QuoteVerificationStatusModifiedUserID;
				
			m_bForceQuoteVerification = cQMaster.ForceQuoteVerification;
			
			// m_dELRDFromServer is cleared to DateTime.MinValue instead of being copied, unlike
			// the construction, segment and order-type values around it.
			m_dELRDFromServer = DateTime.MinValue;
            m_eConstructionType = cQMaster.ConstructionType;
            m_eConstructionSubType = cQMaster.ConstructionSubType;
            m_iBusinessSegmentID = cQMaster.BusinessSegment;
			m_iOrderType = cQMaster.m_iOrderType;
			m_sTeamMember = cQMaster.TeamMember;
			// BrandsAllowed is copied into a new List<int> only when the source's is non-null; on
			// null, m_lBrandsAllowed is not touched here.
			if (cQMaster.BrandsAllowed != null) {
				m_lBrandsAllowed = new List<int>();
				m_lBrandsAllowed.AddRange(cQMaster.BrandsAllowed);
			}

			m_iCurrencyID = cQMaster.CurrencyID;
			m_dtLastQuoteHeaderChange = cQMaster.LastQuoteHeaderChange;

			m_bXMLEDIImport = cQMaster.m_bXMLEDIImport;

            m_eServiceType = cQMaster.ServiceType;

			// Move SetupCharge Status To Remove Custom Setup Charge Back To Clone
			m_bPKCustomSetupChargeRemoved = cQMaster.m_bPKCustomSetupChargeRemoved;

            // Copy the precalculated total manufacturer price and total number of doors into the new Quote
            m_dPrecalculatedTotalManufacturerPrice = cQMaster.m_dPrecalculatedTotalManufacturerPrice;
            m_iPrecalculatedTotalNumberOfDoors = cQMaster.m_iPrecalculatedTotalNumberOfDoors;

			// Copy whether all lines are past the lrd
			m_bAllLinesPastLRD = cQMaster.m_bAllLinesPastLRD;

			// Workflow info is a new QuoteWFInfo instead of the source's, so workflow state begins
			// fresh on the copy while the template info below is assigned from the source.
			m_oWorkflowInfo = new QuoteWFInfo();

			// Copy over the template information
			m_oTemplateInfo = cQMaster.TemplateInfo;

            // Copy the insurance charges from the original quote
            m_lInsuranceCharges = cQMaster.InsuranceCharges.Clone(true);

            // Copy over the retention bill date
            m_dtRetentionBillDate = cQMaster.RetentionBillDate;

            // Copy the shipping branch ID over
            m_ShippingBranchID = cQMaster.ShippingBranchID;

            m_ePreviousCancelledStatus = cQMaster.PreviousCancelledStatus;
			
			// Deposit information is rebuilt through PaymentInformation's copy constructor only
			// when the source has it; otherwise m_oDepositInformation keeps its starting value.
			if(cQMaster.DepositInformation != null) m_oDepositInformation = new PaymentInformation(cQMaster.DepositInformation);

            m_dPaymentDiscountAmount = cQMaster.PaymentDiscountAmount;
            m_dPaymentDiscountPercent = cQMaster.PaymentDiscountPercent;

            // Persist The Dealer Price And Customer Price In The Copy
            m_dTotalDealerPrice = cQMaster.TotalDealerPrice;
            m_dTotalTwoStepPrice = cQMaster.TotalTwoStepPrice;
            m_dTotalCustomerPrice = cQMaster.TotalCustomerPrice;
            // Carrying this over replaces the -1 the field starts with.
            m_dbOriginalTotalCustomerPrice = cQMaster.OriginalTotalCustomerPrice;
            TotalCustomerPriceWithoutDiscount = cQMaster.TotalCustomerPriceWithoutDiscount;
            TotalDealerPriceWithoutDiscount = cQMaster.TotalDealerPriceWithoutDiscount;

            KeepExtraFieldsOnCopy = cQMaster.KeepExtraFieldsOnCopy;

			ExtendedInstallWarranty = cQMaster.ExtendedInstallWarranty;

            // CustomerPriceItems is cloned only when non-null, and AssociatedProductGroups is
            // copied into a new List<string>, whereas BaseProductGroups is assigned the source's
            // list without building a new one.
            if (cQMaster.CustomerPriceItems != null) this.CustomerPriceItems = cQMaster.CustomerPriceItems.Clone();

            if (cQMaster.AssociatedProductGroups != null)
                this.AssociatedProductGroups = new List<string>(cQMaster.AssociatedProductGroups);
            if (cQMaster.BaseProductGroups != null)
                this.BaseProductGroups = cQMaster.BaseProductGroups;

            // The copy is marked as not new, even though it received a fresh quotation ID at the
            // start of the constructor.
            this.IsNewQuote = false;

            this.QuoteShell = cQMaster.QuoteShell;

            // Number Of times this quote is ordered in the current session
            this.NumberOfTimesOrdered = 0;

            // Every session-level customer integration value, from the using flag through the
            // store, customer, order, design and email fields, is taken from the source as it
            // stands.
            this.UsingSessionLevelCustomerIntegrationData = cQMaster.UsingSessionLevelCustomerIntegrationData;

            this.SessionLevelCustomerIntegrationCustomerNumber = cQMaster.SessionLevelCustomerIntegrationCustomerNumber;
            this.SessionLevelCustomerIntegrationStoreNumber = cQMaster.SessionLevelCustomerIntegrationStoreNumber;
            this.SessionLevelCustomerIntegrationStoreName = cQMaster.SessionLevelCustomerIntegrationStoreName;
            this.SessionLevelCustomerIntegrationStoreAddressLine1 = cQMaster.SessionLevelCustomerIntegrationStoreAddressLine1;
            this.SessionLevelCustomerIntegrationStoreAddressLine2 = cQMaster.SessionLevelCustomerIntegrationStoreAddressLine2;
            this.SessionLevelCustomerIntegrationStoreCity = cQMaster.SessionLevelCustomerIntegrationStoreCity;
            this.SessionLevelCustomerIntegrationStoreState = cQMaster.SessionLevelCustomerIntegrationStoreState;
            this.SessionLevelCustomerIntegrationStoreZipCode = cQMaster.SessionLevelCustomerIntegrationStoreZipCode;
            this.SessionLevelCustomerIntegrationCustomerFirstName = cQMaster.SessionLevelCustomerIntegrationCustomerFirstName;
            this.SessionLevelCustomerIntegrationCustomerLastName = cQMaster.SessionLevelCustomerIntegrationCustomerLastName;
            this.SessionLevelCustomerIntegrationCustomerAddressLine1 = cQMaster.SessionLevelCustomerIntegrationCustomerAddressLine1;
            this.SessionLevelCustomerIntegrationCustomerAddressLine2 = cQMaster.SessionLevelCustomerIntegrationCustomerAddressLine2;
            this.SessionLevelCustomerIntegrationCustomerHomePhoneNumber = cQMaster.SessionLevelCustomerIntegrationCustomerHomePhoneNumber;
            this.SessionLevelCustomerIntegrationCustomerWorkPhoneNumber = cQMaster.SessionLevelCustomerIntegrationCustomerWorkPhoneNumber;
            this.SessionLevelCustomerIntegrationCustomerWorkPhoneExtension = cQMaster.SessionLevelCustomerIntegrationCustomerWorkPhoneExtension;
            this.SessionLevelCustomerIntegrationCustomerStorePhoneNumber = cQMaster.SessionLevelCustomerIntegrationCustomerStorePhoneNumber;
            this.SessionLevelCustomerIntegrationCustomerCity = cQMaster.SessionLevelCustomerIntegrationCustomerCity;
            this.SessionLevelCustomerIntegrationCustomerState = cQMaster.SessionLevelCustomerIntegrationCustomerState;
            this.SessionLevelCustomerIntegrationCustomerZipCode = cQMaster.SessionLevelCustomerIntegrationCustomerZipCode;

            this.SessionLevelCustomerIntegrationCustomerOrderNumber = cQMaster.SessionLevelCustomerIntegrationCustomerOrderNumber;
            this.SessionLevelCustomerIntegrationDesignDescription = cQMaster.SessionLevelCustomerIntegrationDesignDescription;

            this.SessionLevelCustomerIntegrationCustomerEmail = cQMaster.SessionLevelCustomerIntegrationCustomerEmail;

            // Only the Vendo container type is dropped: a Vendo source gives the copy
            // NotSpecified, and any other value, including NotSpecified itself, is copied
            // unchanged.
            this.WebContainerType = ( cQMaster.WebContainerType == WebContainerType.Vendo ) ? WebContainerType.NotSpecified : cQMaster.WebContainerType;

            // Assign view photos
            this.ViewPhotos = cQMaster.ViewPhotos.Clone();

            // Use the right copy method for TestCodes depending on whether or not the quote is an alternate
            if ( this.m_bIsAlternateQuote )
                this.TestCodes = cQMaster.TestCodes.CloneForAlternate();
            else
                this.TestCodes = cQMaster.TestCodes.CloneForCopy();

			// The single = inside the condition is an assignment: it stores the source's
			// IsEffectiveDateOverridden in m_bIsEffectiveDateOverridden and then tests that stored
			// value, so EffectiveDate is copied only when the source's flag is true; otherwise the
			// copy's EffectiveDate is not set here.
			if(this.m_bIsEffectiveDateOverridden = cQMaster.IsEffectiveDateOverridden) this.EffectiveDate = cQMaster.EffectiveDate;

			this.HashCodeTypeVersion = cQMaster.HashCodeTypeVersion;
		}
	}
}
