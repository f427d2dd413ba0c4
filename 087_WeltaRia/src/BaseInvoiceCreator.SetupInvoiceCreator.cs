/*
 * Copies a quotation, the signed-in user and data-access lookups into the many string and object
 * fields that an invoice or quote report draws from. SetupInvoiceCreator runs top to bottom in
 * this order: identity and integration fields, company details, notes and header XML, and pricing
 * totals turned into currency text. Dates, client billing and shipping, and job site follow, then
 * report options, warranties, vendors, order type and business segment. Helpers in the same class
 * fill further fields, and members such as m_oAppConfig, m_oReportOptions and m_oPricingTotals
 * carry shared state between the steps. Money becomes culture-formatted text, and unset dates
 * become fixed placeholder text.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Xml;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.IInvoiceCreator;
using WeltaRia.WebCommon;
using ZALDETIA.User;


namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
		#region SetupInvoiceCreator
		/// <summary>
		/// Reads m_oAppConfig and m_oReportOptions without assigning them, so both must already
		/// hold values when this runs. Lookups use both the oDA argument and the DataAccessObject
		/// member, and oDA is also kept in m_oDataAccess for the appointment and vendor calls near
		/// the end.
		/// </summary>
		public virtual void SetupInvoiceCreator(clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA)
		{
			//This method accepts alot of data...essentially the hydrated objects
			//that contain all the data that needs to be drawn on the report...
			//additionally we will ask for the data source for any additional data
			//that is needed
			m_oDataAccess = oDA;

			//Setup any fields that are defaulted to a quote wide setting
			QuoteID = QuoteData.QuotationID.ToString();
			// Username is the signed-in user's name, while QuoteUserName is looked up from the
			// owner ID in the quote's PIT, so the two differ when someone prints another person's
			// quote.
			Username = oUser.UserName;
			// The quote owner's name costs a data-access call on every setup.
			QuoteUserName = oDA.GetUserName(QuoteData.PIT.gUserID);
			Firstname = oUser.UserFirstName;
			Lastname = oUser.UserLastName;
			PersonalInfoTag PIT = QuoteData.PIT;
			// UserID comes from the quote's PIT, not from oUser, so it names the quote's owner
			// while Firstname, Lastname and EmailAddress describe the person running the report.
			UserID = PIT.gUserID.ToString();
			EmailAddress = oUser.Email;
			sUserFullName = oUser.UserFullName;
			// The CustomerSystemUser values are copied from the user object as they stand.
			CustomerSystemUserID = oUser.CustomerSystemUserID;
			CustomerSystemUserFirstName = oUser.CustomerSystemUserFirstName;
			CustomerSystemUserLastName = oUser.CustomerSystemUserLastName;
			CustomerSystemUserRole = oUser.CustomerSystemUserRole;
			// The SessionLevelCustomerIntegration values below are copied from the quote one to
			// one, with no checks or formatting.
			SessionLevelCustomerIntegrationCustomerNumber = QuoteData.SessionLevelCustomerIntegrationCustomerNumber;
			SessionLevelCustomerIntegrationStoreNumber = QuoteData.SessionLevelCustomerIntegrationStoreNumber;
			SessionLevelCustomerIntegrationStoreName = QuoteData.SessionLevelCustomerIntegrationStoreName;	
			SessionLevelCustomerIntegrationStoreAddressLine1 = QuoteData.SessionLevelCustomerIntegrationStoreAddressLine1;					
			SessionLevelCustomerIntegrationStoreAddressLine2 = QuoteData.SessionLevelCustomerIntegrationStoreAddressLine2;					
			SessionLevelCustomerIntegrationStoreCity = QuoteData.SessionLevelCustomerIntegrationStoreCity;								
			SessionLevelCustomerIntegrationStoreState = QuoteData.SessionLevelCustomerIntegrationStoreState;								
			SessionLevelCustomerIntegrationStoreZipCode = QuoteData.SessionLevelCustomerIntegrationStoreZipCode;							
			SessionLevelCustomerIntegrationCustomerFirstName = QuoteData.SessionLevelCustomerIntegrationCustomerFirstName;					
			SessionLevelCustomerIntegrationCustomerLastName = QuoteData.SessionLevelCustomerIntegrationCustomerLastName;					
			SessionLevelCustomerIntegrationCustomerAddressLine1 = QuoteData.SessionLevelCustomerIntegrationCustomerAddressLine1;				
			SessionLevelCustomerIntegrationCustomerAddressLine2 = QuoteData.SessionLevelCustomerIntegrationCustomerAddressLine2;				
			SessionLevelCustomerIntegrationCustomerHomePhoneNumber = QuoteData.SessionLevelCustomerIntegrationCustomerHomePhoneNumber;			
			SessionLevelCustomerIntegrationCustomerHomePhoneExtension = QuoteData.SessionLevelCustomerIntegrationCustomerHomePhoneExtension;		
			SessionLevelCustomerIntegrationCustomerWorkPhoneNumber = QuoteData.SessionLevelCustomerIntegrationCustomerWorkPhoneNumber;         
			SessionLevelCustomerIntegrationCustomerWorkPhoneExtension = QuoteData.SessionLevelCustomerIntegrationCustomerWorkPhoneExtension;   
			SessionLevelCustomerIntegrationCustomerStorePhoneNumber = QuoteData.SessionLevelCustomerIntegrationCustomerStorePhoneNumber;        
			SessionLevelCustomerIntegrationCustomerCity = QuoteData.SessionLevelCustomerIntegrationCustomerCity;                                  
			SessionLevelCustomerIntegrationCustomerState = QuoteData.SessionLevelCustomerIntegrationCustomerState;                                
			SessionLevelCustomerIntegrationCustomerZipCode = QuoteData.SessionLevelCustomerIntegrationCustomerZipCode;                            
			SessionLevelCustomerIntegrationCustomerOrderNumber = QuoteData.SessionLevelCustomerIntegrationCustomerOrderNumber;                    
			SessionLevelCustomerIntegrationDesignDescription = QuoteData.SessionLevelCustomerIntegrationDesignDescription;                        
			// None of these integration strings are trimmed or defaulted, so empty values reach
			// the report as empty.
			SessionLevelCustomerIntegrationCustomerEmail = QuoteData.SessionLevelCustomerIntegrationCustomerEmail;



                // The HideLinesForInaccessibleBrands security right and the full brand list are
                // stored on the instance; nothing later in this method reads them again.
                m_bHideLinesForInaccessibleBrands = oUser.ValidateSecurity("HideLinesForInaccessibleBrands");
            m_alAllBrands = DataAccessObject.GetAllBrands(false);
            
            //Tax Codes-
            //get whichever taxcode was selected for this quote...then figure
            //which ones are the default ones...we can use the tax code ID to
            //represent which is selected for the quote...if its default only
            //then we use default else we use the id...so this line will get the selected taxcode
            TaxCodeBilling oTaxCodeBilling = oDA.GetTaxCodeBilling(QuoteData.CustomerTaxCodeID);
            // When no billing tax code matches CustomerTaxCodeID, sTaxCode keeps whatever value it
            // already held.
            if (oTaxCodeBilling != null)
            {
                sTaxCode = oTaxCodeBilling.Code;
            }
            
            //User information
            //most of these field are mapped via the server code but we need to do some
            //manipulation on the measurement display pref which is only known here
            if (oUser.ApplicationPreferences != null)
            {
                // The whole preference block is skipped when ApplicationPreferences is null,
                // leaving sMeasurementDisplayPref and ImagePPI unchanged; UserType is stored as
                // its enum name through ToString.
                sMeasurementDisplayPref = oUser.ApplicationPreferences.UserType.ToString();
                ImagePPI = oUser.ApplicationPreferences.ImagePPI;
            }
            
            //Page 2 has a terms and conditions section...include these
            SetupTermFields(QuoteData.ClientID);

            
            TwoStepCompanyData oTwo = oDA.GetCompany(QuoteData.TwoStepCompanyID);
            // The company block is chosen by the length of the record's ToString text: any
            // non-empty text selects the two-step company values, and empty text falls back to the
            // user's own company fields.
            if (oTwo.ToString().Length > 0)
            {
                CompanyName = oTwo.CompanyName;
                CompanyAddress1 = oTwo.CompanyAddress1;
                CompanyAddress2 = oTwo.CompanyAddress2;
                CompanyAddress3 = oTwo.CompanyAddress3;
                CompanyCity = oTwo.CompanyCity;
                CompanyState = oTwo.CompanyState;
                CompanyZip = oTwo.CompanyZip;
                CompanyEmail = oTwo.CompanyEmail;
                CompanyFax = oTwo.CompanyFax;
                CompanyPhone = oTwo.CompanyPhone;

            }
            else
            {
                /* supplier address/info may not be the same as the user... */
                CompanyName = oUser.CompanyName;
                // Both branches set the same ten fields, so every company field is assigned on
                // either path.
                CompanyAddress1 = oUser.CompanyAddress1;
                CompanyAddress2 = oUser.CompanyAddress2;
                CompanyAddress3 = oUser.CompanyAddress3;
                CompanyCity = oUser.CompanyCity;
                CompanyState = oUser.CompanyState;
                CompanyZip = oUser.CompanyZip;
                CompanyEmail = oUser.CompanyEmail;
                CompanyFax = oUser.CompanyFax;
                CompanyPhone = oUser.CompanyPhone;
            }

			ProjectName = QuoteData.ProjectName;
			// ProjectName and QuoteName are copied without a fallback, unlike CustomerQuoteNumber
			// below.
			QuoteName = QuoteData.QuotationName;


			//Setup the XML notes node...loop through thru it for the 
			//various fields we will need
			m_oQuoteNotesData = GetQuoteNotesData(QuoteData.Notes);

			
			
			// A blank UserQuoteNumber prints as "TBD"; for example "" gives "TBD", and "Q-17"
			// stays "Q-17".
			CustomerQuoteNumber = QuoteData.UserQuoteNumber.Length > 0 ? QuoteData.UserQuoteNumber : "TBD";
			QuoteIntegrationID = QuoteData.IntegrationID;
			QuoteNumberOfTimesOrdered = QuoteData.NumberOfTimesOrdered.ToString();
			Status = QuoteData.Status.ToString();
			// PONumber and DealerPONumber are kept as separate values so the report can show
			// either one.
			PONumber = QuoteData.PONumber;
            DealerPONumber = QuoteData.DealerPONumber;
            // TrackingNumber is stored as its ToString text, so the report always receives a
            // string whatever its type.
            TrackingNumber = QuoteData.TrackingNumber.ToString();
			// These four tax and labor strings are reset to empty here, and nothing later in the
			// method sets them again.
			StateSalesTax = "";
			LocalSalesTax = "";
			LaborBucket = "";
			LaborBucketTaxable = "";
		
			//The header information
			//sometimes we need to display these, other times
			//we just use them for internal purposes
			QuoteHeaderData qhd = GetQuoteHeaderData(QuoteData.QuoteHeader.QuoteHeaderXML);
			
			
			//Carrier information
			//we should have an expanded list gotten during the data prep
			Carrier = qhd.Carrier;
			//Terms... 
			Terms = "";
			// ChildType is turned into text like Status, Rush and FOB, so every report field holds
			// a string.
			ChildType = QuoteData.ChildType.ToString();
			Token = QuoteData.Token;


			//account for new user questions in the quote object
			SetupNewQuoteQuestions(QuoteData);

			//Quote header expandable field value
			QuoteHeaderExpandableFieldValue = DataAccessObject.GetQuoteHeaderExpandableFieldValueByID(QuoteData.QuoteHeaderExpandableField, true);
			
			//the price code/pricebook
			PriceBookName = DataAccessObject.GetPriceBookObject(QuoteData.PriceBook).Name;
		
			// TemplateID is kept as text, while the template name is looked up from the raw
			// QuoteTemplateID value.
			TemplateID = QuoteData.QuoteTemplateID.ToString();
			TemplateName = DataAccessObject.GetTemplateNameByID(QuoteData.QuoteTemplateID);
			// The template info object is handed on as is.
			TemplateInfoObject = QuoteData.TemplateInfo;

			// Total weight is computed from the whole quote by a helper and stored alongside the
			// text fields.
			TotalWeight = CalculateQuoteTotalWeight(QuoteData);

			//Team Member for Customer Portal
			TeamMember = QuoteData.TeamMember;



            // PromotionName
            if (QuoteData.PromotionID>0)
            {
                // The promotion name is looked up only for a positive PromotionID; zero or a
                // negative ID gives an empty name without a database call.
                PromotionName = DataAccessObject.GetPromotionName(QuoteData.PromotionID);
            }
            else
            {
                PromotionName = String.Empty;
            }



			// Reset to null first, so a quote without a usable branch never carries a branch left
			// from an earlier call.
			ShippingBranchObject = null;
			// ShippingBranchID comes from the header XML parsed into qhd above. It must hold GUID
			// text, because the Guid constructor throws FormatException on any other non-empty
			// string.
			if (qhd.ShippingBranchID != null && qhd.ShippingBranchID.Length > 0)
			{
				Guid branchID = new Guid(qhd.ShippingBranchID);
				// An all-zero GUID is treated the same as a missing branch.
				if (branchID != Guid.Empty)
				{			
					ShippingBranchObject = DataAccessObject.GetShippingBranch(branchID);
				}
			}
            #region Parent Client
            if (QuoteData.ParentClientID != Guid.Empty)
            {
                // Parent client report data is fetched only when the quote names a parent client;
                // otherwise those fields are left untouched.
                GetClientReportData(QuoteData.ParentClientID, oDA);
            }
			#endregion


			// QuotePayments is replaced only by a non-empty list, so a null or empty list on the
			// quote leaves the member as it was.
			if (QuoteData.QuotePayments != null && QuoteData.QuotePayments.Count > 0)
			{
				QuotePayments = QuoteData.QuotePayments;
			}
            // The user counts as two-step when either the "TwoStepUser" right or the "TwoStep"
            // right validates.
            m_bTwoStepUser = oUser.ValidateSecurity("TwoStepUser") || oUser.ValidateSecurity("TwoStep");

            // A quote is two-step when it is a ticketConfigQuote or has a positive margin amount
            // or percentage preference; for example, a normal quote with
            // TwoStepMarginPctPreference 10 qualifies.
            m_bTwoStepQuote = QuoteData.QuoteType ==
                        QuoteTypes.ticketConfigQuote || QuoteData.TwoStepMarginAmtPreference > 0 ||
                              QuoteData.TwoStepMarginPctPreference > 0;
            // True only for a two-step quote opened by a user without two-step rights. The same
            // quote opened by a two-step user gives false.
            m_bShowTwoStepPriceAsCustomerPrice = m_bTwoStepQuote && !m_bTwoStepUser;


            // The totals object computed here feeds every currency string in the totals block
            // below and is kept in a member field.
            m_oPricingTotals = GetQuoteTotals(QuoteData);
			
            //check to see if any line discounts were ever applied
			HasAppliedCustomerPromotions = false;
			// The line scan runs only when the config enables promotional customer pricing;
			// otherwise HasAppliedCustomerPromotions stays false.
			if (m_oAppConfig.ShowPromotionalCustomerPricing)
			{
				foreach (clsLineItemMaster oLIM in QuoteData.LineItemMasters)
				{
					foreach (clsLineItem oLI in oLIM.LineItems)
					{
						// A line counts only when its promotion list is non-null and non-empty.
						// The inner loop finishes the current master before the outer break is
						// checked.
						if (oLI.AppliedCustomerPromotions != null && oLI.AppliedCustomerPromotions.Count > 0)
							HasAppliedCustomerPromotions = true;
					}

					//If we have one, we're out, don't waste the cpu
					if (HasAppliedCustomerPromotions)
						break;
				}
			}
			

			
			// Both stay zero when totals are off. That branch then prints zero amounts, and
			// CashDeposit reads as a zero in parentheses, such as "($0.00)" under a US culture.
			decimal totalDeposits = 0;
			float amt = 0;
			if (m_oReportOptions.TotalsOnReport)
			{
				//The cash deposited/paid for this quote... 
				totalDeposits = QuoteData.CashDepositsTotal(m_oAppConfig.IncludeIncompletePaymentsInTotals);
				// The "c" format uses the current thread culture, so the symbol and separators
				// depend on where this runs; for example 1234.5 gives "$1,234.50" under en-US.
				Labor = m_oPricingTotals.CustomerTotalLaborCharge.ToString("c");
				Freight = m_oPricingTotals.CustomerTotalFreightCharge.ToString("c");
				// The customer extended subtotal is formatted once and reused for both
				// TotalExtended and TotalCustomer.
				string totalsExtended = m_oPricingTotals.CustomerSubTotalExtended.ToString("c");
				TotalSurTaxAmt = m_oPricingTotals.TotalSurtax.ToString("c");

                // TBD display needs all three conditions: the TBD setting is not NoTBD, the config
                // asks for TBD on paperwork totals, and the quote has special-order lines without
                // set prices.
                QuoteHasAnyTBDLines = ((m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) &&
                    (m_oAppConfig.SpecialOrderDisplayTBDForQuoteTotalsOnPaperWork && QuoteData.HasSpecialOrderLinesWithNoSetPrices()));
                if (QuoteHasAnyTBDLines)
				{
                    // Inside this branch the setting is already known not to be NoTBD. Fields
                    // tested with != NoTBD therefore always read "T.B.D.", while fields tested
                    // with == AlwaysTBD show the real amount unless the setting is AlwaysTBD.
                    TotalDiscount = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : CalculateQuoteTotalDiscount(m_oPricingTotals, QuoteData, totalDeposits);
                    HeadField1 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.TotalProfit.ToString("c");
                    HeadField4 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerGrandTotal.ToString("c");
                    // Customer-side values such as HeadField9 and HeadField10 use the AlwaysTBD
                    // test, so they can still show amounts while the dealer-side values read
                    // "T.B.D.".
                    HeadField9 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerNonConfigPartsTotal.ToString("c");
                    HeadField10 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerUnitTotal.ToString("c");
                    HeadField13 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerNonConfigPartsTotal.ToString("c");
                    HeadField14 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerUnitTotal.ToString("c");
                    HeadField15 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerSubTotal.ToString("c");
                    HeadField16 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : (m_oPricingTotals.DealerSubTotal + m_oPricingTotals.CustomerTotalFreightCharge + m_oPricingTotals.CustomerTotalLaborCharge + m_oPricingTotals.CustomerTotalSalesTax + m_oPricingTotals.TotalProfit).ToString("c");
                    TotalTax1 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.CustomerTax1.ToString("c");
                    TotalTax2 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.CustomerTax2.ToString("c");
                    SalesTax = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.CustomerTotalSalesTax.ToString("c");
                    SubTotal = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerSubTotal.ToString("c");
                    SubTotalCustomer = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerSubTotal.ToString("c");
                    TotalList = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.TotalListPrice.ToString("c");
                    // TotalExtended and TotalCustomer share the preformatted customer extended
                    // subtotal string.
                    TotalExtended = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : totalsExtended;
                    TotalCustomer = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : totalsExtended;
                    TotalCustomerPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerGrandTotal.ToString("c");
                    TotalCustomerQuoteDiscount = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.QuoteDiscountTotals.TotalCustomerDiscount.ToString("c");
                    TotalDealerQuoteDiscount = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.QuoteDiscountTotals.TotalDealerDiscount.ToString("c");
                    TotalCustomerQuoteDiscountWithCharges = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.QuoteDiscountTotals.TotalCustomerDiscountWithCharges.ToString("c");
                    TotalDealerPriceWithoutDiscount = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.DealerGrandTotalWithoutDiscount.ToString("c");
                    TotalCustomerPriceWithoutDiscount = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerGrandTotalWithoutDiscount.ToString("c");
                    TotalDealerQuoteDiscountWithCharges = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.QuoteDiscountTotals.TotalDealerDiscountWithCharges.ToString("c");
                    TotalDealerPrice = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.DealerGrandTotal.ToString("c");
                    // Dealer tax amounts come from the quote itself, not from the computed totals
                    // object.
                    TotalDealerTax1 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : QuoteData.TotalDealerTax1.ToString("c");
                    TotalDealerTax2 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : QuoteData.TotalDealerTax2.ToString("c");
                    TotalRetention = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.NoTBD) ? "T.B.D." : m_oPricingTotals.TotalRetention.ToString("c");
                    HeadField5 = (m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD) ? "T.B.D." : m_oPricingTotals.CustomerGrandTotal.ToString("c");
                }
				else
				{
					// The discount text comes from CalculateQuoteTotalDiscount, which also
					// receives the deposit total gathered above.
					TotalDiscount = CalculateQuoteTotalDiscount(m_oPricingTotals, QuoteData, totalDeposits);
					HeadField1 = m_oPricingTotals.TotalProfit.ToString("c");
					HeadField4 = m_oPricingTotals.DealerGrandTotal.ToString("c");
					HeadField9 = m_oPricingTotals.CustomerNonConfigPartsTotal.ToString("c");
					HeadField10 = m_oPricingTotals.CustomerUnitTotal.ToString("c");
					HeadField13 = m_oPricingTotals.DealerNonConfigPartsTotal.ToString("c");
					HeadField14 = m_oPricingTotals.DealerUnitTotal.ToString("c");
					HeadField15 = m_oPricingTotals.DealerSubTotal.ToString("c");
					// HeadField16 adds dealer subtotal, customer freight, labor, sales tax and
					// profit. For example, 1000 + 50 + 25 + 80 + 200 gives 1355, shown as
					// "$1,355.00" under en-US.
					HeadField16 = (m_oPricingTotals.DealerSubTotal + m_oPricingTotals.CustomerTotalFreightCharge + m_oPricingTotals.CustomerTotalLaborCharge + m_oPricingTotals.CustomerTotalSalesTax +  m_oPricingTotals.TotalProfit).ToString("c");
					TotalTax1 = m_oPricingTotals.CustomerTax1.ToString("c");
					TotalTax2 = m_oPricingTotals.CustomerTax2.ToString("c");
					SalesTax = m_oPricingTotals.CustomerTotalSalesTax.ToString("c");
					SubTotal = m_oPricingTotals.DealerSubTotal.ToString("c");
					SubTotalCustomer = m_oPricingTotals.CustomerSubTotal.ToString("c");
					TotalList = m_oPricingTotals.TotalListPrice.ToString("c");
					TotalExtended = totalsExtended;
					TotalCustomer = totalsExtended;
					TotalCustomerPrice = m_oPricingTotals.CustomerGrandTotal.ToString("c");
					TotalCustomerQuoteDiscount = m_oPricingTotals.QuoteDiscountTotals.TotalCustomerDiscount.ToString("c");
					TotalCustomerQuoteDiscountWithCharges = m_oPricingTotals.QuoteDiscountTotals.TotalCustomerDiscountWithCharges.ToString("c");
					TotalCustomerPriceWithoutDiscount = m_oPricingTotals.CustomerGrandTotalWithoutDiscount.ToString("c");
					TotalDealerPriceWithoutDiscount = m_oPricingTotals.DealerGrandTotalWithoutDiscount.ToString("c");
					TotalDealerQuoteDiscountWithCharges = m_oPricingTotals.QuoteDiscountTotals.TotalDealerDiscountWithCharges.ToString("c");
					TotalDealerQuoteDiscount = m_oPricingTotals.QuoteDiscountTotals.TotalDealerDiscount.ToString("c");
					TotalDealerPrice = m_oPricingTotals.DealerGrandTotal.ToString("c");
					// Dealer tax and retention are formatted directly, without any TBD test, on
					// this path.
					TotalDealerTax1 = QuoteData.TotalDealerTax1.ToString("c");
				    TotalDealerTax2 = QuoteData.TotalDealerTax2.ToString("c");
					HeadField5 = m_oPricingTotals.CustomerGrandTotal.ToString("c");
					TotalRetention = m_oPricingTotals.TotalRetention.ToString("c");

                    // PreSavingsTotal and TotalSaving take their values from the totals object
                    // here, and are set to zero when totals are off.
                    PreSavingsTotal = m_oPricingTotals.TotalCustomerListPrice.ToString("c");
                    TotalSaving = m_oPricingTotals.TotalSaving.ToString("c");
				}
				// Deposits are wrapped in parentheses to show them as an amount taken off.
				CashDeposit = "(" + totalDeposits.ToString("c") + ")";
				TotalDealerFreight = QuoteData.TotalDealerSH.ToString("c");
				TotalDealerMisc = QuoteData.TotalDealerMisc.ToString("c");
				TotalDealerHandling = QuoteData.TotalDealerH.ToString("c");
				// HeadField3 carries the quote's own freight charges rather than the customer
				// freight from the totals object.
				HeadField3 = QuoteData.TotalFreightCharges.ToString("c");


				// The client tax code picked by ClientTaxCodeID drives the two tax labels below,
				// which start out empty.
				ClientTaxCode clientTaxCode = DataAccessObject.GetClientTaxCode(QuoteData.ClientTaxCodeID);
				sTaxOneLabel = "";
				sTaxTwoLabel = "";

				// Both group names must be non-null for named labels; otherwise the generic "Tax 1
				// :" and "Tax 2 :" labels are used.
				if (clientTaxCode != null && clientTaxCode.GroupOneName != null && clientTaxCode.GroupTwoName != null)
				{
					// For example, a group named "State" with a total of 5 gives "State - 5% :".
					sTaxOneLabel = clientTaxCode.GroupOneName + " - " + clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne).ToString() + "% :";
					sTaxTwoLabel = clientTaxCode.GroupTwoName + " - ";

					
					if (clientTaxCode.GroupTwoMultiplicative)
					{
						// For a multiplicative group two the label shows ((g2 + g1 + 1) / (g1 + 1)
						// - 1) * 100, with each rate divided by 100 first. For g1 = 5 and g2 = 8
						// this is (1.13 / 1.05 - 1) * 100, about 7.619, printed with full double
						// precision.
						sTaxTwoLabel +=
							((((clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100.0) + (clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne) / 100.0) + 1) / (clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne) / 100.0 + 1) - 1) * 100).ToString();
						// The "(M)" suffix marks the multiplicative case; the additive case below
						// prints the raw group two total.
						sTaxTwoLabel += "% (M) :";
					}					
					else
						sTaxTwoLabel += clientTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo).ToString() + "% :";
				}
				else
				{
					// The fallback labels also cover a tax code that has only one group name set.
					sTaxOneLabel = "Tax 1 :";
					sTaxTwoLabel = "Tax 2 :";
				}
			}
			else
			{
				// With totals off, every amount is the unchanged float zero formatted as currency,
				// so all these strings are identical.
				Labor = amt.ToString("c");
				Freight = amt.ToString("c");
				SalesTax = amt.ToString("c");
				SubTotal = amt.ToString("c");
				SubTotalCustomer = amt.ToString("c");
				TotalList = amt.ToString("c");
				TotalDiscount = amt.ToString("c");
				TotalExtended = amt.ToString("c");
				TotalCustomer = amt.ToString("c");
				TotalCustomerPrice = amt.ToString("c");
				TotalDealerQuoteDiscount = amt.ToString("c");
				TotalCustomerQuoteDiscount = amt.ToString("c");
				TotalDealerQuoteDiscountWithCharges = amt.ToString("c");
				TotalCustomerQuoteDiscountWithCharges = amt.ToString("c");
				TotalCustomerPriceWithoutDiscount = amt.ToString("c");
				TotalDealerPriceWithoutDiscount = amt.ToString("c");
				CashDeposit = "(" + totalDeposits.ToString("c") + ")";
				TotalDealerFreight = amt.ToString("c");
				TotalDealerMisc = amt.ToString("c");
				TotalDealerTax1 = amt.ToString("c");
				TotalDealerHandling = amt.ToString("c");
				TotalDealerTax2 = amt.ToString("c");
				TotalRetention = amt.ToString("c");
				HeadField1 = amt.ToString("c");
				HeadField3 = amt.ToString("c");
				HeadField4 = amt.ToString("c");
				HeadField5 = amt.ToString("c");
				HeadField9 = amt.ToString("c");
				HeadField10 = amt.ToString("c");
				HeadField13 = amt.ToString("c");
				HeadField14 = amt.ToString("c");
				HeadField15 = amt.ToString("c");
				HeadField16 = amt.ToString("c");
                PreSavingsTotal = amt.ToString("c");
                TotalSaving = amt.ToString("c");
			}

			//PayTerms-use the code for the object lookup
			PayTermCode = QuoteData.PayTermsCode;
			PayTerms oTerm = oDA.GetPayTermByCode(QuoteData.PayTermsCode);
			if (oTerm != null)
			{
				// PayTermCode is stored raw. The readable PayTerm text is set only when a matching
				// term exists, and otherwise keeps its earlier value.
				PayTerm = oTerm.Terms;
			}

			//salesperson
			SalesPerson = QuoteData.SalesRepCode;

			
			//The rest are simple comparisons from the quote object
			
			//rush
			Rush = QuoteData.Rush.ToString();

			//FOB
			FOB = QuoteData.FOB.ToString();

			//discount
			Discount = qhd.Discount;

			//Custom Discount
			CustomDiscount = qhd.CustomDiscount;

			//Droptype -- when we set a quote requested date and dont update all the line item because the quote might
            //have already been ordered, we use this and when "processed" it will apply the requested date to all the line items
			DropNumber = QuoteData.DropNumber;

			//ShippingZone -- show the ShippingCode as the zone code
			ShippingZone = qhd.ShippingZone;

			//ShippingBranch -- show the ShippingCode the shipping branch code
			ShippingBranch = qhd.ShippingBranch;

			//SalesTerms -- sales terms are essentially notes at the line item level, show those
			SalesTerms = qhd.SalesTerms;

			//OrderComment -- show the order comment
			OrderComment = qhd.Comment;

			//CompletionDate -- show completion date
			if (QuoteData.CompletionDate.Equals(DateTime.MinValue))
			{
				// DateTime.MinValue marks an unset date, and each unset date gets its own
				// placeholder text.
				CompletionDate = "Completion Date Not Set";
			}
			else
			{
				CompletionDate = QuoteData.CompletionDate.ToShortDateString();
			}

			//LoadDate -- show the load date
			if (QuoteData.LoadDate.Equals(DateTime.MinValue))
			{
				LoadDate = "Load Date Not Set";
			}
			else
			{
				LoadDate = QuoteData.LoadDate.ToShortDateString();
			}

			//ExpirationDate -- show the expiration date
			if (QuoteData.ExpirationDate.Equals(DateTime.MinValue))
			{
				// An unset expiration date is reported as "Quote Not Certified" rather than as a
				// missing date.
				ExpirationDate = "Quote Not Certified";
			}
			else
			{
				ExpirationDate = QuoteData.ExpirationDate.ToShortDateString();
			}

			//CreationDate -- show the creation date
			CreationDate = QuoteData.CreationDate.ToShortDateString();

			//DateRequested 
            DateRequested = QuoteData.DateRequested.ToShortDateString();
			// Order and ship dates print only for these six statuses. Any other status shows
			// "Quote Not Ordered" for both, even when dates are stored.
			if (QuoteData.Status == QuoteStatus.Ordered ||
                QuoteData.Status == QuoteStatus.OrderedVendorDocumentsReceived ||
                QuoteData.Status == QuoteStatus.Started ||
                QuoteData.Status == QuoteStatus.StartedVendorDocumentsReceived ||
                QuoteData.Status == QuoteStatus.Shipped ||
                QuoteData.Status == QuoteStatus.Completed)
            {
                //OrderDate & Ship Date
                OrderDate = QuoteData.OrderDate.ToShortDateString();
                // These dates are printed even when they are MinValue, because only the status is
                // tested here.
                ShipDate = QuoteData.ShipDate.ToShortDateString();
            }
            else
            {
                OrderDate = "Quote Not Ordered";
                ShipDate = "Quote Not Ordered";
            }

            //Quote Lock Date		
			PriceLockExpiration = QuoteData.PriceLockExpiration == DateTime.MinValue ? "No Price Lock" : QuoteData.PriceLockExpiration.ToShortDateString();
						

			//Dealer Disclaimer 
			//On the line item we can tell the item to use the default disclaimer 
			//for the CLIENT...get that and display it here
			DealerDisclaimer = QuoteData.DisclaimerPreference;
			
			//we need this one
            if (QuoteData.LastServerUpdate != DateTime.MinValue)
			{
                // LastServerUpdate uses full ToString, so it includes the time, unlike the
                // short-date fields above.
                LastServerUpdate = QuoteData.LastServerUpdate.ToString();
			}
			else
			{
                // A MinValue update time means the quote has never reached the server, so the
                // placeholder reads "Quote Not Saved".
                LastServerUpdate = "Quote Not Saved";
			}
			//FirstOrderDate & Last Order Date
			//just show what we have
			XmlDocument oXMLDoc = new XmlDocument();
			// Setting XmlResolver to null stops the parser from fetching external resources such
			// as DTDs while it loads the header XML.
			oXMLDoc.XmlResolver = null;
			// Null or empty header XML leaves the document empty, so the DateReceived lookup below
			// returns null.
			if (QuoteData.QuoteHeader.QuoteHeaderXML != null && QuoteData.QuoteHeader.QuoteHeaderXML != "")
				oXMLDoc.LoadXml(QuoteData.QuoteHeader.QuoteHeaderXML);

			DateTime DateAux = new DateTime();
			// The "//DateReceived" path matches the first such element anywhere in the header.
			XmlNode xmlFirstOrderDate = oXMLDoc.SelectSingleNode("//DateReceived");
			
			// FirstOrderDate prefers a parseable, non-MinValue DateReceived from the header XML,
			// then the quote's FirstOrderDate, then the placeholder. For example, unparseable
			// header text falls through to the quote's own date.
			if (xmlFirstOrderDate != null &&
				DateTime.TryParse(xmlFirstOrderDate.InnerXml, out DateAux) &&
				DateAux != DateTime.MinValue)
					FirstOrderDate = DateAux.ToString();
            else if (QuoteData.FirstOrderDate != DateTime.MinValue)
                FirstOrderDate = QuoteData.FirstOrderDate.ToString();
            else
                FirstOrderDate = "Quote Not Ordered";
			
			//Client Information
			//the client associated to the quote
			Clients oClient = oDA.GetClientBilling(QuoteData.ClientID);
			// The billing client for the quote's ClientID supplies every DBA field, and its
			// ClientID is turned into text for DBADealerID.
			DBAIntegrationID = oClient.IntegrationID;
			DBADealerID = oClient.ClientID.ToString();
			DBAIntegrationID2 = oClient.IntegrationID2;
			DBAIntegrationID3 = oClient.IntegrationID3;
			DBADealerName = oClient.ClientName;
			DBAName = oClient.BillName;
			DBAAddress1 = oClient.BillAddress1;
			DBAAddress2 = oClient.BillAddress2;
			DBAAddress3 = oClient.BillAddress3;
			DBACity = oClient.BillCity;
			DBAState = oClient.BillState;
			DBAZip = oClient.BillZip;
			DBAPhone = oClient.BillPhone;
			DBAMobilePhone = oClient.BillMobilePhone;
			DBAEmail = oClient.Email;
			DBAFax = oClient.BillFax;
			sClientComments = oClient.Comment;
			// Client notes come from a helper keyed by the client ID, while SalesTerritoryID and
			// CurrencyID are read as strings by column name.
			sClientNotes = GetClientNotes(oClient.ClientID);
			sClientTerms = oClient.ClientTerms;
			ClientSalesTerritoryID = oDA.GetClientFieldAsString(QuoteData.ClientID, "SalesTerritoryID");
			ClientCurrencyID = oDA.GetClientFieldAsString(QuoteData.ClientID, "CurrencyID");
			// The currency code and both dealer tax values come from the same billing client
			// record.
			DBACurrencyCode = oClient.CurrencyCode.ToString();
			DBADealerTax1 = oClient.Tax1;
			DBADealerTax2 = oClient.Tax2;
			
			// Each extra field is appended to m_lstClientExtraFields in array order.
			for(int i = 0; i < oClient.ExtraFields.Length; i++)
			{
				m_lstClientExtraFields.Add(oClient.ExtraFields[i]);
			}

			//Grab client from the newer integration
			SetClientShippingAddress(QuoteData);
			// Shipping addresses are set by these helpers from the quote before the clientinfo
			// fields below are filled.
			SetAdditionalShipAddresses(QuoteData);

			
			//Retrieve any new integration data, all or part of this may be obsolete
			if (QuoteData.clientinfo != null)
			{
                // DCBA fields come from the quote's clientinfo when it is present; DCBAAddress3
                // has no source there and is always empty.
                DCBAName = QuoteData.clientinfo.BillName;
                DCBAAddress1 = QuoteData.clientinfo.BillAddr1;
                DCBAAddress2 = QuoteData.clientinfo.BillAddr2;
                DCBAAddress3 = string.Empty;
                DCBACity = QuoteData.clientinfo.BillCity;
                DCBAState = QuoteData.clientinfo.BillState;
                DCBAZip = QuoteData.clientinfo.BillZip;
                DCBACountry = QuoteData.clientinfo.BillCountry;
                DCBAPhone = QuoteData.clientinfo.BillPhone;
                DCBAMobilePhone = QuoteData.clientinfo.BillMobilePhone;
                DCBAEmail = QuoteData.clientinfo.BillEmail;
                DCBAFax = QuoteData.clientinfo.BillFax;
                DCBACustomerInfo = QuoteData.clientinfo.BillCustomerInfo;
                DCBACustomerIntegrationID = QuoteData.clientinfo.IntegrationID;
            }
			else
			{
                // Without clientinfo every DCBA field is cleared, so no billing text from an
                // earlier call remains.
                DCBAName = string.Empty;
                DCBAAddress1 = string.Empty;
                DCBAAddress2 = string.Empty;
                DCBAAddress3 = string.Empty;
                DCBACity = string.Empty;
                DCBAState = string.Empty;
                DCBAZip = string.Empty;
                DCBACountry = string.Empty;
                DCBAPhone = string.Empty;
                DCBAMobilePhone = string.Empty;
                DCBAEmail = string.Empty;
                DCBAFax = string.Empty;
                DCBACustomerInfo = string.Empty;
                DCBACustomerIntegrationID = string.Empty;

            }

            // The ten generic DCBA fields are always blank, whatever the quote holds.
            DCBAField1 = string.Empty;
            DCBAField2 = string.Empty;
            DCBAField3 = string.Empty;
            DCBAField4 = string.Empty;
            DCBAField5 = string.Empty;
            DCBAField6 = string.Empty;
            DCBAField7 = string.Empty;
            DCBAField8 = string.Empty;
            DCBAField9 = string.Empty;
            DCBAField10 = string.Empty;

            if(QuoteData.clientinfo != null)
			{
				// Ship-to fields follow the bill-to pattern; DCSACustomerIntegrationID reuses the
				// same clientinfo IntegrationID as DCBA.
				DCSAName = QuoteData.clientinfo.ShipName;
				DCSAFirstName = QuoteData.clientinfo.ShipFirstName;
				DCSALastName = QuoteData.clientinfo.ShipLastName;
				DCSAEmail = QuoteData.clientinfo.ShipEmail;
				DCSAAddress1 = QuoteData.clientinfo.ShipAddr1;
				DCSAAddress2 = QuoteData.clientinfo.ShipAddr2;
				DCSAAddress3 = string.Empty;
				DCSACity = QuoteData.clientinfo.ShipCity;
				DCSAState = QuoteData.clientinfo.ShipState;
				DCSACounty = QuoteData.clientinfo.ShipCounty;
				DCSALot = QuoteData.clientinfo.Lot;
				DCSACountry = QuoteData.clientinfo.ShipCountry;
				DCSAZip = QuoteData.clientinfo.ShipZip;
				DCSAPhone = QuoteData.clientinfo.ShipPhone;
				DCSAMobilePhone = QuoteData.clientinfo.ShipMobilePhone;
				DCSAFax = QuoteData.clientinfo.ShipFax;
				DCSACustomerInfo = QuoteData.clientinfo.ShipCustomerInfo;
				DCSACustomerIntegrationID = QuoteData.clientinfo.IntegrationID;
			}
			else
			{
                DCSAName = string.Empty;
                DCSAFirstName = string.Empty;
                DCSALastName = string.Empty;
                DCSAEmail = string.Empty;
                DCSAAddress1 = string.Empty;
                DCSAAddress2 = string.Empty;
                DCSAAddress3 = string.Empty;
                DCSACity = string.Empty;
                DCSAState = string.Empty;
                DCSACounty = string.Empty;
                DCSAZip = string.Empty;
                DCSAPhone = string.Empty;
                DCSAMobilePhone = string.Empty;
                DCSAFax = string.Empty;
                DCSACustomerInfo = string.Empty;
                DCSACustomerIntegrationID = string.Empty;
			}


            // The ten generic DCSA fields are always blank, like the DCBA ones.
            DCSAField1 = string.Empty;
            DCSAField2 = string.Empty;
            DCSAField3 = string.Empty;
            DCSAField4 = string.Empty;
            DCSAField5 = string.Empty;
            DCSAField6 = string.Empty;
            DCSAField7 = string.Empty;
            DCSAField8 = string.Empty;
            DCSAField9 = string.Empty;
            DCSAField10 = string.Empty;


            // Job site fields are assigned only when clientinfo exists. Unlike the DCBA and DCSA
            // groups, they are not cleared otherwise, so they keep any earlier values.
            if (QuoteData.clientinfo != null)
            {
            JobBidBy = QuoteData.clientinfo.BidBy;
			JobName = QuoteData.clientinfo.JobName;
			JobAddress = QuoteData.clientinfo.JobAddress;
			JobCity = QuoteData.clientinfo.JobCity;
			JobState = QuoteData.clientinfo.JobState;
			JobZip = QuoteData.clientinfo.JobZip;
			JobPhone = QuoteData.clientinfo.JobPhone;
			JobMobilePhone = QuoteData.clientinfo.JobMobilePhone;
			JobMobilePhone2 = QuoteData.clientinfo.JobMobilePhone2;
			JobEmail = QuoteData.clientinfo.JobEmail;
			JobSiteInfo = QuoteData.clientinfo.JobInfo;
			// JobShipToJobSite is stored as the ToString text of its value.
			JobShipToJobSite = QuoteData.clientinfo.JobShipToJobSite.ToString();
			JobAddress2 = QuoteData.clientinfo.JobAddress2;
			JobCounty = QuoteData.clientinfo.JobCounty;
			JobCountry = QuoteData.clientinfo.JobCountry;
			JobLot = QuoteData.clientinfo.JobLot;
			JobBusinessPhone = QuoteData.clientinfo.JobBusinessPhone;
			JobFax = QuoteData.clientinfo.JobFax;
			JobName2 = QuoteData.clientinfo.JobName2;
			JobBusinessPhone2 = QuoteData.clientinfo.JobBusinessPhone2;
			JobComment = QuoteData.clientinfo.Comment;
            }

            // The ten generic job fields are always blank.
            JobField1 = string.Empty;
            JobField2 = string.Empty;
            JobField3 = string.Empty;
            JobField4 = string.Empty;
            JobField5 = string.Empty;
            JobField6 = string.Empty;
            JobField7 = string.Empty;
            JobField8 = string.Empty;
            JobField9 = string.Empty;
            JobField10 = string.Empty;

			//a list of header fields that are generalized...
			//so if we move to another quoting tool other than
			//ital then they will still be available in the 
			//same ordering as before...we could elminate this
			//if the generalized field order matched the ital
			//header fields
			HeadField2 = string.Empty;
			// Header fields with no data behind them are blank. HeadField7, 11 and 12 repeat the
			// disclaimer, creation date and requested date that other fields already hold.
			HeadField6 = string.Empty;
			HeadField7 = QuoteData.DisclaimerPreference;
			HeadField8 = string.Empty;
			HeadField11 = QuoteData.CreationDate.ToShortDateString();
			HeadField12 = QuoteData.DateRequested.ToShortDateString();
            HeadField17 = string.Empty;
            HeadField18 = string.Empty;
            HeadField19 = string.Empty;
            HeadField20 = string.Empty;
            HeadField21 = string.Empty;
            HeadField22 = string.Empty;
            HeadField23 = string.Empty;
            HeadField24 = string.Empty;
            HeadField25 = string.Empty;
            HeadField26 = string.Empty;
            HeadField27 = string.Empty;
            HeadField28 = string.Empty;
            HeadField29 = string.Empty;
            HeadField30 = string.Empty;
            HeadFieldXML = string.Empty;


            // Image flags for the LIM and LI groups: dimensions and text primes stay visible,
            // black-on-white is on, and wire-frame mode follows the app config for both.
            LIMHideDimensions = false;
            LIMHideTextPrimes = false;
            LIMWireOnly = m_oAppConfig.UseWireFrameForReportLineImages;
            LIMBlackOnWhite = true;
            LIHideTextPrimes = false;
            LIWireOnly = m_oAppConfig.UseWireFrameForReportLineImages;
            LIBlackOnWhite = true;          


            //now setup the various report preferences 
            SetupReportOptions();

            // Warranty lookups run after SetupReportOptions. The appointments that follow are
            // loaded by parsing the QuoteID text set at the top back into a Guid.
            WarrantyLengths = oDA.GetAllWarrantyLengths();
            Warranties = oDA.GetAllWarranties();
			//appointments
        
            m_oAppointments = m_oDataAccess.GetAppointmentsForQuote(new Guid(QuoteID));

            // The vendor list is loaded only once per instance. The application object's list is
            // preferred, and the data-access list is used when the app object or its list is null.
            if (m_lDealerVendors == null)
            {
                if (m_oAppObject != null && m_oAppObject.VendorDefinitionList != null)
                    m_lDealerVendors = m_oAppObject.VendorDefinitionList;
                else
                    m_lDealerVendors = m_oDataAccess.GetVendorList();
            }
            QuoteEligibleForExtendedWarranty = QuoteData.ExtendedInstallWarranty.ToString();

            // The retail extended warranty terms are read as a string column from the quote's
            // client.
            RetailExtendedWarrantyTerms = oDA.GetClientFieldAsString(QuoteData.ClientID, "RetailExtendedWarranty");


            // The order-type collection is indexed by the quote's OrderType value.
            ZALDETIA.CommonLibrary.OrderType orderType = oDA.GetOrderTypes()[QuoteData.OrderType];

            // A null entry gives a null OrderType text instead of throwing.
            OrderType = orderType == null ? null : orderType.DisplayName;




            BusinessSegmentList businessSegmentList = oDA.GetBusinessSegments("");

            // The null-conditional operator leaves BusinessSegment null when no segment matches
            // the quote's value.
            BusinessSegment = businessSegmentList.BusinessSegment(QuoteData.BusinessSegment)?.Name;




        }
	    #endregion

    }
}
