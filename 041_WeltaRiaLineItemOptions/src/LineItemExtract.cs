/*
 * Two plain data holders: one carries a quote's identifiers, status and last-modified time, the
 * other pairs a line item identifier with its BOM XML text.
 */
using System;

namespace WeltaRia.LineItemOptions
{
    public class LineItemMasterForExtract
    {
        public Guid QuoteID = Guid.Empty;
        public Guid LineItemMasterID = Guid.Empty;
        public int Status = 0;
        public DateTime QuoteLastModified = DateTime.MinValue;
    }

    public class LineItemToExtract
    {
        /// <summary>
        /// Chains with an empty Guid and empty string, so BOMXML starts non-null.
        /// </summary>
        public LineItemToExtract() : this(Guid.Empty, string.Empty)
        {
        }

        public LineItemToExtract(Guid lineItemID, string BOMXML)
        {
            LineItemID = lineItemID;
            this.BOMXML = BOMXML;
        }

        public Guid LineItemID { get; set; }
        public string BOMXML { get; set; }
    }
}
