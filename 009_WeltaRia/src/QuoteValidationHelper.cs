/*
 * Checks every dealer vendor on a quote against the application's vendor process list. The check
 * stops at the first vendor that is missing or not valid, and when asked it shows one message box
 * for that vendor.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointResources;

namespace WeltaRia
{
    public static class QuoteValidationHelper
    {
        /// <summary>
        /// Checks whether the given quote has valid vendors associated with it. 
        /// </summary>
        /// <param name="appObject">Application Object</param>
        /// <param name="quote">quote to validate</param>
        /// <param name="showErrorMessage">whether to show a message for the first invalid vendor</param>
        /// <returns>bool</returns>
        public static bool QuoteHasValidVendors(clsApplicationObject appObject, clsQuotation quote, bool showErrorMessage)
        {
            var validQuote = true;
            foreach (DealerVendorQuote vendor in quote.DealerVendors.GetVendorList())
            {
                var dvp = ((DealerVendorProcessList)appObject.VendorProcessList).GetVendor(vendor.VendorID);
                if (dvp == null || !dvp.IsValid)
                {
                    validQuote = false;
                    // Without a message the loop stops here, and the result is the same false.
                    if (!showErrorMessage)
                        break;

                    string vendorName;
                    // A vendor missing from the process list has no name, so its ID is shown
                    // instead, such as "ID = 42".
                    if (dvp == null)
                        vendorName = "ID = " + vendor.VendorID.ToString();
                    else
                        vendorName = dvp.Name;

                    // The null test comes first because missing vendors also reach this line. A
                    // vendor that is still updating gets its own message, apart from one set up
                    // wrongly.
                    if (dvp != null && dvp.Updating)
                        ZALDETIABox.Show(
                            string.Format( Strings.QuoteHasValidVendors_VendorCurrentlyUpdating_Error, vendorName),
                            Strings.VendorUpdateInProgress
                        );
                    else
                        ZALDETIABox.Show(
                            string.Format( Strings.QuoteHasValidVendors_VendorSetUpIncorrectly_Error, vendorName),
                            Strings.Error, System.Windows.Forms.MessageBoxButtons.OK, System.Drawing.SystemIcons.Error
                        );
                    break;
                }
            }
            // A quote with no vendors returns true.
            return validQuote;
        }
    }
}
