/*
 * Static pricing helpers for quotes: they choose a price book, cost touch time for service lines,
 * compute tax from tax code schedules, apply margin preferences to line items and check markups
 * against a client's margin ranges. Each method reads configuration and lookups through
 * clsApplicationObject or IDataAccess. It writes its results back onto the quote, line item or
 * contact it is given, or into ref and out parameters. SetMarginPreferences ends by calling
 * ValidateLineItemMargin, which relies on CheckMarginAmtRange and CheckMarginPctRange.
 * CalculateTaxAmount sums TaxScheduleAmount over one code or over each child of a group code, and
 * no state is kept between calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;

namespace WeltaRia
{
    /// <summary>
    /// Has no fields; every member is static and works only on its arguments and what it looks up
    /// through them.
    /// </summary>
    public class PricingShared
    {
        /// <summary>
        /// Convenience overload: the quote's own EffectiveDate, or today when it has none, decides
        /// which price books count as active.
        /// </summary>
        public static void UpdatePriceBook(int CurrentPriceBookID, clsQuotation Quote,
            clsApplicationObject AppObject, Guid ClientID)
        {
            DateTime effectiveDate = Quote.EffectiveDate ?? DateTime.Today;
            PricingShared.UpdatePriceBook(CurrentPriceBookID, Quote, AppObject, ClientID, effectiveDate);
        }

        /// <summary>
        /// Chooses the quote's price book and its backend name and writes both onto the quote. The
        /// order of choice is: keep CurrentPriceBookID if it is in the active list; otherwise the
        /// in-date IsDefault book; otherwise the configured DefaultPriceBookID; otherwise the
        /// active book with the latest EndDate. When price books are disabled, or nothing is found,
        /// the quote ends with ID 0 and an empty backend name.
        /// </summary>
        public static void UpdatePriceBook(int CurrentPriceBookID, clsQuotation Quote,
            clsApplicationObject AppObject, Guid ClientID, DateTime effectiveDate)
        {
            // PriceBookID 0 stands for no book throughout, and a null backend name means it still
            // has to be looked up.
            int PriceBookID = 0;
            string PriceBookBackendName = null;
            clsPriceBook priceBook;

            // getList records whether priceBooks was loaded during the current-book check; the
            // name lookup at the end uses it to choose between searching this list and a
            // single-record fetch.
            bool getList = false;
            List<clsPriceBook> priceBooks = null;

            if ((AppObject.AppConfig.EnablePriceBooks) == true)
            {
                bool pickDefaultPriceBook = true;
                // A current ID of 0 means no book was chosen yet, so the list is not fetched here
                // and the default path runs.
                if (CurrentPriceBookID != 0)
                {
                    //Make sure current Price Book is in the current list of active price books
                    priceBooks = AppObject.DataAccess.GetPriceBooks(false, ClientID, effectiveDate);
                    getList = true;
                    if (priceBooks != null)
                    {
                        foreach (clsPriceBook pb in priceBooks)
                        {
                            if (pb.ID == CurrentPriceBookID)
                            {
                                PriceBookID = CurrentPriceBookID;
                                pickDefaultPriceBook = false;
                                // The quote's stored backend name is reused only when it belongs
                                // to this same book; otherwise the name stays null and is looked
                                // up after selection.
                                if (Quote.PriceBook == PriceBookID)
                                {
                                    PriceBookBackendName = Quote.PriceBookBackendName;
                                }
                                break;
                            }
                        }
                    }
                }
                if (pickDefaultPriceBook)
                {
                    // When the default path follows a failed match, the list is already loaded and
                    // is not fetched again. getList stays false after the fetch below, so a book
                    // picked in this path has its name looked up by ID at the end.
                    if (getList == false)
                    {
                        priceBooks = AppObject.DataAccess.GetPriceBooks(false, ClientID, effectiveDate);
                    }
                    clsPriceBook defaultPriceBook = null;
                    // hasDefault starts true and turns false only when a non-empty list has no
                    // usable default. With a null or empty list it stays true, so neither fallback
                    // below runs and PriceBookID stays 0.
                    bool hasDefault = true;
                    if (priceBooks != null && priceBooks.Count > 0)
                    {
                        //Look for a default
                        defaultPriceBook = priceBooks.Find(x => x.IsDefault);
                        // A book flagged IsDefault whose StartDate to EndDate range excludes the
                        // effective day counts the same as having no default.
                        if (defaultPriceBook != null)
                        {
                            // The default book is checked against the day of effectiveDate.
                            if (defaultPriceBook.StartDate > effectiveDate.Date || defaultPriceBook.EndDate < effectiveDate.Date)
                            {
                                //The default pricebook is not in effect
                                hasDefault = false;
                            }
                            else
                            {
                                // Only the ID is taken here; the backend name is filled in after
                                // selection.
                                PriceBookID = defaultPriceBook.ID;
                            }
                        }
                        else
                        {
                            hasDefault = false;
                        }
                    }

                    // When set above zero, the configured default wins over the latest-ending book
                    // and is not checked against the active list here. If the list came from the
                    // current-book check, that ID is dropped later when it is not in the list.
                    if (AppObject.AppConfig.DefaultPriceBookID > 0 && !hasDefault)
                    {
                        //Use (fallback to) config DefaultPriceBookID
                        PriceBookID = AppObject.AppConfig.DefaultPriceBookID;
                    }
                    else if (priceBooks != null && priceBooks.Count > 0 && !hasDefault)
                    {
                        //Use the pricebook with the longest End Date
                        priceBook = priceBooks[0];
                        // Starts from the first book and replaces it only when a later one has a
                        // strictly greater EndDate, so ties keep the earlier book. Example: books
                        // ending 10, 30 and 30 days out pick the second.
                        for (int i = 1; i < priceBooks.Count; i++)
                        {
                            clsPriceBook nextBook = priceBooks[i];
                            if (nextBook.EndDate > priceBook.EndDate)
                            {
                                priceBook = nextBook;
                            }
                        }
                        PriceBookID = priceBook.ID;
                        PriceBookBackendName = priceBook.BackendName;
                    }
                }
            }

            // Final resolution of the name: with no book the name is forced to empty, and a chosen
            // book without a name is looked up.
            if (PriceBookID == 0)
            {
                PriceBookBackendName = String.Empty;
            }
            else if (String.IsNullOrEmpty(PriceBookBackendName))
            {
                // A book missing from the loaded list is dropped rather than kept with an empty
                // name, so the quote never holds an ID whose name could not be found.
                if (getList)
                {
                    bool foundPriceBook = false;
                    if (priceBooks != null)
                    {
                        foreach (clsPriceBook pb in priceBooks)
                        {
                            if (pb.ID == PriceBookID)
                            {
                                foundPriceBook = true;
                                PriceBookBackendName = pb.BackendName;
                                break;                                
                            }
                        }
                    }
                    if (!foundPriceBook)
                    {
                        PriceBookID = 0;
                        PriceBookBackendName = String.Empty;
                    }
                }
                else
                {
                    // A single fetch by ID is used when the list was loaded only in the default
                    // path; a null result drops the book the same way.
                    priceBook = AppObject.DataAccess.GetPriceBookObject(PriceBookID);
                    if (priceBook == null)
                    {
                        PriceBookID = 0;
                        PriceBookBackendName = String.Empty;
                    }
                    else
                    {
                        PriceBookBackendName = priceBook.BackendName;
                    }
                }
            }

            // Both fields are written together on every call and overwrite whatever the quote held
            // before.
            Quote.PriceBook = PriceBookID;
            Quote.PriceBookBackendName = PriceBookBackendName;
        }

        /// <summary>
        /// Works out the time and charge for one touch-time entry. time is the looked-up time
        /// amount times the entry's quantity, and totalTime also multiplies by the line quantity
        /// when MultiplyByLineQty is set. cost and totalCost are filled only for chargeable
        /// non-service lines that have a rate row; otherwise they stay 0.
        /// </summary>
        public static void CalculateTouchTimePricing(clsApplicationObject appObject, int licenseID, int lineQuantity, clsLineItem serviceLine, LineItemTouchTime touchTime, out float cost, out float totalCost, out int time, out int totalTime)
        {
            cost = 0.0f;
            totalCost = 0.0f;

            // get the time amount
            TouchTimeRelationshipList touchTimelist = appObject.DataAccess.GetTouchTimeRelationships(touchTime.ComponentID, touchTime.ServiceID, touchTime.ProblemID, 0);
            // When no relationship matches, the time amount is 0, so time and totalTime come out
            // 0, but cost can still pick up the minimum charge below.
            int timeAmount = 0;
            if (touchTimelist.Count > 0)
            {
                // When several relationships are returned, only the first one is used.
                timeAmount = appObject.DataAccess.GetTouchTime(touchTimelist[0].TouchTimeID).Time;
            }

            time = timeAmount * touchTime.Quantity;
            totalTime = time;

            if (touchTime.MultiplyByLineQty == true)
            {
                totalTime = totalTime * lineQuantity;
            }

            // A null serviceLine counts as chargeable here, unlike in
            // UpdateServiceLineTouchTimePricing, which ignores a null line.
            if (serviceLine == null || serviceLine.Installable != Installable.Service)
            {
                // get the touch time pricing based on crew size & rate type
                if (touchTime.NoCharge == false)
                {
                    // Only the first rate row for this crew size, rate type and license is used.
                    TouchTimePricingList touchTimeRateList = appObject.DataAccess.GetTouchTimePricing(touchTime.CrewSize, (int)touchTime.RateType, licenseID);
                    if (touchTimeRateList.Count > 0)
                    {
                        // calculate the per line cost
                        cost = (touchTimeRateList[0].Rate / touchTimeRateList[0].Interval) * touchTimeRateList[0].MinChargeFactor;
                        // The base charge is Rate/Interval times MinChargeFactor, and only time
                        // beyond MinChargeCutoff is added at the same unit rate. Example: Rate
                        // 120, Interval 60, MinChargeFactor 30, MinChargeCutoff 30 and a time
                        // amount of 45 give 2*30 = 60 plus 2*15 = 30, so cost is 90.
                        int timeThatCouldBeCharged = timeAmount - touchTimeRateList[0].MinChargeCutoff;
                        if (timeThatCouldBeCharged > 0)
                        {
                            cost = cost + ((touchTimeRateList[0].Rate / touchTimeRateList[0].Interval) * timeThatCouldBeCharged);
                        }

                        // calculate the total cost
                        totalCost = (cost * touchTime.Quantity);
                        // Continuing the example, Quantity 2 and a line quantity of 3 turn the
                        // cost of 90 into 180 and then 540. The per-unit cost is built from the
                        // single time amount, not from time, so quantity is applied only once.
                        if (touchTime.MultiplyByLineQty == true)
                        {
                            totalCost = totalCost * lineQuantity;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes touch-time totals onto a service line's prices, skipping null lines and lines
        /// whose Installable is Service. keepDealerPricing and keepCustomerPricing protect prices
        /// already set, while list prices are always replaced. User contexts other than the three
        /// handled are left unchanged.
        /// </summary>
        public static void UpdateServiceLineTouchTimePricing(clsLineItem serviceLine, float totalCost, float totalExtendedCost, bool keepDealerPricing, bool keepCustomerPricing)
        {
            if (serviceLine != null && serviceLine.Installable != Installable.Service)
            {
                switch (serviceLine.UserContext)
                {
                    // Contractor lines take the cost as list, dealer and customer price, and any
                    // overridden dealer or customer pricing is cleared before the new value is
                    // written.
                    case UserContexts.Contractor:
                        serviceLine.ListPrice = totalCost;
                        serviceLine.OriginalListPrice = totalCost;
                        if (keepDealerPricing == false)
                        {
                            serviceLine.RemoveOverriddenDealerPricing();
                            serviceLine.DealerPrice = totalCost;
                            serviceLine.OriginalDealerPrice = totalCost;
                            serviceLine.DealerExtendedPrice = totalExtendedCost;
                        }
                        if (keepCustomerPricing == false)
                        {
                            serviceLine.RemoveOverriddenCustomerPricing();
                            serviceLine.CustomerPrice = totalCost;
                            serviceLine.CustomerExtendedPrice = totalExtendedCost;
                        }
                        break;
                    // DCP and Normal lines carry no dealer price: the dealer fields are zeroed and
                    // the customer price is marked independent. This happens only when customer
                    // pricing is not kept, and keepDealerPricing is not consulted.
                    case UserContexts.DCP:
                    case UserContexts.Normal:
                        serviceLine.ListPrice = totalCost;
                        serviceLine.OriginalListPrice = totalCost;
                        if (keepCustomerPricing == false)
                        {
                            serviceLine.DealerPrice = 0.0f;
                            serviceLine.OriginalDealerPrice = 0.0f;
                            serviceLine.IndependentCustomerPrice = true;
                            serviceLine.CustomerPrice = totalCost;
                            serviceLine.CustomerExtendedPrice = totalExtendedCost;
                        }
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Computes the tax on dTaxableAmount for a tax code at the contract date and reports it
        /// through the ref parameters. txtTaxRate receives the tax amount, txtTaxRatePercent the
        /// effective rate as a percent, and dTaxRate the rate as a fraction. Example: a taxable
        /// amount of 200 with 15 of tax gives dTaxRate 0.075, percent 7.5 and txtTaxRate 15.
        /// </summary>
        public static void CalculateTaxAmount(ref double txtTaxRatePercent, ref double txtTaxRate,
            ref double dTaxRate, double dTaxableAmount, ZALDETIA.CommonLibrary.TaxCodeBilling oTaxCode,
            ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
            System.DateTime dtContractDate)
        {
            dTaxRate = 0.0;
            double dTaxAmount = 0.0;
            System.DateTime taxDate = System.DateTime.Today;
            // A contract date left at DateTime.MinValue means none was given, so today's schedules
            // are used.
            if (dtContractDate > DateTime.MinValue)
            {
                taxDate = dtContractDate;
            }
            // For a group code the tax is the sum over its child codes, each run through its own
            // schedule on the same taxable amount and date; rows with a null ChildCodeID are
            // skipped.
            if (oTaxCode.GroupCode)
            {
                foreach (DataRow dr in AppObject.DataAccess.GetTaxCodeGroup(oTaxCode.TaxCodeID).Tables[0].Rows)
                {
                    if (dr["ChildCodeID"] != System.DBNull.Value)
                    {
                        // A child code that does not parse or load passes its error on to the
                        // caller, so the group total is not silently short.
                        try
                        {
                            int nChildCodeID = Int32.Parse(dr["ChildCodeID"].ToString());
                            ZALDETIA.CommonLibrary.TaxCodeBilling oTaxCodeGroupChild = AppObject.DataAccess.GetTaxCodeBilling(nChildCodeID);
                            double dTempTaxAmount = 0.0;
                            PricingShared.TaxScheduleAmount(ref dTempTaxAmount, oTaxCodeGroupChild, dTaxableAmount, AppObject, taxDate);
                            dTaxAmount = dTaxAmount + dTempTaxAmount;
                        }
                        catch
                        {
                            throw;
                        }
                    }
                }
            }
            else
            {
                double dTempTaxAmount = 0.0;
                PricingShared.TaxScheduleAmount(ref dTempTaxAmount, oTaxCode, dTaxableAmount, AppObject, taxDate);
                dTaxAmount = dTaxAmount + dTempTaxAmount;
            }
            // A zero taxable amount reports a rate of 0 instead of dividing by zero.
            if (dTaxableAmount != 0.0)
                dTaxRate = dTaxAmount / dTaxableAmount;
            else
                dTaxRate = 0.0;
            double dTaxRatePercent = dTaxRate * 100.0;


            txtTaxRatePercent = dTaxRatePercent;
            txtTaxRate = dTaxAmount;
        }

        /// <summary>
        /// Looks up the tax code's schedule rows for the date and returns the tax in TaxAmount.
        /// Type "F" codes apply the first row's rate to the whole amount. Other types treat the
        /// rows as dollar brackets and add the tax on the part of the amount inside each bracket,
        /// and with no rows the result is 0.
        /// </summary>
        public static void TaxScheduleAmount(ref double TaxAmount, TaxCodeBilling tcb, double TaxableAmount, ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
            System.DateTime dtTaxDate)
        {
            double taxAmount = 0.0;

            DataSet ds = AppObject.DataAccess.GetTaxCodeSchedule(tcb.TaxCodeID, dtTaxDate);

            // A flat code whose first row has a null Rate yields 0 and does not fall through to
            // the bracket logic.
            if (tcb.Type.Trim() == "F" && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                // Flat: apply flat rate to taxable amount
                DataRow dr = ds.Tables[0].Rows[0];
                if (dr != null && dr["Rate"] != DBNull.Value)
                {
                    // Rate is parsed from its string form, so the current culture's number format
                    // applies.
                    double dRate = Double.Parse(dr["Rate"].ToString());
                    taxAmount = TaxableAmount * dRate;
                }
            }
            else if (ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    if (dr["Rate"] != DBNull.Value)
                    {
                        // for each tax schedule rate...
                        double dRate = Double.Parse(dr["Rate"].ToString());
                        double dStartDol = Double.Parse(dr["StartDol"].ToString());
                        double dEndDol = Double.Parse(dr["EndDol"].ToString());
                        double dDollarsToBeTaxed = 0.0;
                        // Example for a positive amount: rows 0 to 100 at 0.05 and 100 to 500 at
                        // 0.07 with an amount of 300 give 100*0.05 = 5 plus 200*0.07 = 14, a total
                        // of 19. Rows with a negative StartDol are ignored for positive amounts.
                        if (TaxableAmount >= 0)
                        {
                            // Positive Amount...
                            if (TaxableAmount > dStartDol && dStartDol >= 0)
                            {
                                if (TaxableAmount > dEndDol)
                                {
                                    dDollarsToBeTaxed = dEndDol - dStartDol;
                                }
                                else
                                {
                                    dDollarsToBeTaxed = TaxableAmount - dStartDol;
                                }
                                taxAmount = taxAmount + (dDollarsToBeTaxed * dRate);
                            }
                        }
                        else
                        {
                            // Negative Amount...
                            if (TaxableAmount < dEndDol && dStartDol < 0)
                            {
                                // Negative amounts use only brackets with a negative StartDol,
                                // measured downward from EndDol. Example: a row from -100 to 0 at
                                // 0.05 with an amount of -50 taxes -50 for -2.5; an amount of -150
                                // taxes the full bracket, (100 - 0) * -1 = -100, for -5.
                                if (TaxableAmount < dStartDol)
                                {
                                    dDollarsToBeTaxed = (Math.Abs(dStartDol) - Math.Abs(dEndDol)) * -1;
                                }
                                else
                                {
                                    dDollarsToBeTaxed = TaxableAmount - dEndDol;
                                }
                                taxAmount = taxAmount + (dDollarsToBeTaxed * dRate);
                            }
                        }
                    }
                }
            }
            TaxAmount = taxAmount;
        }

        /// <summary>
        /// This overload taxes only lines flagged CustomerIsTaxable.
        /// </summary>
        public static void calcTaxable(ref double Taxable, clsQuotation oQuote)
        {
            calcTaxable(ref Taxable, false, oQuote);
        }

        /// <summary>
        /// Sums the quote's taxable line prices into Taxable. Lines of the Contractor configurator
        /// type are skipped along with their extras, and bMustTax treats every other line as
        /// taxable. One-step quotes use the two-step extended price and all others the customer
        /// extended price. The sum is then reduced by the quote's payment discount.
        /// </summary>
        public static void calcTaxable(ref double Taxable, bool bMustTax, clsQuotation oQuote)
        {
            double dTaxable = 0.0;
            double dTaxableDiscountItems = 0.0;
            foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
            {
                foreach (clsLineItem oItem in oLineItemMaster)
                {
                    if (oItem.ConfiguratorType != ConfiguratorTypes.Contractor)
                    {
                        // Check item taxability.
                        if (oItem.CustomerIsTaxable || bMustTax)
                        {
                            dTaxable += oQuote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep ? oItem.TwoStepExtendedPrice : oItem.CustomerExtendedPrice;
                        }
                        else
                        {
                            dTaxableDiscountItems += oQuote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep ? oItem.TwoStepExtendedPrice : oItem.CustomerExtendedPrice;
                        }

                        // Check extra item taxability.
                        foreach (clsLineItem oExtraItem in oItem.LineItems)
                        {
                            // Only child lines of type ExtraItem count, and their extended price
                            // is multiplied by the parent line's quantity.
                            if (oExtraItem.ConfiguratorType == ConfiguratorTypes.ExtraItem)
                            {
                                if (oExtraItem.CustomerIsTaxable || bMustTax)
                                {
                                    dTaxable += ((oQuote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep ? oExtraItem.TwoStepExtendedPrice : oExtraItem.CustomerExtendedPrice) * oItem.Quantity);
                                }
                                else
                                {
                                    dTaxableDiscountItems += ((oQuote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep ? oExtraItem.TwoStepExtendedPrice : oExtraItem.CustomerExtendedPrice) * oItem.Quantity);
                                }
                            }
                        }
                    }
                }
            }

            dTaxableDiscountItems = dTaxableDiscountItems * (1.0 - (oQuote.PaymentDiscountPercent * .01));
            // PaymentDiscountPercent is a whole percent: a value of 2 turns a taxable 1000 into
            // 1000 * 0.98 = 980.
            dTaxable = dTaxable * (1.0 - (oQuote.PaymentDiscountPercent * .01));

            Taxable = dTaxable;
        }

        /// <summary>
        /// Applies the default tax rates for one line item master and returns whether any tax
        /// changed. Dealer systems, and systems using customer price for tax codes, take dealer tax
        /// percentages from the client tax code. Otherwise the quote's Tax3 and Tax4 are passed on
        /// as the customer taxes. A null quote returns false and nothing is done.
        /// </summary>
        public static bool SetDefaultTaxes(clsApplicationObject appObject, clsQuotation quote,
            Guid lineItemMasterID)
        {
            var updatedTaxes = false;
            if (quote != null)
            {
                ClientTaxCode taxCode = appObject.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID);

                bool taxExempt = false;
                // A missing or unparsable TaxExempt header value leaves taxExempt false.
                bool.TryParse(quote.QuoteHeader.GetStandardQuoteHeaderNodeValue("TaxExempt", true), out taxExempt);

                bool dealerSystem = appObject.AppConfig.DealerSystem || appObject.AppConfig.UseCustomerPriceForTaxCodes;
                bool installEnabled = appObject.AppConfig.InstallationLinesEnabled;
                bool serviceOrderEnabled = appObject.AppConfig.ServiceOrderEnabled;
                int percentRoundingPrecision = appObject.AppConfig.PercentRoundingPrecision;
                bool applyDealerTaxToServiceOrderLines = appObject.AppConfig.ApplyDealerTaxToServiceOrderLines;
                bool disableUpdateNewTaxCodeRatesToQuote = appObject.AppConfig.DisableUpdateNewTaxCodeRatesToQuote;

                List<KeyValuePair<TaxFieldTypes, double>> existingTaxes = new List<KeyValuePair<TaxFieldTypes,double>>();
                double existingCustTax1 = 0.0;
                double existingCustTax2 = 0.0;
                
                if (dealerSystem)
                {
                    // Get the sum of the Dealer Tax Percentages from the Tax Code to store in our dealer tax fields
                    double taxPercentageSum1 = 0.0;
                    double taxPercentageSum2 = 0.0;
                    // The two sums filled by GetClientTaxCodePercentage become the DealerTax1 and
                    // DealerTax2 values passed to UpdateTaxes; a null tax code passes ID 0.
                    Pricing.GetClientTaxCodePercentage(taxCode, ref taxPercentageSum1, ref taxPercentageSum2, taxExempt, dealerSystem, percentRoundingPrecision);

                    int taxCodeID = 0;
                    if (taxCode != null)
                        taxCodeID = taxCode.ID;

                    existingTaxes.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.DealerTax1, taxPercentageSum1));
                    existingTaxes.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.DealerTax2, taxPercentageSum2));

                    updatedTaxes = Pricing.UpdateTaxes(existingTaxes, true, quote, lineItemMasterID,
                         taxCodeID, installEnabled, serviceOrderEnabled, false, applyDealerTaxToServiceOrderLines, disableUpdateNewTaxCodeRatesToQuote);

                }
                else
                {
                    if (quote != null)
                    {
                        existingCustTax1 = quote.Tax3;
                        existingCustTax2 = quote.Tax4;
                    }

                    existingTaxes.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax1, existingCustTax1));
                    existingTaxes.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax2, existingCustTax2));

                    updatedTaxes = Pricing.UpdateTaxes(existingTaxes, true, quote, lineItemMasterID,
                         quote.ClientTaxCodeID, installEnabled, serviceOrderEnabled,false,
                         applyDealerTaxToServiceOrderLines, disableUpdateNewTaxCodeRatesToQuote);

                    // A true result from DefaultDealerChargesTaxable also marks the taxes as
                    // updated, so either step can make the method return true.
                    if (Pricing.DefaultDealerChargesTaxable(quote, lineItemMasterID, taxCode))
                        updatedTaxes = true;
                }
            }
           return updatedTaxes;
        }

        //Sets margin preferences for all lines of a line item master that have not been set yet.
        //This method expects that the clsQuotation and clsLineItemMaster
        //will not be null.
        public static void SetMarginPreferences(clsQuotation quote,
            clsLineItemMaster lineItemMaster, bool checkMarkupPctSetByConfigurator,
            clsApplicationObject appObject)
        {
            //Set up margin preferences
            foreach (clsLineItem line in lineItemMaster.LineItems)
            {
                // Lines already marked MarginPreferencesSet keep their values, so repeated calls
                // touch only new lines. The master's BrandID decides which brand-specific discount
                // codes apply.
                if (!line.MarginPreferencesSet)
                {
                    SetMarginPreferences(quote, line, checkMarkupPctSetByConfigurator, appObject, lineItemMaster.BrandID);
                }
            }
        }

        //Sets margin preferences for the specified line item.
        //Precondition:  clsLineItem should not be null
        public static void SetMarginPreferences(clsQuotation quote,
            clsLineItem lineItem,
            bool checkMarkupPctSetByConfigurator, clsApplicationObject appObject, int brandID)
        {
            // markupTypeFromDealerPoint stays NotSet when the quote has no preferences, which
            // skips the dealer-point conversion further down.
            CommonLibrary.Quotation.MarkupTypes markupTypeFromDealerPoint = MarkupTypes.NotSet;
            // The flag is set before anything else, so a line on a quote without preferences is
            // still marked and is not revisited by the master-level overload.
            lineItem.MarginPreferencesSet = true; //Only set once, unless overridden
            if (quote.Preferences != null && quote.Preferences.Length > 0)
            {
                if (lineItem.Discountable == true)
                {
                    if (!checkMarkupPctSetByConfigurator || !lineItem.MarkupPctSetByConfigurator)
                    {
                        // In a one-step quote under a contractor security setting, a user without
                        // the TwoStepUser right gets the two-step margin preferences as the line
                        // markup. Below, the same user gets the regular ones as the two-step
                        // markup; every other user gets them the other way round.
                        if (appObject.AppConfig.ContractorSecuritySetting != string.Empty  
                                && quote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep
                                && appObject.User.ValidateSecurity("TwoStepUser") == false)
                        {
                            lineItem.MarkupPct = quote.TwoStepMarginPctPreference;
                            lineItem.MarkupAmt = quote.TwoStepMarginAmtPreference;
                        }
                        else
                        {
                            lineItem.MarkupPct = quote.MarginPctPreference;
                            lineItem.MarkupAmt = quote.MarginAmtPreference;
                        }
                    }
                }

                // Tax, freight and labor preferences are copied to every line, discountable or
                // not, whether or not the configurator set the markup.
                lineItem.Tax1 = quote.Tax1Preference;
                lineItem.Tax2 = quote.Tax2Preference;

                //Set the services preferences 
                lineItem.FreightPct = quote.FreightPctPreference;
                lineItem.FreightCharge = quote.FreightAmtPreference;
                lineItem.LaborBucketAmt = quote.LaborAmtPreference;
                lineItem.LaborBucketPct = quote.LaborPctPreference;
                lineItem.LaborTaxable = quote.LaborTaxablePreference;
                lineItem.FreightTaxable = quote.FreightTaxablePreference;

                if (!checkMarkupPctSetByConfigurator || !lineItem.MarkupPctSetByConfigurator)
                {
                    if (appObject.AppConfig.ContractorSecuritySetting != string.Empty
                                && quote.QuoteType == ZALDETIA.CommonLibrary.Quotation.QuoteTypes.OneStep
                                && appObject.User.ValidateSecurity("TwoStepUser") == false)
                    {
                        lineItem.TwoStepMarkupPct = quote.MarginPctPreference;
                        lineItem.TwoStepMarkupAmt = quote.MarginAmtPreference;
                    }
                    else
                    {
                        lineItem.TwoStepMarkupPct = quote.TwoStepMarginPctPreference;
                        lineItem.TwoStepMarkupAmt = quote.TwoStepMarginAmtPreference;
                    }
                }
                markupTypeFromDealerPoint = quote.MarkupTypeFromDealerPoint;

                if (quote.DiscountCodePreferences != null)
                {
                    if (!checkMarkupPctSetByConfigurator || !lineItem.MarkupPctSetByConfigurator)
                    {
                        if (quote.DiscountCodePreferences.Count > 0)
                        {
                            Pricing.DiscountCodePercentageType discountCodePercentageType;
                            // With UseBestDiscountCodePercentage, the lowest matching percentage
                            // is kept under markup pricing and the highest otherwise; without it,
                            // the percentages are added together.
                            if (appObject.AppConfig.UseBestDiscountCodePercentage)
                            {
                                if (UseMarkupPricing(quote, appObject))
                                    discountCodePercentageType = Pricing.DiscountCodePercentageType.MaximumDiscountPercentage;
                                else
                                    discountCodePercentageType = Pricing.DiscountCodePercentageType.MinimumDiscountPercentage;
                            }
                            else
                            {
                                discountCodePercentageType = Pricing.DiscountCodePercentageType.AddAllDiscountsTogether;
                            }

                            bool foundMatch = false;
                            double discountCodePercentage = -1.0;

                            //Note that quote.DiscountCodePreferences only contains the currently active discount codes from the web service, and
                            //everything is assumed to be currently applicable (per the web service), so we don't need to check effective dates here.
                            foreach (DiscountCode quoteDiscountCode in quote.DiscountCodePreferences)
                            {
                                // Each quote discount code is compared with the line's codes by
                                // name, ignoring case. A quote code whose BrandID is neither the
                                // line's brand nor -1 is skipped. The first match sets the
                                // starting percentage and later matches combine with it. Example:
                                // matches of 10 and 5 give 15 when added, 5 under markup pricing
                                // and 10 otherwise.
                                foreach (DiscountCode lineItemDiscountCode in lineItem.DiscountCodes)
                                {
                                    //Uppercase both, because some codes are always stored in uppercase
                                    if (quoteDiscountCode.Name.ToUpper() == lineItemDiscountCode.Name.ToUpper())
                                    {
                                        //skip discounts that are specific to another brand
                                        if (!quoteDiscountCode.BrandID.Equals(brandID) && !quoteDiscountCode.BrandID.Equals(-1)) continue;

                                        double percentage = quoteDiscountCode.Percent;

                                        if (!foundMatch)
                                        {
                                            foundMatch = true;
                                            discountCodePercentage = quoteDiscountCode.Percent;
                                            // The first match only seeds the value. Every break in
                                            // this block leaves just the inner loop, so each quote
                                            // code contributes at most once before the outer loop
                                            // moves on.
                                            break;
                                        }

                                        if (discountCodePercentageType == Pricing.DiscountCodePercentageType.AddAllDiscountsTogether)
                                        {
                                            discountCodePercentage += percentage;
                                            break;
                                        }
                                        if (discountCodePercentageType == Pricing.DiscountCodePercentageType.MaximumDiscountPercentage)
                                        {
                                            if (percentage < discountCodePercentage)
                                            {
                                                discountCodePercentage = percentage;
                                                break;
                                            }
                                        }
                                        else if (discountCodePercentageType == Pricing.DiscountCodePercentageType.MinimumDiscountPercentage)
                                        {
                                            if (percentage > discountCodePercentage)
                                            {
                                                discountCodePercentage = percentage;
                                                break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                            // The combined percentage replaces MarkupPct only on discountable
                            // lines; without a match, the markup set above stays.
                            if (foundMatch && lineItem.Discountable == true)
                            {
                                lineItem.MarkupPct = discountCodePercentage;
                            }
                        }
                    }
                }
                // CustomerPricingOption is reset to Default and gains the
                // MarkupPctSetByConfigurator flag only when that flag is being honoured and is set
                // on the line.
                lineItem.CustomerPricingOption = CustomerPricingOptions.Default;
                if (checkMarkupPctSetByConfigurator && lineItem.MarkupPctSetByConfigurator)
                {
                    lineItem.CustomerPricingOption = lineItem.CustomerPricingOption | CustomerPricingOptions.MarkupPctSetByConfigurator;
                }
            }

            //If the preference is net/dealer point, markup pct is blank by design
            //convert to get a valid initial markup
            if (markupTypeFromDealerPoint != MarkupTypes.NotSet)
            {
                // The conversion works on copies, and the line's markup changes only when
                // ConvertLineItemMarkups reports success.
                double markupPct = lineItem.MarkupPct;
                double markupAmt = lineItem.MarkupAmt;
                if (clsLineItem.ConvertLineItemMarkups(lineItem,
                    markupTypeFromDealerPoint, quote.MarkupType, ref markupPct, ref markupAmt) == true)
                {
                    lineItem.MarkupPct = markupPct;
                    lineItem.MarkupAmt = markupAmt;
                }
            }

            // Validation runs on every call, including quotes without preferences, so out-of-range
            // markups are corrected even when no preferences were applied.
            ValidateLineItemMargin(lineItem, quote, appObject, checkMarkupPctSetByConfigurator);
        }

        /// <summary>
        /// Pulls a line's markup back into the client's allowed margin range, and only for
        /// discountable lines. A markup amount outside the range, above or below, is replaced by
        /// the range minimum. A markup percent outside the range is replaced by the minimum too,
        /// unless the configurator set it and that is being honoured.
        /// </summary>
        public static void ValidateLineItemMargin(clsLineItem lineItem, clsQuotation quote,
            clsApplicationObject appObject, bool checkMarkupPctSetByConfigurator)
        {
            bool ValidatedMarginAmt = true;
            bool ValidatedMarginPct = true;
            float fMinAmt, fMaxAmt;
            float fMinPct, fMaxPct;

            //  Validate the Margin Amt
            ValidatedMarginAmt = PricingShared.CheckMarginAmtRange(quote.ClientID, quote.TwoStepCompanyID,
                (float)lineItem.MarkupAmt, out fMinAmt, out fMaxAmt, appObject.DataAccess);
            //  Validate the Margin Pct
            ValidatedMarginPct = PricingShared.CheckMarginPctRange(quote.ClientID, quote.TwoStepCompanyID, (float)lineItem.MarkupPct,
                out fMinPct, out fMaxPct, appObject.DataAccess);
            //  Check for Discountable First
            if (!ValidatedMarginAmt && lineItem.Discountable == true)
            {
                // This conversion from real to float results in values like -157.3599853515625 for fMinAmt and then when it's
                // assigned to lineItem.MarkupAmt it's a double and ends up being -157.35998535156201.
                // But the return value from PriceAndSpecsServiceBackend.GetMarginAmtRange() is exactly -157.36.
                lineItem.MarkupAmt = fMinAmt;
            }
            if (lineItem.Discountable == true && !ValidatedMarginPct)
            {
                if (!checkMarkupPctSetByConfigurator || !lineItem.MarkupPctSetByConfigurator)
                {
                    // fMinPct comes back scaled by 100, so dividing by 100 restores the fraction
                    // stored on the line: a range minimum of 0.05 is reported as 5 and written
                    // back as 0.05.
                    lineItem.MarkupPct = fMinPct / 100f;
                }
            }
        }

        /// <summary>
        /// Copies a two-step company's preset markup amount and percentage onto the line. This
        /// happens only when two-step company pricing is enabled, the quote names a company and
        /// that company has a markup type set; otherwise the line is untouched.
        /// </summary>
        public static void SetLineItemMarkupFromTwoStepCompany(clsLineItem lineItem, 
            clsQuotation quote, clsApplicationObject appObject)
        {
            if (appObject != null && appObject.AppConfig != null && appObject.AppConfig.EnableTwoStepCompanyPricingFields && 
                quote.TwoStepCompanyID != Guid.Empty)
            {
                var company = appObject.DataAccess.GetCompany(quote.TwoStepCompanyID);
                if (company != null && company.MarkupType != TwoStepCompanyMarkupTypes.NotSet)
                {
                    lineItem.MarkupAmt = Convert.ToDouble(company.PresetMarkupAmount);
                    lineItem.MarkupPct = Convert.ToDouble(company.PresetMarkupPercentage);
                }
            }
        }

        /// <summary>
        /// Overload for a single markup amount with no lines to combine.
        /// </summary>
        public static bool CheckMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, float MarginAmt, out float fMinAmt, out float fMaxAmt, ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            return CheckMarginAmtRange(ClientID, twoStepCompanyID, MarginAmt, out fMinAmt, out fMaxAmt, oDA, null, false, false);
        }

        /// <summary>
        /// Checks a margin amount against the client's amount range and returns the range as floats
        /// in fMinAmt and fMaxAmt. A range at double.MinValue or double.MaxValue counts as
        /// unbounded and is reported as 0 and 0, and a 0 to 0 range passes every amount. With
        /// lines, each line's combined amount must fit; without lines, the amount itself is
        /// compared.
        /// </summary>
        public static bool CheckMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, float MarginAmt, out float fMinAmt, out float fMaxAmt, ZALDETIA.IDataAccess.IDataAccess oDA, List<IPriceFields> lLines,
            bool bIsCustomerPrice, bool bIsMarkup)
        {
            double MinAmt;
            double MaxAmt;
            // The range is fetched before any check, so the out values are set even on the early
            // return below.
            oDA.GetMarginAmtRange(ClientID, twoStepCompanyID, out MinAmt, out MaxAmt);
            fMinAmt = (float)MinAmt;
            fMaxAmt = (float)MaxAmt;

            bool bReturn = true;

            // float.MinValue means no amount was given and always passes; this return comes before
            // the unbounded check, so the out values keep the raw range.
            if (MarginAmt == float.MinValue)
            {
                return true;
            }

            if (MinAmt == double.MinValue || MaxAmt == double.MaxValue)
            {
                fMinAmt = 0f;
                fMaxAmt = 0f;

                bReturn = true;
            }
            else if (MinAmt == 0 && MaxAmt == 0)
            {
                bReturn = true;
            }
            else if (lLines == null)
            {
                bReturn = (MarginAmt >= MinAmt && MarginAmt <= MaxAmt);
            }
            else
            {
                bReturn = true;

                foreach (IPriceFields line in lLines)
                {
                    double lineMarginAmt;
                    // For customer prices the amount is checked as given; for dealer prices it is
                    // first added to each line's DealerMarkupAmt. Example: a dealer markup of 10
                    // and a margin of 5 is checked as 15.
                    if (bIsCustomerPrice)
                    {
                        lineMarginAmt = MarginAmt;
                    }
                    else
                    {
                        lineMarginAmt = line.DealerMarkupAmt + MarginAmt;
                    }

                    if (lineMarginAmt < MinAmt || lineMarginAmt > fMaxAmt)
                    {
                        bReturn = false;
                        break;
                    }
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Percent overload with no lines to combine.
        /// </summary>
        public static bool CheckMarginPctRange(Guid ClientID, Guid twoStepCompanyID, float MarginPct, out float fMinPct, out float fMaxPct, ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            return CheckMarginPctRange(ClientID, twoStepCompanyID, MarginPct, out fMinPct, out fMaxPct, oDA, null, false, false);
        }

        /// <summary>
        /// Follows the same rules as CheckMarginAmtRange for percentages, except that fMinPct and
        /// fMaxPct are reported multiplied by 100 while MarginPct is compared against the unscaled
        /// fractions. Example: a range of 0.05 to 0.40 is reported as 5 and 40.
        /// </summary>
        public static bool CheckMarginPctRange(Guid ClientID, Guid twoStepCompanyID, float MarginPct, out float fMinPct, out float fMaxPct, ZALDETIA.IDataAccess.IDataAccess oDA, List<IPriceFields> lLines,
            bool bIsCustomerPrice, bool bIsMarkup)
        {
            double MinPct;
            double MaxPct;
            oDA.GetMarginPctRange(ClientID, twoStepCompanyID, out MinPct, out MaxPct);
            fMinPct = (float)MinPct * 100f;
            fMaxPct = (float)MaxPct * 100f;

            bool bReturn = true;

            if (MarginPct == float.MinValue)
            {
                return true;
            }

            if (MinPct == double.MinValue || MaxPct == double.MaxValue)
            {
                fMinPct = 0f;
                fMaxPct = 0f;

                bReturn = true;
            }
            else if (MinPct == 0 && MaxPct == 0)
            {
                bReturn = true;
            }
            else if (lLines == null)
            {
                bReturn = (MarginPct >= MinPct && MarginPct <= MaxPct);
            }
            else
            {
                bReturn = true;

                foreach (IPriceFields line in lLines)
                {
                    double lineMarginPct;
                    if (bIsCustomerPrice)
                    {
                        lineMarginPct = MarginPct;
                    }
                    else if (bIsMarkup)
                    {
                        // Dealer and margin percentages compound. With markup, 0.10 and 0.20 give
                        // 0.10 + 0.20 + 0.02 = 0.32, the same as 1.1 * 1.2 - 1. Otherwise they
                        // give 0.10 + 0.20 - 0.02 = 0.28, the same as 1 - 0.9 * 0.8.
                        lineMarginPct = line.DealerMarkupPct + MarginPct + (line.DealerMarkupPct * MarginPct);
                    }
                    else
                    {
                        lineMarginPct = line.DealerMarkupPct + MarginPct - (line.DealerMarkupPct * MarginPct);
                    }

                    if (lineMarginPct < MinPct || lineMarginPct > MaxPct)
                    {
                        bReturn = false;
                        break;
                    }
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Validates every line with the same markup and stops at the first failure, returning that
        /// line's message; an empty list passes with an empty message.
        /// </summary>
        public static bool ValidateMargin(Guid ClientID, Guid twoStepCompanyID, ZALDETIA.IDataAccess.IDataAccess DA, List<IPriceFields> Lines, bool IsCustomerPrice,
            MarkupTypes MarkupType, double MarkupPct, double MarkupAmt, out string Message, MarkupTypes markupTypeFromDealerPoint)
        {
            Message = string.Empty;
            foreach (IPriceFields Line in Lines)
            {
                if (!ValidateMargin(ClientID, twoStepCompanyID, DA, Line, IsCustomerPrice, MarkupType, MarkupPct, MarkupAmt, out Message, markupTypeFromDealerPoint))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Checks that applying MarkupPct and MarkupAmt to a line's original price keeps the result
        /// inside the client's percent and amount margin ranges. When it does not, it builds a
        /// message describing the allowed range. A NaN markup means the line's own value is used. A
        /// 0 to 0 range switches that test off, and with both tests off the line always passes.
        /// </summary>
        public static bool ValidateMargin(Guid ClientID, Guid twoStepCompanyID, ZALDETIA.IDataAccess.IDataAccess DA, IPriceFields Line, bool IsCustomerPrice,
            MarkupTypes MarkupType, double MarkupPct, double MarkupAmt, out string Message, MarkupTypes markupTypeFromDealerPoint)
        {
            // MarkupPct is rounded to four places, so 0.123456 is judged as 0.1235.
            MarkupPct = Math.Round(MarkupPct, 4);
            Message = string.Empty;
            string sMarkupType = MarkupType.ToString().ToLower();

            bool TestPct = true;
            bool TestAmt = true;

            double MarginMinPct = 0.0;
            double MarginMaxPct = 0.0;
            DA.GetMarginPctRange(ClientID, twoStepCompanyID, out MarginMinPct, out MarginMaxPct);
            // The range fractions become percents rounded to two places, so 0.1234 becomes 12.34;
            // the 0 and 0 check below therefore also catches ranges that round to zero.
            MarginMinPct = Math.Round(MarginMinPct * 100, 2);
            MarginMaxPct = Math.Round(MarginMaxPct * 100, 2);

            if ((MarginMinPct == 0 && MarginMaxPct == 0))
            {
                TestPct = false;
            }

            double MarginMinAmt = 0.0;
            double MarginMaxAmt = 0.0;
            DA.GetMarginAmtRange(ClientID, twoStepCompanyID, out MarginMinAmt, out MarginMaxAmt);
            MarginMinAmt = Math.Round(MarginMinAmt, 2);
            MarginMaxAmt = Math.Round(MarginMaxAmt, 2);

            if (MarginMinAmt == 0 && MarginMaxAmt == 0)
            {
                TestAmt = false;
            }

            if (TestPct || TestAmt)
            {
                // The original price is recovered from the line's current price and markup, so the
                // new markup is judged against the unmarked base rather than an already marked-up
                // price.
                double OriginalPrice = GetOriginalPrice(Line, IsCustomerPrice, MarkupType);

                bool bIsInvalid = false;

                double newUnitPrice = 0.0;
                double MarkupPercentageToActual = 1.0;
                double MarkupAmountToActual = 0.0;

                // Percent
                if (MarkupType == MarkupTypes.Markup)
                {
                    // When markupTypeFromDealerPoint is the opposite type, the supplied values are
                    // taken in that other sense and their sign is flipped. Line values, used for
                    // NaN, are taken in the quote's own sense.
                    if (Double.IsNaN(MarkupAmt))
                        MarkupAmountToActual = Line.MarkupAmt;
                    else if (markupTypeFromDealerPoint == CommonLibrary.Quotation.MarkupTypes.Discount)
                        MarkupAmountToActual = -1.0 * MarkupAmt;
                    else
                        MarkupAmountToActual = MarkupAmt;

                    if (Double.IsNaN(MarkupPct))
                        MarkupPercentageToActual = 1.0 + Line.MarkupPct;
                    else if (markupTypeFromDealerPoint == CommonLibrary.Quotation.MarkupTypes.Discount)
                        MarkupPercentageToActual = 1.0 - MarkupPct;
                    else
                        MarkupPercentageToActual = 1.0 + MarkupPct;
                }
                else if (MarkupType == MarkupTypes.Discount)
                {
                    if (Double.IsNaN(MarkupAmt))
                        MarkupAmountToActual = -1.0 * Line.MarkupAmt;
                    else if (markupTypeFromDealerPoint == CommonLibrary.Quotation.MarkupTypes.Markup)
                        MarkupAmountToActual = MarkupAmt;
                    else
                        MarkupAmountToActual = -1.0 * MarkupAmt;

                    if (Double.IsNaN(MarkupPct))
                        MarkupPercentageToActual = 1.0 - Line.MarkupPct;
                    else if (markupTypeFromDealerPoint == CommonLibrary.Quotation.MarkupTypes.Markup)
                        MarkupPercentageToActual = 1.0 + MarkupPct;
                    else
                        MarkupPercentageToActual = 1.0 - MarkupPct;
                }
                // Calculate it all together
                newUnitPrice = (OriginalPrice * (MarkupPercentageToActual)) + MarkupAmountToActual;

                // Example for a markup: an original price of 100 with MarkupPct 0.2 and MarkupAmt
                // 5 gives 100 * 1.2 + 5 = 125 and an amount margin of 25. For a discount of 0.2
                // and 5, the price is 75 and the margin is again 25.
                double amountMargin = 0.0;
                if (MarkupType == MarkupTypes.Markup)
                {
                    amountMargin = (newUnitPrice - OriginalPrice);
                }
                else
                {
                    amountMargin = (OriginalPrice - newUnitPrice);
                }
                amountMargin = Math.Round(amountMargin, 2);

                if (TestPct == true)
                {
                    // MarkupMarginMax holds the lowest allowed price and MarkupMarginMin the
                    // highest. Example: for a markup with a 10 to 50 percent range on an original
                    // price of 100, prices from 110 to 150 pass; for a discount, the same range
                    // allows 50 to 90.
                    double MarkupMarginMin;
                    double MarkupMarginMax = OriginalPrice;

                    if (MarkupType == MarkupTypes.Markup)
                    {
                        MarkupMarginMin = OriginalPrice * (1 + (MarginMaxPct / 100));
                        MarkupMarginMax = OriginalPrice * (1 + (MarginMinPct / 100));
                    }
                    else
                    {
                        MarkupMarginMin = OriginalPrice * (1 - (MarginMinPct / 100));
                        MarkupMarginMax = OriginalPrice * (1 - (MarginMaxPct / 100));
                    }

                    // The upper bound is skipped when a minimum percent is set but the maximum is
                    // 0, which leaves only a floor: a markup range of 10 to 0 on a price of 100
                    // rejects prices below 110 and nothing above.
                    if (newUnitPrice < MarkupMarginMax || ((MarginMinPct == 0 || MarginMaxPct != 0) && newUnitPrice > MarkupMarginMin))
                    {
                        bIsInvalid = true;
                    }
                }

                if (!bIsInvalid && TestAmt == true)
                {
                    // The amount test follows the same pattern, so a minimum with a 0 maximum is a
                    // floor only. It runs only when the percent test passed.
                    if (amountMargin < MarginMinAmt || ((MarginMinAmt == 0 || MarginMaxAmt != 0) && amountMargin > MarginMaxAmt))
                    {
                        bIsInvalid = true;
                    }
                }

                if (bIsInvalid)
                {
                    // Percents are divided by 100 before the "P" format, which multiplies them
                    // back, so 10 prints as a ten percent value; amounts use the current culture's
                    // "C" currency format.
                    string sValuesLabel = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedPercentageAndAmountAreInvalid, sMarkupType);

                    // The template depends on which maximums are 0: with both set, all four limits
                    // are shown; with one set, its range is shown, plus the other minimum when
                    // that minimum is not 0.
                    if (MarginMaxAmt == 0 && MarginMaxPct == 0)
                    {
                        Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeGreaterThanTwoAmounts,
                            sValuesLabel,
                            (MarginMinPct / 100).ToString("P"),
                            MarginMinAmt.ToString("C"));
                    }
                    else if (MarginMaxAmt != 0 && MarginMaxPct != 0)
                    {
                        Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeBetweenValues, sValuesLabel, (MarginMinPct / 100).ToString("P"), (MarginMaxPct / 100).ToString("P"),
                            MarginMinAmt.ToString("C"), MarginMaxAmt.ToString("C"));
                    }
                    else if (MarginMaxPct == 0 && MarginMaxAmt != 0)
                    {
                        if (MarginMinPct == 0)
                        {
                            Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeBetweenTwoValues, sValuesLabel,
                                MarginMinAmt.ToString("C"), MarginMaxAmt.ToString("C"));
                        }
                        else
                        {
                            Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeBetweenTwoValuesAndGreater, sValuesLabel,
                                MarginMinAmt.ToString("C"), MarginMaxAmt.ToString("C"), (MarginMinPct / 100).ToString("P"));
                        }
                    }
                    else if (MarginMaxPct != 0 && MarginMaxAmt == 0)
                    {
                        if (MarginMinAmt == 0)
                        {
                            Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeBetweenTwoValues, sValuesLabel,
                                (MarginMinPct / 100).ToString("P"), (MarginMaxPct / 100).ToString("P"));
                        }
                        else
                        {
                            Message = string.Format(ApplicationObjectResources.Strings.PricingTheCombinedResultMustBeBetweenTwoValuesAndGreater, sValuesLabel,
                                (MarginMinPct / 100).ToString("P"), (MarginMaxPct / 100).ToString("P"), MarginMinAmt.ToString("C"));
                        }
                    }

                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Reverses the markup on a line's customer or dealer price to find the price before
        /// markup, rounded to two places. For a markup the price was original * (1 + pct) + amount;
        /// for a discount it was original * (1 - pct) - amount. Example: a customer price of 115
        /// with pct 0.10 and amount 5 gives (115 - 5) / 1.1 = 100.
        /// </summary>
        private static double GetOriginalPrice(IPriceFields Line, bool IsCustomer, MarkupTypes MarkupType)
        {
            double dOriginalPrice = 0.0;
            double dPrice = 0.0;
            double dMarkupPct = 0.0;
            double dMarkupAmt = 0.0;

            if (IsCustomer)
            {
                dPrice = Line.CustomerPrice;
                dMarkupPct = Line.MarkupPct;
                dMarkupAmt = Line.MarkupAmt;
            }
            else
            {
                dPrice = Line.DealerPrice;
                dMarkupPct = Line.DealerMarkupPct;
                dMarkupAmt = Line.DealerMarkupAmt;
            }

            if (MarkupType == MarkupTypes.Markup)
            {
                dOriginalPrice = (dPrice - dMarkupAmt) / (1.00 + dMarkupPct);
            }
            else
            {
                dOriginalPrice = (dPrice + dMarkupAmt) / (1.00 - dMarkupPct);
            }

            return Math.Round(dOriginalPrice, 2);
        }

        /// <summary>
        /// Refreshes a contact's pricing profile from storage unless the profile is marked
        /// overridden. The reloaded profile is dropped if it is not active today, and a remaining
        /// one fills the contact's general pricing fields. A contact without a profile is left as
        /// is.
        /// </summary>
        public static void UpdateContactPricingProfile(ClientsStruct contact, ZALDETIA.IDataAccess.IDataAccess dataAccess)
        {
            if (contact.PricingProfile != null && contact.PricingProfile.Overridden == false)
            {
                contact.PricingProfile = dataAccess.GetPricingProfile(contact.PricingProfile.ProfileID);
                if (contact.PricingProfile != null && !contact.PricingProfile.IsActiveToday())
                    contact.PricingProfile = null;
                if (contact.PricingProfile != null)
                    contact.FillGeneralPricingFromProfile();
            }
        }

        /// <summary>
        /// Overload that reads the markup type and quote type from the quote.
        /// </summary>
        public static bool UseMarkupPricing(clsQuotation quote, clsApplicationObject appObject)
        {
            return PricingShared.UseMarkupPricing(quote.MarkupType, quote.QuoteType, appObject);
        }

        /// <summary>
        /// &amp;&amp; binds before ||, so the result is true for Markup quotes. Otherwise it is
        /// true only when the quote is one-step or the user has the TwoStepUser or TwoStep right,
        /// and also the quote is not a Discount type or discount type is not allowed for two-step
        /// quotes. Example: a one-step Discount quote uses markup pricing only when
        /// AllowDiscountTypeForTwoStepQuotes is false.
        /// </summary>
        public static bool UseMarkupPricing(MarkupTypes quoteMarkupType, CommonLibrary.Quotation.QuoteTypes quoteType, clsApplicationObject appObject)
        {
            return (quoteMarkupType == MarkupTypes.Markup
                    || (quoteType == CommonLibrary.Quotation.QuoteTypes.OneStep || appObject.User.ValidateSecurity("TwoStepUser")
                            || appObject.User.ValidateSecurity("TwoStep"))
                  && (quoteMarkupType != MarkupTypes.Discount
                        || !Pricing.AllowDiscountTypeForTwoStepQuotes));

        }
    }



}
