using System;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Stores certain part information from the DataRow returned from the QuoteStoredProcs.SearchForParts query
    /// </summary>
    public class PartSearchResult
    {
        /// <summary>
        /// The InventoryItem.ID for the part
        /// </summary>
        public int ID;
        /// <summary>
        /// The InventoryItem.PartNumber for the part
        /// </summary>
        public string PartNumber;
        /// <summary>
        /// The InventoryItem.Description for the part
        /// </summary>
        public string Description;
        /// <summary>
        /// The InventoryItem.AvailableDate for the part
        /// </summary>
        public DateTime AvailableDate;
        /// <summary>
        /// The InventoryItem.EndManufactureDate for the part
        /// </summary>
        public DateTime EndManufactureDate;
        /// <summary>
        /// The InventoryItem.ObsoleteDate for the part
        /// </summary>
        public DateTime ObsoleteDate;
        /// <summary>
        /// The InventoryItem.Brand for the part
        /// </summary>
        public string Brand;
        /// <summary>
        /// The InventoryItem.Catalog for the part
        /// </summary>
        public string Catalog;
        /// <summary>
        /// The InventoryItem.Product for the part
        /// </summary>
        public string Product;
        /// <summary>
        /// The InventoryItem.StyleShape for the part
        /// </summary>
        public string StyleShape;
        /// <summary>
        /// The number of the additional part database, or 0 if it's the master
        /// </summary>
        public int AdditionalDatabaseID;
        /// <summary>
        /// Indicates whether or not the part is in stock
        /// </summary>
        public bool Stock { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="intAdditionalDatabaseID">The number of the additional part database, or 0 if it's the master</param>
        public PartSearchResult(int intAdditionalDatabaseID)
        {
            // -1 marks a result whose ID has not been filled from a row yet; real InventoryItem
            // IDs are expected to differ from it.
            ID = -1;
            // String fields start empty rather than null so callers can compare or display them
            // without null checks.
            PartNumber = string.Empty;
            Description = string.Empty;
            Brand = string.Empty;
            Catalog = string.Empty;
            Product = string.Empty;
            StyleShape = string.Empty;
            // MinValue means "no available date"; AvailableDateStr relies on exactly this value to
            // return an empty string, so keep the two in step.
            AvailableDate = DateTime.MinValue;
            // MaxValue means "no end of manufacture date"; EndMfgDateStr tests for this exact
            // value, so a different default would print a real-looking date.
            EndManufactureDate = DateTime.MaxValue;
            // MaxValue means "not obsolete"; ObsoleteDateStr treats only this exact value as
            // empty.
            ObsoleteDate = DateTime.MaxValue;
            // 0 refers to the master part database; any other number picks an additional database.
            AdditionalDatabaseID = intAdditionalDatabaseID;
            Stock = false;
        }

        /// <summary>
        /// Returns the available date in string (short date) format or empty if no valid date is stored.
        /// </summary>
        /// <returns></returns>
        public string AvailableDateStr { get { return AvailableDate == DateTime.MinValue ? "" : AvailableDate.ToShortDateString(); } }

        /// <summary>
        /// Returns the end mfg date in string (short date) format or empty if no valid date is stored.
        /// </summary>
        /// <returns></returns>
        public string EndMfgDateStr { get { return EndManufactureDate == DateTime.MaxValue ? "" : EndManufactureDate.ToShortDateString(); } }

        /// <summary>
        /// Returns the obsolete date in string (short date) format or empty if no valid date is stored.
        /// </summary>
        /// <returns></returns>
        public string ObsoleteDateStr { get { return ObsoleteDate == DateTime.MaxValue ? "" : ObsoleteDate.ToShortDateString(); } }
    }
}
