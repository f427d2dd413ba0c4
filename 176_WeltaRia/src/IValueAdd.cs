/*
 * Declares a value-add contract: a parent line item serial, a global-mode open on a quotation that
 * returns Guid-keyed objects, and extraction of line items.
 */
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public interface IValueAdd
    {
        string ParentLineItemSerial { get; set; }

        Dictionary<Guid, object> OpenValueAddConfiguratorInGlobalMode(clsQuotation quote);

        List<clsLineItem> GetValueAddLineItemsFromGlobalMode(clsLineItemMaster lineItemMasterToAddTo, object listOfCatalogItems);
    }
}
