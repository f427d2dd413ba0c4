using System;
using System.Collections.Generic;
using System.Collections;
using System.Globalization;
using Microsoft.VisualBasic;
using System.Linq;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation : CommonLibrary.WELLERIABinarySerialization
    {
        // 0.9.1.x
        #region New stuff - 0.9.2.001

        [DealerXMLExport(true, false, true, "")]
        public System.DateTime FirstSentToEngineeringDate // first time the quote was orderable and engineering requested
        {
            get
            {
                return m_dtFirstSentToEngineeringDate;
            }

            set
            {
                m_dtFirstSentToEngineeringDate = value;
            }
        }

        [DealerXMLExport(true, false, true, "")]
        public Guid SourceQuoteID
        {
            get
            {
                return m_gSourceQuoteID;
            }

            set
            {
                m_gSourceQuoteID = value;
            }
        }

        [DealerXMLExport(true, false, true, "")]
        public DateTime OrderDateTime
        {
            get
            {
                return m_dtOrderDateTime;
            }

            set
            {
                m_dtOrderDateTime = value;
            }
        }

        public bool TempFlag
        {
            get
            {
                return m_bTempFlag;
            }

            set
            {
                m_bTempFlag = value;
            }
        }

        public DealerVendorQuoteList DealerVendors
        {
            get
            {
                return m_alDealerVendors;
            }

            set
            {
                m_alDealerVendors = value;
            }
        }

        public QuoteAttachmentList QuoteAttachments
        {
            get
            {
                return m_alQuoteAttachments;
            }

            set
            {
                m_alQuoteAttachments = value;
            }
        }


        // This is used to make sure that overridding of quote name will not get
        // overwritten when app end-users customize CustomerName line. For example,
        // an app may compose CustomerName from First Name + Last Name.
        // However during the import process, a quote name is extracted from the xml
        // and we do not want to use First Name + Last name to overwrite. So we set
        // a flag here during the import process to keep the overriden value no matter
        // what. (Bug 12484)
        // Also there is a case we want to override this behvaior within Quoting
        // product itself. Within CCD AppGlobals.UpdateModifyQuoteInfo method, we
        // do want to update quotation name to reflect current Cusomter name, even
        // if QuoteNameOverriden is set to true. (Bug 13932)
        public bool KeepOverriddenQuoteName { get; set; }

        public bool KeepExtraFieldsOnCopy { get; set; }
        public bool UsingSessionLevelCustomerIntegrationData { get; set; }
        public string SessionLevelCustomerIntegrationCustomerNumber { get; set; }
        public string SessionLevelCustomerIntegrationStoreNumber { get; set; }
        public string SessionLevelCustomerIntegrationStoreName { get; set; }
        public string SessionLevelCustomerIntegrationStoreAddressLine1 { get; set; }
        public string SessionLevelCustomerIntegrationStoreAddressLine2 { get; set; }
        public string SessionLevelCustomerIntegrationStoreCity { get; set; }
        public string SessionLevelCustomerIntegrationStoreState { get; set; }
        public string SessionLevelCustomerIntegrationStoreZipCode { get; set; }
        public string SessionLevelCustomerIntegrationCustomerFirstName { get; set; }
        public string SessionLevelCustomerIntegrationCustomerLastName { get; set; }
        public string SessionLevelCustomerIntegrationCustomerAddressLine1 { get; set; }
        public string SessionLevelCustomerIntegrationCustomerAddressLine2 { get; set; }
        public string SessionLevelCustomerIntegrationCustomerHomePhoneNumber { get; set; }
        public string SessionLevelCustomerIntegrationCustomerHomePhoneExtension { get; set; }
        public string SessionLevelCustomerIntegrationCustomerWorkPhoneNumber { get; set; }
        public string SessionLevelCustomerIntegrationCustomerWorkPhoneExtension { get; set; }
        public string SessionLevelCustomerIntegrationCustomerStorePhoneNumber { get; set; }
        public string SessionLevelCustomerIntegrationCustomerCity { get; set; }
        public string SessionLevelCustomerIntegrationCustomerState { get; set; }
        public string SessionLevelCustomerIntegrationCustomerZipCode { get; set; }
        public string SessionLevelCustomerIntegrationCustomerEmail { get; set; }
        public string SessionLevelCustomerIntegrationCustomerOrderNumber { get; set; }
        public string SessionLevelCustomerIntegrationDesignDescription { get; set; }
        public string SessionLevelCustomerIntegrationQuoteOrderStatus { get; set; }

        public string SessionLevelCustomerIntegrationDebugInfo
        {
            get
            {
                // The values are concatenated without XML escaping, so a value containing '<' or
                // '&' makes the result malformed. Home and work phone extensions, apart from the
                // work one, and the quote order status, are not included.
                return "" + "<XML>" + "<CustomerNumber>" + SessionLevelCustomerIntegrationCustomerNumber + "</CustomerNumber>" + "<StoreNumber>" + SessionLevelCustomerIntegrationStoreNumber + "</StoreNumber>" + "<StoreName>" + SessionLevelCustomerIntegrationStoreName + "</StoreName>" + "<StoreAddressLine1>" + SessionLevelCustomerIntegrationStoreAddressLine1 + "</StoreAddressLine1>" + "<StoreAddressLine2>" + SessionLevelCustomerIntegrationStoreAddressLine2 + "</StoreAddressLine2>" + "<StoreCity>" + SessionLevelCustomerIntegrationStoreCity + "</StoreCity>" + "<StoreState>" + SessionLevelCustomerIntegrationStoreState + "</StoreState>" + "<StoreZipCode>" + SessionLevelCustomerIntegrationStoreZipCode + "</StoreZipCode>" + "<CustomerFirstName>" + SessionLevelCustomerIntegrationCustomerFirstName + "</CustomerFirstName>" + "<CustomerLastName>" + SessionLevelCustomerIntegrationCustomerLastName + "</CustomerLastName>" + "<CustomerAddressLine1>" + SessionLevelCustomerIntegrationCustomerAddressLine1 + "</CustomerAddressLine1>" + "<CustomerAddressLine2>" + SessionLevelCustomerIntegrationCustomerAddressLine2 + "</CustomerAddressLine2>" + "<CustomerHomePhoneNumber>" + SessionLevelCustomerIntegrationCustomerHomePhoneNumber + "</CustomerHomePhoneNumber>" + "<CustomerWorkPhoneNumber>" + SessionLevelCustomerIntegrationCustomerWorkPhoneNumber + "</CustomerWorkPhoneNumber>" + "<CustomerWorkPhoneExtension>" + SessionLevelCustomerIntegrationCustomerWorkPhoneExtension + "</CustomerWorkPhoneExtension>" + "<CustomerStorePhoneNumber>" + SessionLevelCustomerIntegrationCustomerStorePhoneNumber + "</CustomerStorePhoneNumber>" + "<CustomerEmail>" + SessionLevelCustomerIntegrationCustomerEmail + "</CustomerEmail>" + "<CustomerCity>" + SessionLevelCustomerIntegrationCustomerCity + "</CustomerCity>" + "<CustomerState>" + SessionLevelCustomerIntegrationCustomerState + "</CustomerState>" + "<CustomerOrderNumber>" + SessionLevelCustomerIntegrationCustomerOrderNumber + "</CustomerOrderNumber>" + "<DesignDescription>" + SessionLevelCustomerIntegrationDesignDescription + "</DesignDescription>" + "</XML>";
            }
        }

        // 0.9.3
        public bool PartialDataOnly
        {
            get
            {
                return m_bPartialDataOnly;
            }

            set
            {
                m_bPartialDataOnly = value;
            }
        }

        public bool ReturnQuote
        {
            get
            {
                return m_bReturnQuote;
            }

            set
            {
                m_bReturnQuote = value;
            }
        }


        /// <summary>
        /// The distinction here is that it could be a non-return top-level SO containing
        /// returns.  You are ensuring that is allowed through AllowServiceOrdersOnReturns.
        /// </summary>
        public bool CanContainReturns(bool AllowServiceOrdersOnReturns)
        {
            bool bCanContainReturns = false;

            // Return children can always hold returns. Service-order children can hold them only
            // when the caller allows it, and every other type never can.
            if (ChildType == ChildQuoteTypes.Return)
                bCanContainReturns = true;
            else if (ChildType == ChildQuoteTypes.ServiceOrder)
                bCanContainReturns = AllowServiceOrdersOnReturns;

            return bCanContainReturns;
        }


        public bool ContainsReturns
        {
            get
            {
                bool bHasReturns = false;

                // Unlike CanContainReturns, this checks the actual contents. A service order
                // counts only when at least one line item master is marked as a return. Any other
                // child type is always false.
                if (ChildType == ChildQuoteTypes.Return)
                    bHasReturns = true;
                else if (ChildType == ChildQuoteTypes.ServiceOrder)
                {
                    // This requires LineItemMasters to be non-null for service orders.
                    foreach (clsLineItemMaster oLineItemMaster in LineItemMasters)
                    {
                        if (oLineItemMaster.ReturnLIM == ReturnLIMTypes.Return)
                        {
                            bHasReturns = true;
                            break;
                        }
                    }
                }

                return bHasReturns;
            }
        }


        /// <summary>
        /// Set to true when the quote was made dirty by clicking WELLERIAToolbarButtonID.Main.  This setting is used
        /// to ignore certain kinds of status changes.
        /// </summary>
        [DealerXMLExport(false, false, false, "")]
        public bool MadeDirtyByClickingMainToolbar
        {
            get
            {
                return m_bMadeDirtyByClickingMainToolbar;
            }

            set
            {
                m_bMadeDirtyByClickingMainToolbar = value;
            }
        }

        // 3.8.6.3 - SessionDefault Line Item Discounts
        /// <summary>
        /// Set to the default discount level from the dealer at the beginning of each session.  This setting can be
        /// modified by the user on the dealer point without permanently affecting the default for the rest of the session.
        /// </summary>
        [DealerXMLExport(false, false, false, "")]
        public double SessionDefaultDiscount
        {
            get
            {
                return m_dSessionDefaultDiscount;
            }

            set
            {
                m_dSessionDefaultDiscount = value;
            }
        }


        /// <summary>
        /// Generates a PREFERENCES_LIST_ID column entry for the cassie database.
        /// </summary>
        /// <param name="alPrefs">The list of preferences that the application currently has</param>
        /// <param name="MarginAmt">The current margin amount</param>
        /// <param name="MarginPct">The current margin percentage</param>
        /// <param name="Tax1">The current dealer tax level 1 (dealer)</param>
        /// <param name="Tax2">The current dealer tax level 2 (dealer)</param>
        /// <param name="FreightPct">The current freight percentage</param>
        /// <param name="FreightAmt">The current freight amount</param>
        /// <param name="LaborAmt">Not an org pref, now.</param>
        /// <param name="LaborPct">Not an org pref, now.</param>
        /// <param name="FreightTaxable">True if freight is taxable.</param>
        /// <param name="LaborTaxable">Not an org pref, now.</param>
        /// <param name="Disclaimer">The quote's disclaimer.</param>
        /// <param name="TwoStepMarginAmt">Two-Step Markup</param>
        /// <param name="TwoStepMarginPct">Two-Step Markup</param>
        /// <param name="DiscountCodes">The list of discount codes that the application currently has</param>
        /// <param name="CustomerListPriceCodes">The list of Customer List Price codes that the applicatoin currently has</param>
        /// <param name="CPCMarginAmt">Customer List Price markup</param>
        /// <param name="CPCMarginPct">Customer List Price markup</param>
        /// <returns>a string representing the cell to be filled in the cassie database</returns>
        public static string GeneratePreferencesXML(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPrefs, float MarginAmt, float MarginPct, double Tax1, double Tax2, float FreightPct, float FreightAmt, float LaborAmt, float LaborPct, bool FreightTaxable, bool LaborTaxable, string Disclaimer, float TwoStepMarginAmt, float TwoStepMarginPct, ZALDETIA.CommonLibrary.NameValue.DiscountCodeList DiscountCodes, ZALDETIA.CommonLibrary.NameValue.DiscountCodeList CustomerListPriceCodes, float CPCMarginAmt, float CPCMarginPct, LineItemTouchTimeList touchTimePreferences, MarkupTypes markupTypeFromDealerPoint, ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile)
        {
            // Output is built in memory, and the string returned is the whole preferences
            // document.
            var oXML = new System.Text.StringBuilder();
            var oWriter = XmlWriter.Create(oXML, XmlSettingHelper.GetSettings());

            oWriter.WriteStartElement("preferences");

            var oQuotationMinimal = new clsQuotation();

            var cultureInvariant = CultureInfo.InvariantCulture;

            oWriter.WriteStartElement("centerpointpreferences");

            // A blank clsQuotation supplies the default preference values. Only settings that
            // differ from those defaults are written, so a reader has to assume the default for
            // any element that is missing. If the defaults on clsQuotation change, XML written
            // earlier will be read with different values.
            if ((oQuotationMinimal.MarginAmtPreference != MarginAmt))
            {
                oWriter.WriteStartElement("marginamt");
                // Numbers are written with the invariant culture so the decimal separator is
                // always '.', whatever the machine's locale. Without it, "0,5" written on a
                // comma-locale machine would not read back as 0.5 elsewhere.
                oWriter.WriteString(MarginAmt.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.MarginPctPreference != MarginPct))
            {
                oWriter.WriteStartElement("marginpct");
                oWriter.WriteString(MarginPct.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.Tax1Preference != Tax1))
            {
                oWriter.WriteStartElement("tax1");
                oWriter.WriteString(Tax1.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.Tax2Preference != Tax2))
            {
                oWriter.WriteStartElement("tax2");
                oWriter.WriteString(Tax2.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.FreightPctPreference != FreightPct))
            {
                oWriter.WriteStartElement("freightpct");
                oWriter.WriteString(FreightPct.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.FreightAmtPreference != FreightAmt))
            {
                oWriter.WriteStartElement("freightamt");
                oWriter.WriteString(FreightAmt.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.LaborAmtPreference != LaborAmt))
            {
                oWriter.WriteStartElement("laboramt");
                oWriter.WriteString(LaborAmt.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.LaborPctPreference != LaborPct))
            {
                oWriter.WriteStartElement("laborpct");
                oWriter.WriteString(LaborPct.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            // These are to set whether freight and labor are considered taxable. Important for the dealer point
            // to make it easy to set these options in one place.
            if ((oQuotationMinimal.FreightTaxablePreference != FreightTaxable))
            {
                oWriter.WriteStartElement("freighttaxable");
                // bool.ToString gives "True" or "False" in every culture, so no culture argument
                // is needed here.
                oWriter.WriteString(FreightTaxable.ToString());
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.LaborTaxablePreference != LaborTaxable))
            {
                oWriter.WriteStartElement("labortaxable");
                oWriter.WriteString(LaborTaxable.ToString());
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.DisclaimerPreference != Disclaimer))
            {
                oWriter.WriteStartElement("disclaimer");
                // Disclaimer must not be null when it differs from the default, because ToString
                // is called on it.
                oWriter.WriteString(Disclaimer.ToString());
                oWriter.WriteEndElement();
            }

            // 3.6.2.0 - Added Two-step Pricing
            if ((oQuotationMinimal.TwoStepMarginPctPreference != TwoStepMarginPct))
            {
                oWriter.WriteStartElement("twostepmarkuppct");
                oWriter.WriteString(TwoStepMarginPct.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            if ((oQuotationMinimal.TwoStepMarginAmtPreference != TwoStepMarginAmt))
            {
                oWriter.WriteStartElement("twostepmarkupamt");
                oWriter.WriteString(TwoStepMarginAmt.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            // 3.6.8.0
            if ((oQuotationMinimal.CPCMarginAmtPreference != CPCMarginAmt))
            {
                oWriter.WriteStartElement("cpcmarginamt");
                oWriter.WriteString(CPCMarginAmt.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            // 3.6.8.0
            if ((oQuotationMinimal.CPCMarginPctPreference != CPCMarginPct))
            {
                oWriter.WriteStartElement("cpcmarginpct");
                oWriter.WriteString(CPCMarginPct.ToString(cultureInvariant));
                oWriter.WriteEndElement();
            }

            // 4.6.2
            if ((oQuotationMinimal.m_eMarkupTypeFromDealerPoint != markupTypeFromDealerPoint))
            {
                oWriter.WriteStartElement("MarkupTypeFromDealerPoint");
                // The markup type is stored as its integer value, not its name. Renumbering the
                // enum members would change how existing XML is read.
                oWriter.WriteString(Convert.ToInt32(markupTypeFromDealerPoint).ToString(cultureInvariant));

                oWriter.WriteEndElement();
            }

            oWriter.WriteEndElement();

            // alPrefs, DiscountCodes and CustomerListPriceCodes are dereferenced with no null
            // check, so callers must pass lists, which may be empty. An empty list writes no
            // element at all. touchTimePreferences and pricingProfile may be null.
            if (alPrefs.Count > 0)
            {
                oWriter.WriteStartElement("quotepreferences");

                // Check the Preferences being written against the Corporate Repository Table.
                // If there are any replacements that are there, there are put the new Text in place.
                if (CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation)
                    alPrefs = CommonLibrary.Preferences.QuotingPreferences.TranslatePreferenceList(alPrefs, false);

                // Each item's serialization is written raw, so it must already be well-formed XML.
                // The writer does not escape or check it.
                foreach (clsPreferences oPref in alPrefs)
                    oWriter.WriteRaw(oPref.GetSerialization());

                oWriter.WriteEndElement();
            }

            if ((DiscountCodes.Count > 0))
            {
                oWriter.WriteStartElement("discountcodes");

                foreach (DiscountCode oDiscountCode in DiscountCodes)
                    oWriter.WriteRaw(oDiscountCode.GetSerialization());

                oWriter.WriteEndElement();
            }

            if ((CustomerListPriceCodes.Count > 0))
            {
                oWriter.WriteStartElement("customerlistpricecodes");

                foreach (DiscountCode oDiscountCode in CustomerListPriceCodes)
                    oWriter.WriteRaw(oDiscountCode.GetSerialization());

                oWriter.WriteEndElement();
            }

            if (touchTimePreferences != null && touchTimePreferences.Count > 0)
            {
                oWriter.WriteStartElement("TouchTimePreferences");
                oWriter.WriteRaw(touchTimePreferences.GetSerialization());
                oWriter.WriteEndElement();
            }

            if (pricingProfile != null)
            {
                oWriter.WriteStartElement("PricingProfilePreferences");
                // The pricing profile writes directly into the same writer, inside the wrapper
                // element opened above.
                pricingProfile.GetSerialization(oWriter, true, false);
                oWriter.WriteEndElement();
            }

            // End preferences element
            oWriter.WriteEndElement();
            // The writer has to be flushed and closed before the StringBuilder is read, or
            // buffered output and the closing tags may be missing from the returned string.
            oWriter.Flush();
            oWriter.Close();

            return oXML.ToString();
        }
        #endregion
        // -V2.0.2.003

        /// <summary>
        /// This property handles the Personal Interview tags
        /// </summary>
        [DealerXMLExport(true, true, true, "User Information")]
        public PersonalInfoTag PIT
        {
            get
            {
                return oPIT;
            }

            set
            {
                oPIT = value;
            }
        }


        /// <summary>
        ///  wrapper arounds msPreference and preference XML, which
        ///  should guarentee proper settings for the preference info
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string Preferences
        {
            get
            {
                return sPreferences;
            }

            set
            {
                // The raw string is stored first, because LoadPreferences is called right after
                // and runs against the new value.
                sPreferences = value;
                LoadPreferences();
            }
        }


        /// <summary>
        /// This property handles the aggregate order sales tax value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Sales Tax")]
        public double TotalSalesTax
        {
            get
            {
                return dTotalSalesTax;
            }

            set
            {
                // When m_RoundPricesBeforeStoring is set, the total is stored rounded to 2 places
                // with midpoints going away from zero. For example, 2.345 becomes 2.35 and -2.345
                // becomes -2.35. Note that 2.345 may not be exactly representable as a double, so
                // the stored value can differ at the last digit.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalSalesTax = value;
                }
                else
                {
                    dTotalSalesTax = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order freight charges
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Freight Charges")]
        public double TotalFreightCharges
        {
            get
            {
                return dTotalFreightCharges;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalFreightCharges = value;
                }
                else
                {
                    dTotalFreightCharges = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the last revision number
        /// </summary>
        [DealerXMLExport(true, false, true, "Revision Number")]
        public int RevisionNumber
        {
            get
            {
                return m_iRevisionNumber;
            }

            set
            {
                m_iRevisionNumber = value;
            }
        }


        // CR 13675 Change Order
        /// <summary>
        /// This property handles the Change Order Number
        /// </summary>
        [DealerXMLExport(true, false, true, "Change Order Number")]
        public int ChangeOrderNumber
        {
            get
            {
                return m_iChangeOrderNumber;
            }

            set
            {
                m_iChangeOrderNumber = value;
            }
        }


        // CR 12389 - Dealer Pricing Section
        /// <summary>
        /// This property handles the aggregate order dealer (1) tax value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Dealer Tax 1")]
        public double TotalDealerTax1
        {
            get
            {
                return dTotalDealerTax1;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalDealerTax1 = value;
                }
                else
                {
                    dTotalDealerTax1 = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order dealer (2) tax value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Dealer Tax 2")]
        public double TotalDealerTax2
        {
            get
            {
                return dTotalDealerTax2;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalDealerTax2 = value;
                }
                else
                {
                    dTotalDealerTax2 = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order dealer shipping value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Dealer Shipping")]
        public double TotalDealerSH
        {
            get
            {
                return dTotalDealerSH;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalDealerSH = value;
                }
                else
                {
                    dTotalDealerSH = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order dealer handling value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Dealer Handling")]
        public double TotalDealerH
        {
            get
            {
                return dTotalDealerH;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalDealerH = value;
                }
                else
                {
                    dTotalDealerH = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order dealer misc value
        /// </summary>
        [DealerXMLExport(true, false, true, "Total Dealer Misc")]
        public double TotalDealerMisc
        {
            get
            {
                return dTotalDealerMisc;
            }

            set
            {
                // Follows the same rounding rule as TotalSalesTax.
                if ((m_RoundPricesBeforeStoring == false))
                {
                    dTotalDealerMisc = value;
                }
                else
                {
                    dTotalDealerMisc = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
            }
        }


        /// <summary>
        /// This property handles the aggregate order overide of dealer tax1
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool TotalDealerTax1OverRide
        {
            get
            {
                return bTotalDealerTax1OverRide;
            }

            set
            {
                bTotalDealerTax1OverRide = value;
            }
        }


        /// <summary>
        /// This property handles the aggregate order overide of dealer tax 2
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool TotalDealerTax2OverRide
        {
            get
            {
                return bTotalDealerTax2OverRide;
            }

            set
            {
                bTotalDealerTax2OverRide = value;
            }
        }


        /// <summary>
        /// This property handles the aggregate order overide of dealer SH
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool TotalDealerSHOverRide
        {
            get
            {
                return bTotalDealerSHOverRide;
            }

            set
            {
                bTotalDealerSHOverRide = value;
            }
        }


        /// <summary>
        /// This property handles the aggregate order overide of dealer
        /// handling
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool TotalDealerHOverRide
        {
            get
            {
                return bTotalDealerHOverRide;
            }

            set
            {
                bTotalDealerHOverRide = value;
            }
        }


        /// <summary>
        /// This property handles the aggregate order overide of dealer misc
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool TotalDealerMiscOverRide
        {
            get
            {
                return bTotalDealerMiscOverRide;
            }

            set
            {
                bTotalDealerMiscOverRide = value;
            }
        }


        /// <summary>
        /// This property handles the quote's parents
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public QuoteRelationShipList ParentQuotes
        {
            get
            {
                return alParentQuotes;
            }

            set
            {
                alParentQuotes = value;
            }
        }


        /// <summary>
        /// This property handles the quote's children
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public QuoteRelationShipList ChildQuotes
        {
            get
            {
                return alChildQuotes;
            }

            set
            {
                alChildQuotes = value;
            }
        }

        [DealerXMLExport(false, true, true, "Quote Payments")]
        public QuotePaymentList QuotePayments
        {
            get
            {
                return m_lQuotePayments;
            }

            set
            {
                m_lQuotePayments = value;
            }
        }

        /// <summary>
        /// This property handles the quote's header
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public clsQuoteHeader QuoteHeader
        {
            get
            {
                return oQuoteHeader;
            }

            set
            {
                oQuoteHeader = value;
            }
        }


        /// <summary>
        /// This property handles the quote's unique ID
        /// </summary>
        [DealerXMLExport(true, false, true, "Quote ID")]
        public Guid QuotationID
        {
            get
            {
                return gQuotationID;
            }

            set
            {
                gQuotationID = value;
            }
        }


        /// <summary>
        /// This property handles the quote's Line Item Master list
        /// IMPORANT
        /// It is far faster to get by an index, then by a key.
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public LineItemMasterList LineItemMasters
        {
            get
            {
                return oLineItemMasterList;
            }
            set
            {
                oLineItemMasterList = value;
            }
        }

        /// <summary>
        /// This property handles the quote's all Line Item Master list
        /// 0.9.3d
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public ArrayList AllLineItemMasters
        {
            get
            {
                // The lock only makes the reference swap atomic. Callers that iterate or change
                // the returned ArrayList are not protected by it.
                lock (this)
                {
                    return alAllLineItemMasters;
                }
            }

            set
            {
                lock (this)
                {
                    alAllLineItemMasters = value;
                }
            }
        }


        /// <summary>
        /// This property handles the client ID.  This property is used to tie a
        /// quote to a customer.
        /// note: was name cID
        /// </summary>
        [DealerXMLExport(true, true, true, "Client ID")]
        public Guid ClientID
        {
            get
            {
                return gClientID;
            }

            set
            {
                // While LockClientID is true, assignments are silently ignored and the old ID is
                // kept. No exception is raised.
                if (LockClientID == false)
                    gClientID = value;
            }
        }


        //Added 10.0.5.004
        [DealerXMLExport(true, true, true, "Parent Client ID")]
        public Guid ParentClientID
        {
            get
            {
                return m_gParentClientID;
            }

            set
            {
                m_gParentClientID = value;
            }
        }

        /// <summary>
        /// This property handles the quote's PO Number.
        /// </summary>
        [DealerXMLExport(true, false, true, "PO Number")]
        public string PONumber
        {
            get
            {
                return sPONumber;
            }

            set
            {
                sPONumber = value;
            }
        }

        /// <summary>
        /// This property handles the quote's CPR Number.
        /// </summary>
        [DealerXMLExport(true, false, true, "CPR Number")]
        public string CPRNumber
        {
            get
            {
                return m_sCPRNumber;
            }

            set
            {
                m_sCPRNumber = value;
            }
        }

        /// <summary>
        /// This property handles the quote's Dealer PO Number.
        /// </summary>
        [DealerXMLExport(true, false, true, "Dealer PO Number")]
        public string DealerPONumber
        {
            get
            {
                return sDealerPONumber;
            }

            set
            {
                sDealerPONumber = value;
            }
        }

        /// <summary>
        /// This property handles the quote's IntegrationID
        /// </summary>
        [DealerXMLExport(true, false, true, "IntegrationID")]
        public string IntegrationID
        {
            get
            {
                return sIntegrationID;
            }

            set
            {
                sIntegrationID = value;
            }
        }

        /// <summary>
        /// This property handles the quote's IntegrationID2
        /// </summary>
        [DealerXMLExport(true, false, true, "IntegrationID2")]
        public string IntegrationID2
        {
            get
            {
                return sIntegrationID2;
            }

            set
            {
                sIntegrationID2 = value;
            }
        }

        /// <summary>
        /// This property handles the quote's IntegrationIDINT
        /// </summary>
        [DealerXMLExport(true, false, true, "IntegrationIDINT")]
        public long IntegrationIDINT
        {
            get
            {
                return iIntegrationIDINT;
            }

            set
            {
                iIntegrationIDINT = value;
            }
        }

        /// <summary>
        /// This property handles the quote's IntegrationIDINT2
        /// </summary>
        [DealerXMLExport(true, false, true, "IntegrationIDINT2")]
        public long IntegrationIDINT2
        {
            get
            {
                return iIntegrationIDINT2;
            }

            set
            {
                iIntegrationIDINT2 = value;
            }
        }


        /// <summary>
        /// This property handles the job site for the quote.  This is tied to clsClient.
        /// </summary>
        /// <remarks>It may not be a top-level child on a save as process</remarks>
        [DealerXMLExport(false, true, false, "Job Site")]
        public Guid JobSiteID
        {
            get
            {
                return gJobSiteID;
            }

            set
            {
                gJobSiteID = value;
            }
        }

        /// <summary>
        /// This property handles the flag to check if the quote
        /// header has been changed.  The Server uses this flag
        /// to determine if it needs to update the contact information.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool QuoteHeaderFieldsChanged
        {
            get
            {
                return bQuoteHeaderFieldsChanged;
            }

            set
            {
                bQuoteHeaderFieldsChanged = value;
            }
        }


        // 0.9.3d
        /// <summary>
        /// This flag sets the quote header as changed, and also
        /// sets the LastQuoteHeaderChange timestamp.
        /// </summary>
        public void SetQuoteHeaderFieldsChanged(DateTime LastQuoteHeaderChangeDateTime)
        {
            // The flag is set before the timestamp, so both change together for anyone reading the
            // quote afterwards.
            QuoteHeaderFieldsChanged = true;
            LastQuoteHeaderChange = LastQuoteHeaderChangeDateTime;
        }

        /// <summary>
        /// This property handles the last thime the quote was saved
        /// to the server.
        /// </summary>
        [DealerXMLExport(true, false, true, "Last Server Save")]
        public DateTime LastServerUpdate
        {
            get
            {
                return dtLastServerUpdate;
            }

            set
            {
                dtLastServerUpdate = value;
            }
        }


        /// <summary>
        /// This property handles the date the end user wants to have the
        /// order shipped.
        /// </summary>
        [DealerXMLExport(true, false, true, "Date Requested")]
        public DateTime DateRequested
        {
            get
            {
                return dtDateRequested;
            }

            set
            {
                dtDateRequested = value;
            }
        }


        /// <summary>
        /// This property handles the date that the order is set to be placed.
        /// </summary>
        [DealerXMLExport(true, false, true, "Order Date")]
        public DateTime OrderDate
        {
            get
            {
                return dtOrderDate;
            }

            set
            {
                dtOrderDate = value;
            }
        }


        /// <summary>
        /// This property is the original OrderDate that the Order Was set to as it was entered into the Quick Point
        /// </summary>
        [DealerXMLExport(true, false, true, "First Order Date")]
        public DateTime FirstOrderDate
        {
            get
            {
                return dtFirstOrderDate;
            }

            set
            {
                dtFirstOrderDate = value;
            }
        }


        #region New Pricing

        [DealerXMLExport(true, false, true, "Price Lock Expiration")]
        public DateTime PriceLockExpiration { get; set; }

        [DealerXMLExport(true, false, true, "Price Lock Reference")]
        public DateTime PriceLockReference { get; set; }

        /// <summary>
        /// Gets a date that can be used as a reference date whenever it is
        /// necessary to use one when a particular date happens not to be
        /// set except for CreationDate.
        /// </summary>
        public DateTime GetPriceLockEffectiveReferenceDate()
        {
            var Retval = PriceLockReference;
            // An unset PriceLockReference, which is DateTime.MinValue, falls back to CreationDate.
            // If that is also unset, MinValue is returned.
            if (Retval == DateTime.MinValue)
                Retval = CreationDate;
            return Retval;
        }

        #endregion

        // Deprecated, Don't use it or work with it.
        /// <summary>
        /// This property handles the web customer ID
        /// </summary>
        [DealerXMLExport(false, false, false, "Web Customer ID")]
        public int WebCustomerID { get; set; }

        /// <summary>
        /// This property handles the POStatusCode.  Status codes are defined in ZALDETIACommonLibrary
        /// </summary>
        [DealerXMLExport(false, false, true, "PO StatusCode")]
        public int POStatusCode
        {
            get
            {
                return m_iPOStatusCode;
            }

            set
            {
                m_iPOStatusCode = value;
            }
        }


        /// <summary>
        /// This property handles the date the order is set to ship
        /// </summary>
        [DealerXMLExport(true, false, true, "Ship Date")]
        public DateTime ShipDate
        {
            get
            {
                return dtShipDate;
            }

            set
            {
                dtShipDate = value;
            }
        }


        /// <summary>
        /// This property handles the quote creation date
        /// </summary>
        [DealerXMLExport(true, false, true, "Creation Date")]
        public DateTime CreationDate
        {
            get
            {
                return dtCreationDate;
            }

            set
            {
                dtCreationDate = value;
            }
        }


        /// <summary>
        /// This property handles the quote expiration date
        /// </summary>
        [DealerXMLExport(true, false, true, "Expiration Date")]
        public DateTime ExpirationDate
        {
            get
            {
                return dtExpirationDate;
            }

            set
            {
                dtExpirationDate = value;
            }
        }


        /// <summary>
        /// This property handles a flag signaling that the order needs follow up
        /// </summary>
        [DealerXMLExport(true, false, true, "Quote is flagged for Follow up")]
        public QuoteFlags QuoteFlag
        {
            get
            {
                return eQuoteFlag;
            }

            set
            {
                eQuoteFlag = value;
            }
        }


        /// <summary>
        /// This property handles a flag messages that can be set with the follow up flag
        /// </summary>
        [DealerXMLExport(true, false, true, "Flag Message")]
        public string QuoteFlagMessage
        {
            get
            {
                return sQuoteFlagMessage;
            }

            set
            {
                sQuoteFlagMessage = value;
            }
        }

        /// <summary>
        /// This property handles the tracking number for the order
        /// </summary>
        [DealerXMLExport(true, false, true, "Tracking Number")]
        public string TrackingNumber
        {
            get
            {
                return sTrackingNumber;
            }

            set
            {
                sTrackingNumber = value;
            }
        }


        /// <summary>
        /// This property handles extra space for data.
        /// </summary>
        [DealerXMLExport(true, true, true, "Extra Data")]
        public ArrayList ExtraFields
        {
            get
            {
                return alExtraFields;
            }
            set
            {
                alExtraFields = value;
            }
        }


        // Added 10/21/07
        // Do not let the customer ID be changed arbitrarily.
        /// <summary>
        /// This property indicates that the customer ID cannot be arbitarily changed.
        /// </summary>
        public bool LockClientID { get; set; }

        // Clears the Extra Spaces for DATA.
        public void ClearExtraFields()
        {
            // This replaces the list with a new one holding exactly ten empty strings. Code that
            // indexes ExtraFields by position relies on those ten slots being present. Other
            // holders of the old list keep their own copy.
            alExtraFields = new ArrayList();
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
        }


        /// <summary>
        /// This property handles the Quotation Name.
        /// </summary>
        [DealerXMLExport(true, false, true, "Quote Name")]
        public string QuotationName
        {
            get
            {
                return sQuotationName;
            }

            set
            {
                sQuotationName = value;
            }
        }


        /// <summary>
        /// This property handles the Quotation Address.
        /// </summary>
        [DealerXMLExport(true, false, true, "Quote Address")]
        public string QuotationAddress
        {
            get
            {
                return m_sQuotationAddress;
            }

            set
            {
                m_sQuotationAddress = value;
            }
        }


        /// <summary>
        /// This property handles the quote's user assigned number
        /// </summary>
        [DealerXMLExport(true, false, true, "Quote Number")]
        public string UserQuoteNumber
        {
            get
            {
                return sUserQuoteNumber;
            }

            set
            {
                sUserQuoteNumber = value;
            }
        }

        /// <summary>
        /// This property handles the quote's  assigned number
        /// </summary>
        public string QuoteNumber
        {
            // Shares its field with UserQuoteNumber, so a change through either property shows
            // through both.
            get
            {
                return sUserQuoteNumber;
            }
            set
            {
                sUserQuoteNumber = value;
            }
        }


        /// <summary>
        /// This property handles the quote's project name
        /// </summary>
        [DealerXMLExport(true, false, true, "Project Name")]
        public string ProjectName
        {
            get
            {
                return sProjectName;
            }

            set
            {
                sProjectName = value;
            }
        }


        /// <summary>
        /// This property handles the Main Project ID
        /// </summary>
        [DealerXMLExport(true, false, true, "Project ID")]
        public int ProjectID
        {
            get
            {
                return m_iProjectID;
            }

            set
            {
                m_iProjectID = value;
            }
        }

        /// <summary>
        /// Class handling extra Project Data
        /// </summary>
        public ProjectData ProjectInfo
        {
            get
            {
                return m_oProjectInfo;
            }

            set
            {
                m_oProjectInfo = value;
            }
        }

        /// <summary>
        /// This property handles the order verification fields
        /// </summary>
        [DealerXMLExport(true, true, true, "Order Verification Fields")]
        public CustomOrderVerificationFields OrderVerificationFields
        {
            get
            {
                return m_oOrderVerificationFields;
            }

            set
            {
                m_oOrderVerificationFields = value;
            }
        }


        /// <summary>
        /// This property handles a delimited list of additional
        /// fields and values
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public string AdditionalFields
        {
            get
            {
                return sAdditionalFields;
            }

            set
            {
                sAdditionalFields = value;
            }
        }


        /// <summary>
        /// This property handles a drop number designated by the end user
        /// </summary>
        [DealerXMLExport(true, false, true, "Drop Number")]
        public string DropNumber
        {
            get
            {
                return sDropNumber;
            }

            set
            {
                sDropNumber = value;
            }
        }

        /// <summary>
        /// This property handles the shipping zone ID that is determined at
        /// the dealer point.
        /// </summary>
        [DealerXMLExport(false, true, true, "Shipping Zone")]
        public Guid ShippingZoneID
        {
            get
            {
                return gShippingZoneID;
            }

            set
            {
                gShippingZoneID = value;
            }
        }

        /// <summary>
        /// This property designates what version of the quote data this is
        /// This is used to check if data needs to be changed to make the quote work
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public int QuoteDataVersion
        {
            get
            {
                return quotedataversion;
            }

            set
            {
                quotedataversion = value;
            }
        }

        /// <summary>
        /// This property enables or disables the certification to auto-print
        /// on the quote export
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string XMLCertificate
        {
            get
            {
                return sxmlCertification;
            }

            set
            {
                sxmlCertification = value;
            }
        }


        /// <summary>
        /// This property enables or disables the acknowledgement to auto-print
        /// on the quote export
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string XMLAcknowledgement
        {
            get
            {
                return sxmlAcknowledgement;
            }

            set
            {
                sxmlAcknowledgement = value;
            }
        }


        /// <summary>
        /// This property handles the aggregate order dealer price value
        /// </summary>
        [DealerXMLExport(true, false, true, "")]
        public double TotalDealerPrice
        {
            get
            {
                return m_dTotalDealerPrice;
            }

            // Unlike the tax and charge totals, this value is stored without rounding.
            set
            {
                m_dTotalDealerPrice = value;
            }
        }

        /// <summary>
        /// This property handles the aggregate order two-step price value
        /// </summary>
        [DealerXMLExport(true, false, true, "")]
        public double TotalTwoStepPrice
        {
            get
            {
                return m_dTotalTwoStepPrice;
            }

            set
            {
                m_dTotalTwoStepPrice = value;
            }
        }

        /// <summary>
        /// This property handles the aggregate order customer price value
        /// </summary>
        [DealerXMLExport(true, false, true, "")]
        public double TotalCustomerPrice
        {
            get
            {
                return m_dTotalCustomerPrice;
            }

            set
            {
                m_dTotalCustomerPrice = value;
            }
        }

        [DealerXMLExport(true, false, true, "")]
        public double TotalCustomerPriceWithoutDiscount { get; set; }

        [DealerXMLExport(true, false, false, "")]
        public double TotalDealerPriceWithoutDiscount { get; set; }

        /// <summary>
        /// This property handles the aggregate order customer 
        /// price value before any discounts are applied.
        /// </summary>
        [DealerXMLExport(true, false, true, "")]
        public double OriginalTotalCustomerPrice
        {
            get
            {
                return m_dbOriginalTotalCustomerPrice;
            }

            set
            {
                m_dbOriginalTotalCustomerPrice = value;
            }
        }

        #region Pricing Profiles Stuff

        [DealerXMLExport(false, false, false, "PricingProfile")]
        public PricingProfile PricingProfile { get; set; }

        [DealerXMLExport(false, false, false, "PricingProfileID")]
        public int? PricingProfileID { get; set; }


        #endregion


        /// <summary>
        /// This method adds a line item to the LineItem master list
        /// </summary>
        /// <param name="cLIM">The Line item</param>
        public void AddLineItemMaster(clsLineItemMaster cLIM)
        {
            // The list is created lazily and owned by this quote. Creation and adding both happen
            // under the same lock as AllLineItemMasters.
            lock (this)
            {
                if (oLineItemMasterList == null)
                    oLineItemMasterList = new LineItemMasterList(this);
                oLineItemMasterList.Add(cLIM);
            }
        }


        /// <summary>
        /// This method add a line item master to the list of items to
        /// delete the next time the quote is saved
        /// </summary>
        /// <param name="cLIM">The Line item</param>
        public void AddLineItemMasterToDeleteList(clsLineItemMaster cLIM)
        {
            lock (this)
            {
                // This delete list is created without an owner, unlike the main list.
                if (alLineItemMasterListToDelete == null)
                    alLineItemMasterListToDelete = new LineItemMasterList();
                alLineItemMasterListToDelete.Add(cLIM);
            }
        }


        /// <summary>
        /// This method moves an specific item to a new list position
        /// </summary>
        /// <param name="cLIM">the line item </param>
        /// <param name="iNewIndex">desired position in the list</param>
        public void MoveLineItemMaster(clsLineItemMaster cLIM, int iNewIndex)
        {
            // Moves by inserting at the target first and then removing the old entry. Insertion
            // shifts every entry at or after iNewIndex up by one, so the old entry stays at
            // iCurrentIndex when it lay before the target and moves to iCurrentIndex + 1
            // otherwise. Example: in [A,B,C,D], moving A (0) to 3 inserts to give [B?] no:
            // [A,B,C,A,D], then removes index 0 to give [B,C,A,D]. Moving D (3) to 1 gives
            // [A,D,B,C,D], then removes index 4 to give [A,D,B,C].
            int iCurrentIndex = FindLineItemMasterIndex(cLIM);

            // Inserting the item into the list at the new index
            LineItemMasters.Insert(iNewIndex, cLIM);
            // The item ends up one slot before iNewIndex when it moves forward, because the
            // removal comes after the insert. If cLIM is not in the list, iCurrentIndex is -1 and
            // the else branch removes index 0, which is the item just inserted at position 0 when
            // iNewIndex is 0.
            if (iCurrentIndex < iNewIndex)
                // Remove the old LIM from the list
                LineItemMasters.RemoveAt(iCurrentIndex);
            else
                // Remove the old LIM from the list by implication of the additional new LIM
                LineItemMasters.RemoveAt((iCurrentIndex + 1));

            // Assign the new Line item Master numbers based upon the lim index
            ResetLineItemMasterNumber();
        }

        /// <summary>
        /// This method returns the index of the Passed LIM
        /// </summary>
        /// <param name="cLIM">The line item to find</param>
        /// <returns>The lim index</returns>
        public int FindLineItemMasterIndex(clsLineItemMaster cLIM)
        {
            // Matches by the list's IndexOf and returns -1 when the item is not present.
            // MoveLineItemMaster depends on this value to choose which slot to remove.
            return LineItemMasters
                .IndexOf(cLIM);
        }
    }
}
