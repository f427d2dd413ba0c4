using System;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Create alternate options set by the user when the user submits the alternate form.
    /// </summary>
    public class CreateAlternateOptionsBase
    {
        /// <summary>
        /// These limits truncate the comment and the quotation name; they are not used for
        /// validation.
        /// </summary>
        public const int MAX_COMMENT_LENGTH = 250;
        public const int MAX_QUOTATIONNAME_LENGTH = 50;

        /// <summary>
        /// By default when null, will be empty.
        /// </summary>
        public string Comment { get; set; }

        /// <summary>
        /// By default when null, will be the quote.QuotationName.
        /// </summary>
        public string QuotationName { get; set; }
        
        /// <summary>
        /// An array the correct LimIDs in the correct order. If the value is null then all limIDs without deleted or canceled lines will be copied.
        /// </summary>
        public Guid[] LineItemMastersToCopy { get; set; }
    }
}
