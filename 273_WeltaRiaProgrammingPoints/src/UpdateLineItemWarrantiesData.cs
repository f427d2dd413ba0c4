using System;
using System.Linq;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Carries a line item warranty update to the hook and back; the hook reports a new date
    /// through SetWarrantyDate and a needed save through SetDirty.
    /// </summary>
    public class UpdateLineItemWarrantiesData : BaseLineItemProgrammingPointParams
    {
        // Convenience constructor for setting warranties from application object and quote only (no LineItem or LineItemMaster)
        public UpdateLineItemWarrantiesData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool setStatuses)
            : this(null, appObject, quote, null, WarrantyUpdateContext.Standard, setStatuses)
        {
        }

        // Convenience constructor for setting warranties from line item spec'd by user (ie. commissioning process)
        public UpdateLineItemWarrantiesData(ZALDETIA.CommonLibrary.Quotation.clsLineItem li, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
            : this(li, appObject, quote, lim, WarrantyUpdateContext.Standard, false)
        {
        }

        // Base constructor
        public UpdateLineItemWarrantiesData(
            ZALDETIA.CommonLibrary.Quotation.clsLineItem li, 
            ZALDETIA.ApplicationObject.clsApplicationObject appObject, 
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, 
            WarrantyUpdateContext context,
            bool setStatuses
        )
            : base(appObject, quote, lim, li)
        {
            // Both convenience constructors pass Standard here, so only callers of this
            // constructor can report another context.
            Context = context;
            // The line item constructor always passes false, so only the quote-level and base
            // constructors can ask for statuses to be stored.
            SetStatuses = setStatuses;
        }

        /// <summary>
        /// Where the programming point was invoked from
        /// </summary>
        public WarrantyUpdateContext Context { get; set; }

        /// <summary>
        /// Whether to store new statuses on the line item masters if their warranties have changed
        /// </summary>
        public bool SetStatuses { get; set; }

        /// <summary>
        /// Whether or not the line item master needs to be saved (eg. if it's warranty date or displayed warranty date has changed)
        /// </summary>
        public bool UpdatesMade { get; private set; }

        /// <summary>
        /// Updated warranty date
        /// </summary>
        public DateTime WarrantyDate { get; private set; }

        /// <summary>
        /// Whether or not the updated warranty date has been set
        /// </summary>
        public bool WarrantyDateSet { get; private set; }

        // Methods
        public void SetWarrantyDate(DateTime warrantyDate)
        {
            // WarrantyDate defaults to DateTime.MinValue, so readers must check WarrantyDateSet
            // rather than the date to know whether a date was given.
            WarrantyDate = warrantyDate;
            // Once set, the flag is never cleared by this class; calling again only replaces the
            // date.
            WarrantyDateSet = true;
        }

        /// <summary>
        /// One-way: UpdatesMade can be raised here but has no way back to false.
        /// </summary>
        public void SetDirty()
        {
            UpdatesMade = true;
        }
    }
}
