// SpecialOrderShared (used by 009 Form1, CopyLIToQuoteShared, FormTouchQuoteAssessments; 154 EditItemShared): what a
// copy of special-order lines does with their approval and BOM.
// Here and not in 009: 154 (which 009 uses) names it too.
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace WeltaRia.SpecialOrder
{
    public static class SpecialOrderShared
    {
        // The copy loses the approval unless the user may keep it.
        public static bool RemoveSpecialOrderApprovalOnCopy(clsQuotation quote, clsApplicationObject appObject)
        {
            return SpecialOrderHelper.HasApprovedSpecialOrderLine(quote, appObject) && !SpecialOrderHelper.UserHasOptionToKeepSpecialOrderApproval(appObject);
        }

        public static bool RemoveSpecialOrderApprovalOnCopy(clsLineItemMaster lim, clsApplicationObject appObject)
        {
            return SpecialOrderHelper.HasApprovedSpecialOrderLine(lim, appObject) && !SpecialOrderHelper.UserHasOptionToKeepSpecialOrderApproval(appObject);
        }

        // AppConfig.ResetSpecialOrderBOMOnCopy decides; with PromptWithSecurity only users with the right keep the BOM.
        public static bool ResetSpecialOrderBOMOnCopy(bool hasSpecialOrderLines, clsApplicationObject appObject)
        {
            if (!hasSpecialOrderLines)
            {
                return false;
            }

            switch (appObject.AppConfig.ResetSpecialOrderBOMOnCopy)
            {
                case SpecialOrderBOMResetType.Keep:
                    return false;
                case SpecialOrderBOMResetType.PromptWithSecurity:
                    return !(appObject.User.Manufacturer || appObject.User.ValidateSecurity("CanKeepSpecialOrderBOMOnCopy"));
                default:
                    return true;
            }
        }
    }
}
