/*
 * Computes tax for quotations, returning every result through ref parameters. calcTaxable totals
 * the taxable line-item prices of a quote after its payment discount. CalculateTaxAmount turns a
 * taxable amount into a tax amount and an effective rate for a tax code, dated by the contract
 * date. For a group code it adds up the schedule amounts of each child code; otherwise it uses the
 * code's own schedule. TaxScheduleAmount reads the schedule rows in force on that date and applies
 * either a flat rate or tiered bands.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    public static class PricingHelperFunctions
    {

        /// <summary>
        /// On return, txtTaxRate holds the tax amount itself, dTaxRate the effective rate as a
        /// fraction, and txtTaxRatePercent that rate times 100; for example, 15 of tax on 200 gives
        /// 15, 0.075 and 7.5.
        /// </summary>
        public static void CalculateTaxAmount(ref double txtTaxRatePercent, ref double txtTaxRate, ref double dTaxRate, double dTaxableAmount, TaxCodeBilling oTaxCode, clsApplicationObject AppObject, System.DateTime dtContractDate)
        {
            double TaxAmount = 0;
            dTaxRate = 0;
            // added this condition if the contract date has a value then use it for tax calculation
            // instead always using today's date by default
            DateTime dtTaxDate = DateTime.Today;
            // An unset DateTime equals MinValue, so a default contract date falls back to today.
            if (dtContractDate > DateTime.MinValue)
            {
                dtTaxDate = dtContractDate;
            }

            if (oTaxCode.GroupCode == true)
            {
                DataSet TaxCodeGroupData;
                //Doing a Group Code calcualtion
                TaxCodeGroupData = AppObject.DataAccess.GetTaxCodeGroup(oTaxCode.TaxCodeID);

                int nChildCodeID;
                TaxCodeBilling nChildTaxCode;
                // Rows with a null ChildCodeID are skipped; every other child code adds its own
                // schedule amount to the group total.
                foreach (DataRow dr in TaxCodeGroupData.Tables[0].Rows)
                {
                    if (dr["ChildCodeID"] != System.DBNull.Value)
                    {
                        // A failure while parsing or looking up one child is swallowed, so that
                        // child adds nothing and the remaining children are still summed.
                        try
                        {
                            nChildCodeID = int.Parse(dr["ChildCodeID"].ToString());
                            nChildTaxCode = AppObject.DataAccess.GetTaxCodeBilling(nChildCodeID);
                            double taxAmt = 0;
                            TaxScheduleAmount(ref taxAmt, nChildTaxCode, dTaxableAmount, AppObject, dtTaxDate);
                            TaxAmount += taxAmt;
                        }
                        catch { }

                    }

                }
            }
            else
            {
                double taxAmt = 0;
                TaxScheduleAmount(ref taxAmt, oTaxCode, dTaxableAmount, AppObject, dtTaxDate);
                TaxAmount += taxAmt;
            }

            // Avoids dividing by zero; a zero taxable amount reports a rate of 0 whatever the tax
            // amount is.
            if (dTaxableAmount != 0)
            {
                dTaxRate = (TaxAmount) / dTaxableAmount;
            }
            else
            {
                dTaxRate = 0;
            }


            double dTaxRate1 = dTaxRate * 100;

            txtTaxRatePercent = dTaxRate1;
            txtTaxRate = TaxAmount;
        }

        /// <summary>
        /// Overwrites TaxAmount rather than adding to it, so callers sum the results themselves.
        /// With no schedule table or no rows for the date, the result is 0.
        /// </summary>
        public static void TaxScheduleAmount(ref double TaxAmount, TaxCodeBilling tcb, double TaxableAmount, clsApplicationObject AppObject, System.DateTime dtTaxDate)
        {

            double MyTaxAmount = 0;
            DataSet TaxCodeScheduleData = AppObject.DataAccess.GetTaxCodeSchedule(tcb.TaxCodeID, dtTaxDate);
            // Type "F" is a flat rate: only the first schedule row is read, and its rate applies
            // to the whole taxable amount.
            if (tcb.Type.Trim() == "F" && TaxCodeScheduleData.Tables.Count > 0 && TaxCodeScheduleData.Tables[0].Rows.Count > 0)
            {
                //get the schedule values and calc the tax amount
                DataRow TaxCodeRow = TaxCodeScheduleData.Tables[0].Rows[0];
                if (TaxCodeRow != null && TaxCodeRow["Rate"] != System.DBNull.Value)
                {
                    double dTaxRate = double.Parse(TaxCodeRow["Rate"].ToString());
                    MyTaxAmount = TaxableAmount * dTaxRate;
                }
            }

            else if (TaxCodeScheduleData.Tables.Count > 0 && TaxCodeScheduleData.Tables[0].Rows.Count > 0)
            {
                // Tiered schedule: each row taxes only the part of the amount inside its StartDol
                // to EndDol band. For example, with bands 0–100 at 0.05 and 100–500 at 0.07, an
                // amount of 300 gives 100*0.05 + 200*0.07 = 19.
                foreach (DataRow TaxCodeRow in TaxCodeScheduleData.Tables[0].Rows)
                {
                    if (TaxCodeRow["Rate"] != System.DBNull.Value)
                    {
                        double dTaxRate = double.Parse(TaxCodeRow["Rate"].ToString());
                        double StartDol = double.Parse(TaxCodeRow["StartDol"].ToString());
                        double EndDol = double.Parse(TaxCodeRow["EndDol"].ToString());
                        double TaxableByThisRate = 0;

                        //if taxable amount is lower than StartDol then there is no tax amount
                        if (TaxableAmount > StartDol)
                        {
                            // if taxable amount is higher than EndDol then taxable amount is adjusted down
                            if (TaxableAmount > EndDol)
                            {
                                // An amount above the band's end taxes the full band width here;
                                // the excess falls into higher bands.
                                TaxableByThisRate = EndDol - StartDol;
                            }
                            else
                            {
                                TaxableByThisRate = TaxableAmount - StartDol;
                            }
                            MyTaxAmount += TaxableByThisRate * dTaxRate;
                        }
                    }
                }

            }

            TaxAmount = MyTaxAmount;

        }

        /// <summary>
        /// Same as the overload below with bMustTax false, so each item's CustomerIsTaxable flag
        /// decides.
        /// </summary>
        public static void calcTaxable(ref double Taxable, clsQuotation oQuote)
        {
            calcTaxable(ref Taxable, false, oQuote);
        }

        /// <summary>
        /// Sums the extended prices of all non-NonItem line items. bMustTax forces every item into
        /// the taxable total. OneStep quotes use TwoStepExtendedPrice and all other quote types use
        /// CustomerExtendedPrice.
        /// </summary>
        public static void calcTaxable(ref double Taxable, bool bMustTax, clsQuotation oQuote)
        {

            double taxable = 0, nontaxable = 0;
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                foreach (clsLineItem oLI in oLIM)
                {
                    if (oLI.ConfiguratorType != ConfiguratorTypes.NonItem)
                    {
                        if (oLI.CustomerIsTaxable || bMustTax)
                        {
                            taxable += oQuote.QuoteType == QuoteTypes.OneStep ? oLI.TwoStepExtendedPrice : oLI.CustomerExtendedPrice;
                        }
                        else
                        {
                            nontaxable += oQuote.QuoteType == QuoteTypes.OneStep ? oLI.TwoStepExtendedPrice : oLI.CustomerExtendedPrice;
                        }
                        //call optional item logic here
                        foreach (clsLineItem opItemLi in oLI.LineItems)
                        {
                            // Only nested OptionalItem children are counted, scaled by the
                            // parent's quantity; an option priced 10 under a parent of quantity 3
                            // adds 30.
                            if (opItemLi.ConfiguratorType == ConfiguratorTypes.OptionalItem)
                            {
                                if (opItemLi.CustomerIsTaxable || bMustTax)
                                {
                                    //Optional Are are not included on the TwoStepExtendedPrice so we need to add item qty to it.
                                    taxable += (oQuote.QuoteType == QuoteTypes.OneStep ? opItemLi.TwoStepExtendedPrice : opItemLi.CustomerExtendedPrice) * oLI.Quantity;
                                }
                                else
                                {
                                    //Optional Are are not included on the TwoStepExtendedPrice so we need to add item qty to it.
                                    nontaxable += (oQuote.QuoteType == QuoteTypes.OneStep ? opItemLi.TwoStepExtendedPrice : opItemLi.CustomerExtendedPrice) * oLI.Quantity;
                                }
                            }
                        }
                    }
                }
            }
            // PaymentDiscountPercent is a whole-number percent: 2 scales by 0.98, so a taxable
            // total of 1000 becomes 980.
            nontaxable = nontaxable * (1 - (oQuote.PaymentDiscountPercent * .01));
            taxable = taxable * (1 - (oQuote.PaymentDiscountPercent * .01));
            Taxable = taxable;
        }

    }
}
