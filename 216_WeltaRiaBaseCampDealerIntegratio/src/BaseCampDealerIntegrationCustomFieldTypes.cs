namespace WeltaRia.BaseCampDealerIntegration
{
    /// <summary>
    /// Numeric values are fixed; changing them alters stored or exchanged field types.
    /// </summary>
    enum BaseCampDealerIntegrationCustomFieldTypes
    {
        /// <summary>
        /// Zero is the enum's default, so an unset field type reads as None.
        /// </summary>
        None = 0,
        ClientExtraField = 1,
        QuoteField = 2,
        QuoteCustomTiny = 3,
        QuoteNotes = 4,
        LineItemField = 5,
        LineItemNotes = 6
    } // End of enum BaseCampDealerIntegration.BaseCampDealerIntegrationCustomFieldTypes
} // End of namespace WeltaRia.BaseCampDealerIntegration
