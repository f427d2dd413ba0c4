/*
 * Opens the WPF update-PK window modally from WinForms callers and turns its outcome into a
 * WinForms DialogResult. Each shorter RunUpdatePK overload fills in fixed defaults for the
 * arguments it lacks and forwards to the next longer one. Every call therefore ends in the
 * 24-parameter overload, which alone builds the UpdatePKWPF window, attaches it to a WinForms
 * owner, shows it and maps the result. The fatal-error flag is read from the window after it
 * closes and handed back through the out parameter.
 */
using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using System.Globalization;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Holds only static entry points and no fields, so nothing is kept between calls and each call
    /// creates its own window instance.
    /// </summary>
    public class UpdatePKStatic
    {

        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool useLatestPK, bool useUpdatePKConfiguratorFunction, System.Windows.Forms.Control parentControl)
        {
            // Passes the invariant culture's LCID as alternateCultureID and leaves every other
            // default to the next overload.
            return RunUpdatePK(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, useLatestPK, useUpdatePKConfiguratorFunction, CultureInfo.InvariantCulture.LCID, parentControl);
        }


        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool useLatestPK, bool useUpdatePKConfiguratorFunction, int alternateCultureID, System.Windows.Forms.Control parentControl)
        {
            // Receives the fatal-error flag from the longer overload, but this overload returns
            // only the DialogResult, so its callers never see the flag.
            Boolean hasFatalErrors;
            // Reads screensRequired from the quote's "ScreensRequired" header flag, which
            // dereferences quote, so a null quote throws here. It also fixes location to
            // Configurator and reason to DealerPricingLogicHasChanged, and passes false for
            // useCurrentPKVersion, changeLIIDs, calculateCosting, allowTestPK, showAcceptAndReturn
            // and checkProgrammingPoint.
            return RunUpdatePK(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, quote.GetSpecialHeaderDataBool("ScreensRequired"), useLatestPK, false, false, useUpdatePKConfiguratorFunction, false, false, alternateCultureID, UpdateLocations.Configurator, LineItemsOutOfDateReason.DealerPricingLogicHasChanged, parentControl, false, out hasFatalErrors, false);
        }


        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        /// <returns>Returns the same return value as the standard MessageBox</returns>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK, bool useCurrentPKVersion, bool changeLIIDs, bool useUpdatePKConfiguratorFunction, bool calculateCosting, bool allowTestPK, int alternateCultureID, UpdateLocations location, LineItemsOutOfDateReason reason, System.Windows.Forms.Control parentControl, bool showAcceptAndReturn, out Boolean hasFatalErrors, bool checkProgrammingPoint)
        {
            // Adds forCopy = false and passes every other argument through unchanged.
            return RunUpdatePK(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, screensRequired, useLatestPK, useCurrentPKVersion, changeLIIDs, useUpdatePKConfiguratorFunction, calculateCosting, allowTestPK, alternateCultureID, location, reason, parentControl, showAcceptAndReturn, out hasFatalErrors, checkProgrammingPoint, false);
        }

        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        /// <returns>Returns the same return value as the standard MessageBox</returns>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK, bool useCurrentPKVersion, bool changeLIIDs, bool useUpdatePKConfiguratorFunction, bool calculateCosting, bool allowTestPK, int alternateCultureID, UpdateLocations location, LineItemsOutOfDateReason reason, System.Windows.Forms.Control parentControl, bool showAcceptAndReturn, out Boolean hasFatalErrors, bool checkProgrammingPoint, bool forCopy)
        {
            // Adds readOnlyQuote = false and passes the rest through unchanged.
            return RunUpdatePK(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, screensRequired, useLatestPK, useCurrentPKVersion, changeLIIDs, useUpdatePKConfiguratorFunction, calculateCosting, allowTestPK, alternateCultureID, location, reason, parentControl, showAcceptAndReturn, out hasFatalErrors, checkProgrammingPoint, forCopy, false);
        }

        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        /// <returns>Returns the same return value as the standard MessageBox</returns>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK, bool useCurrentPKVersion, bool changeLIIDs, bool useUpdatePKConfiguratorFunction, bool calculateCosting, bool allowTestPK, int alternateCultureID, UpdateLocations location, LineItemsOutOfDateReason reason, System.Windows.Forms.Control parentControl, bool showAcceptAndReturn, out Boolean hasFatalErrors, bool checkProgrammingPoint, bool forCopy, bool readOnlyQuote)
        {
            // Uses the thread's current culture LCID as the UI culture and passes no parent form,
            // so the owner window then depends only on parentControl in the final overload.
            return RunUpdatePK(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, screensRequired, useLatestPK, useCurrentPKVersion, changeLIIDs, useUpdatePKConfiguratorFunction, calculateCosting, allowTestPK, alternateCultureID, location, reason, parentControl, showAcceptAndReturn, out hasFatalErrors, checkProgrammingPoint, forCopy, readOnlyQuote, CultureInfo.CurrentCulture.LCID, null);
        }

        /// <summary>
        /// This function should be used by Programming points. It calls the wpf version of UpdatePK
        /// </summary>
        /// <returns>Returns the same return value as the standard MessageBox</returns>
        public static System.Windows.Forms.DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK, bool useCurrentPKVersion, bool changeLIIDs, bool useUpdatePKConfiguratorFunction, bool calculateCosting, bool allowTestPK, int alternateCultureID, UpdateLocations location, LineItemsOutOfDateReason reason, System.Windows.Forms.Control parentControl, bool showAcceptAndReturn, out Boolean hasFatalErrors, bool checkProgrammingPoint, bool forCopy, bool readOnlyQuote, int uiCultureID, System.Windows.Forms.Form parentForm)
        {
            // Starting value only; every branch below assigns it again before it is returned.
            System.Windows.Forms.DialogResult parentReturn = System.Windows.Forms.DialogResult.Cancel;
            // The window always receives CultureInfo.CurrentCulture as its formatting culture
            // whatever the arguments are. uiCultureID is resolved with CultureInfo.GetCultureInfo,
            // which throws CultureNotFoundException for an ID that names no culture.
            UpdatePKWPF updatePK = new UpdatePKWPF(quote, lineItemMasterIDs, appObject, programmingPoints, keepCustomDealerPricing, keepCustomCustomerPricing, screensRequired, useLatestPK, useCurrentPKVersion, changeLIIDs, useUpdatePKConfiguratorFunction, calculateCosting, allowTestPK, alternateCultureID, location, reason, CultureInfo.CurrentCulture, showAcceptAndReturn, checkProgrammingPoint, forCopy, readOnlyQuote, CultureInfo.GetCultureInfo(uiCultureID));
            // parentControl takes precedence: when it is set, the form that contains it (FindForm)
            // becomes the owner and parentForm is ignored; otherwise parentForm is used as given.
            if (parentControl == null)
                UIHelper.SetWPFWindowWithWinFormsParentWindow(updatePK, parentForm);
            else
                UIHelper.SetWPFWindowWithWinFormsParentWindow(updatePK, parentControl.FindForm());
            // Blocks until the window closes; ShowDialog returns a nullable bool that is true only
            // when the window set a positive dialog result.
            bool? returnValue = updatePK.ShowDialog();
            // Only an explicit true counts as success; both false and null (closed without a
            // result) map to Cancel.
            if (returnValue.HasValue && returnValue.Value)
            {
                // A successful close through the accept-and-return path is reported as No so
                // callers can tell it apart from a plain OK. For example, true with
                // AcceptAndReturn set gives No, and true without it gives OK.
                if (updatePK.AcceptAndReturn)
                    parentReturn = System.Windows.Forms.DialogResult.No;
                else
                    parentReturn = System.Windows.Forms.DialogResult.OK;
            }
            else
                parentReturn = System.Windows.Forms.DialogResult.Cancel;
            // Read after the window has closed, so it reflects the whole run, and copied out on
            // every outcome including Cancel.
            hasFatalErrors = updatePK.HasFatalErrors;
            updatePK = null;
            return parentReturn;
        }
    }
}
