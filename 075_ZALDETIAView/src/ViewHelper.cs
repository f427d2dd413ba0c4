// ViewHelper, used by 199's special part search, which builds its SQL with it.
namespace ZALDETIA.View
{
    public static class ViewHelper
    {
        /// <summary>
        /// A SQL expression giving the numbers of the purchase orders that buy a part sequence (comma separated; NULL when
        /// none), for the part sequence ID in the given column of the enclosing query.
        /// </summary>
        public static string GetPONumbersBasedOnSpecialOrderPartsForPartSequenceSubquery(string partSequenceIDColumn)
        {
            return "STUFF((SELECT ', ' + CAST(PO.PurchaseOrderNumber AS VARCHAR(20)) FROM dbo.PurchasedParts PP " +
                "INNER JOIN dbo.PurchasedPartsGroups PPG ON PPG.PurchasedPartsGroupsID = PP.PurchasedPartsGroupsID " +
                "INNER JOIN dbo.PurchaseOrders PO ON PO.PurchaseOrderID = PPG.PurchaseOrderID " +
                "WHERE PP.PartSequenceID = " + partSequenceIDColumn + " ORDER BY PO.PurchaseOrderNumber FOR XML PATH('')), 1, 2, '') ";
        }
    }
}
