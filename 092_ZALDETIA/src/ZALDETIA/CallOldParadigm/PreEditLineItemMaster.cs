namespace ZALDETIA.CallOldParadigm
{
    using System.Collections.Generic;
    using System.Linq;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;

    /// <summary>
    /// Wrapper class to manage all data associated with a quote line item when passed into the configurator in
    /// either edit, copy, and similar modes. This object handles service line items, selective removal of
    /// overridden prices at different levels of the configurator workflow.
    /// </summary>
    public class PreEditLineItemMaster
    {
        public clsLineItemMaster OriginalLIM;

        /// <summary>
        /// Stored clone of the original line item master (in case pricing changes). This is only
        /// initialized (and saved) if overridden pricing is being removed from the configurator flow.
        /// </summary>
        public clsLineItemMaster ClonedOriginalLIM;
        public bool OverriddenDealerPricesRemoved;
        public bool OverriddenCustomerPricesRemoved;
        public List<clsLineItem> ServiceLines;    // Usually only one, but use a list out of paranoia.

        /// <summary>
        /// Runs when a line enters the configurator. It strips overridden prices and service lines
        /// from the line itself, so the caller's object is changed in place.
        /// </summary>
        public PreEditLineItemMaster(clsLineItemMaster line, bool keepOverrideDealerPrices, bool keepOverrideCustomerPricing)
        {
            this.OriginalLIM = line;

            // If we must remove overrides, then clone the line item to allow later restoration.
            if (!keepOverrideDealerPrices || !keepOverrideCustomerPricing)
            {
                // The clone is taken only when an override exists and at least one kind is being
                // removed. Otherwise ClonedOriginalLIM stays null and both "removed" flags stay
                // false, so the restore calls never read it.
                if (line.HasOverRiddenPrice(false))
                {
                    // The clone must be taken before either removal runs, because it is the only
                    // copy of the overridden prices used later for restoration.
                    this.ClonedOriginalLIM = line.SmartClone(line.Number);
                    if (!keepOverrideDealerPrices)
                    {
                        line.RemoveOverriddenDealerPricing();
                        this.OverriddenDealerPricesRemoved = true;
                    }

                    if (!keepOverrideCustomerPricing)
                    {
                        line.RemoveOverriddenCustomerPricing();
                        this.OverriddenCustomerPricesRemoved = true;
                    }
                }
            }

            // Remove any service lines from the line item, and store for re-use when done.
            this.ServiceLines = line.RemoveServiceLines();
        }

        /// <summary>
        /// Accept first puts the original line back exactly as it was, then copies the service
        /// lines onto the newly configured line.
        /// </summary>
        public void RestoreOnAcceptEdit(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster updatedLine)
        {
            // This restores the stored service line objects onto OriginalLIM. The updated line
            // therefore gets clones below rather than the same instances, so the two lines never
            // share service line objects.
            RestoreOnCancelEdit();

            // Now that overrides are restored to the original line item,
            // add the service lines to the updated line item.
            if (this.ServiceLines.Count > 0)
            {
                List<ZALDETIA.CommonLibrary.Quotation.clsLineItem> servicesToAdd = new List<Quotation.clsLineItem>();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem service in this.ServiceLines)
                {
                    servicesToAdd.Add(service.SmartClone(false, false));
                }

                updatedLine.RestoreServiceLines(servicesToAdd);
            }
        }

        /// <summary>
        /// Puts the original line item back to its state before the edit: service lines first, then
        /// any removed dealer or customer overrides taken from the clone.
        /// </summary>
        public void RestoreOnCancelEdit()
        {
            // First handle the overrides, which may require an LineItem operation to complete
            // restoration.
            this.OriginalLIM.RestoreServiceLines(this.ServiceLines);

            // The flags are set only when the clone was made, so ClonedOriginalLIM is non-null
            // whenever either restore runs.
            if (this.OverriddenDealerPricesRemoved)
            {
                this.OriginalLIM.RestoreOverriddenDealerPricing(this.ClonedOriginalLIM);
            }

            if (this.OverriddenCustomerPricesRemoved)
            {
                this.OriginalLIM.RestoreOverriddenCustomerPricing(this.ClonedOriginalLIM);
            }
        }
    }
}
