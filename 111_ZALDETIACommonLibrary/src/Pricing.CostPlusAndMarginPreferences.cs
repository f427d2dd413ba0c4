using System;
using System.ComponentModel;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary.Preferences;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Pricing class contains price generation functionality related to quotes/orders.
    /// The functionality includes getting BOM for each catalog item in a quote, generating 
    /// price/cost for each Item etc.
    /// </summary>
    public abstract partial class Pricing
    {
        /// <summary>
        /// Gets the freight vinyl freight and adder from quote.
        /// </summary>
        /// <param name="quote">The quote.</param>
        /// <param name="freight">The freight.</param>
        /// <param name="vinylFreight">The vinyl freight.</param>
        /// <param name="adder">The adder.</param>
        public static void GetAndSetupCostPlusPricingMultipliers(clsQuotation quote, ref string freight, ref string vinylFreight, ref string adder)
        {
            // The adder and vinyl freight are read from the client extra fields 7 and 6. All three
            // values stay strings and are "0" when absent.
            freight = GetValueFromQuoteHeader(quote, "Freight");
            adder = GetValueFromQuoteHeader(quote, "ClientExtraField7");
            vinylFreight = GetValueFromQuoteHeader(quote, "ClientExtraField6");
        }

        /// <summary>
        /// Gets the value from quote header.
        /// </summary>
        /// <param name="quote">The quote.</param>
        /// <param name="field">The field.</param>
        /// <returns></returns>
        private static string GetValueFromQuoteHeader(clsQuotation quote, string field)
        {
            string returnValue = string.Empty;

            string xmlDoc = "";
            XmlDocument xml = new XmlDocument();
            // With a null resolver, LoadXml does not fetch external DTDs or entities.
            xml.XmlResolver = null;

            if (!string.IsNullOrEmpty(quote.QuoteHeader.QuoteHeaderXML))
            {
                xmlDoc = quote.QuoteHeader.QuoteHeaderXML;
                // Malformed header XML makes LoadXml throw an XmlException, which is not caught
                // here.
                xml.LoadXml(xmlDoc);

                XmlNode taxElements = xml.DocumentElement;

                if (taxElements != null && taxElements.ChildNodes.Count > 0)
                {
                    // The "//" prefix searches the whole document at any depth and reads only the
                    // first element with this name. The field must therefore be a valid XPath
                    // element name.
                    taxElements = taxElements.SelectSingleNode("//" + field);

                    if (taxElements != null && taxElements.Attributes["Value"] != null)
                        returnValue = taxElements.Attributes["Value"].Value;
                }
            }

            // Missing header XML, a missing element, a missing Value attribute or an empty value
            // all yield "0", so callers always receive a number string.
            if (string.IsNullOrEmpty(returnValue))
                returnValue = "0";

            return returnValue;
        }


        /// <summary>
        /// Sets the margin preferences.
        /// </summary>
        /// <param name="oQuote">The quote.</param>
        /// <param name="sc">The sc.</param>
        /// <param name="minAmt">The min amt.</param>
        /// <param name="maxAmt">The max amt.</param>
        /// <param name="minPct">The min PCT.</param>
        /// <param name="maxPct">The max PCT.</param>
        /// <param name="bPctMargin">if set to <c>true</c> [b PCT margin].</param>
        /// <param name="bAmtMargin">if set to <c>true</c> [b amt margin].</param>
        /// <param name="pl">The pl.</param>
        public static void SetMarginPreferences(clsQuotation oQuote, SetupCharge sc, float minAmt, float maxAmt, float minPct, float maxPct, bool bPctMargin, bool bAmtMargin, clsPreferencesList pl)
        {
            // Preferences stored on the quote take precedence whenever the quote has any. The
            // stored list is read only when it has none.
            if (oQuote.Preferences != null && oQuote.Preferences.Length > 0)
            {
                sc.MarkupPct = oQuote.MarginPctPreference;
                sc.MarkupAmt = oQuote.MarginAmtPreference;

                sc.Tax1 = oQuote.Tax1Preference;
                sc.Tax2 = oQuote.Tax2Preference;

                sc.FreightPct = oQuote.FreightPctPreference;
                sc.FreightCharge = oQuote.FreightAmtPreference;

                sc.LaborBucketAmt = oQuote.LaborAmtPreference;
                sc.LaborBucketPct = oQuote.LaborPctPreference;

                sc.LaborTaxable = oQuote.LaborTaxablePreference;
                sc.FreightTaxable = oQuote.FreightTaxablePreference;

                sc.TwoStepMarkupAmt = oQuote.TwoStepMarginAmtPreference;
                sc.TwoStepMarkupPct = oQuote.TwoStepMarginPctPreference;
            }
            else
            {
                // Preferences whose names match no case are ignored. If a name appears twice, the
                // later entry overwrites the earlier one.
                foreach (clsPreferences p in pl)
                {
                    switch (p.Name)
                    {
                        case "MarkupPct":
                            // Answers are parsed with the invariant culture, so a decimal point is
                            // expected whatever the user's locale. A non-numeric answer throws a
                            // FormatException.
                            sc.MarkupPct = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "MarkupAmt":
                            sc.MarkupAmt = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "Tax1":
                            sc.Tax1 = double.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "Tax2":
                            sc.Tax2 = double.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "FreightPct":
                            sc.FreightPct = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "FreightAmt":
                            sc.FreightCharge = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "LaborAmt":
                            sc.LaborBucketAmt = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "LaborPct":
                            sc.LaborBucketPct = float.Parse(p.AnswerValue, System.Globalization.CultureInfo.InvariantCulture);
                            break;
                        case "LaborTaxable":
                            // Convert.ToBoolean accepts "True" or "False" in any case, returns
                            // false for null and throws on other text.
                            sc.LaborTaxable = Convert.ToBoolean(p.AnswerValue);
                            break;
                        case "FrieghtTaxable":
                            sc.FreightTaxable = Convert.ToBoolean(p.AnswerValue);
                            break;
                    }
                }
            }
            // When amount margin is off, MarkupAmt is replaced by minAmt as is, with no scaling,
            // overriding whatever was loaded above.
            if (!bAmtMargin) sc.MarkupAmt = minAmt;
            // When percentage margin is off, MarkupPct is replaced by minPct scaled from a whole
            // percent to a fraction, so 15 becomes 0.15. This runs after both branches and so
            // overrides quote or stored values.
            if (!bPctMargin) sc.MarkupPct = minPct / 100;
        }

        /// <summary>
        /// Gets or sets the background worker event args.
        /// </summary>
        /// <value>The background worker event args.</value>
        public static DoWorkEventArgs BackgroundWorkerEventArgs { get; set; }

        /// <summary>
        /// Reads the Cancel flag on the background worker's DoWorkEventArgs. When it is set, an
        /// abort message is traced and the GetQuoteTotals trace section is unindented.
        /// </summary>
        private static bool AbortPricingTotals()
        {
            bool returnValue = false;
            // Without worker args, for example when the method is not running on a background
            // worker, cancellation is never seen.
            if (BackgroundWorkerEventArgs != null && BackgroundWorkerEventArgs.Cancel)
            {
                WritePriceTrace("Aborted...");
                WritePriceTrace("GetQuoteTotals", PriceTraceIndent.UnIndent);
                returnValue = true;
            }
            return returnValue;
        }
    }
}
