namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// TwoStep quotes carry the TwoStep price fields.
    /// </summary>
    public enum QuoteTypes
    {
        Normal,
        TwoStep,
        Unknown,
        OneStep, Advanced,
        ChildByDesigner,
        Contractor,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        CustomerQuote = 7, Project, SimplifiedNegotiation, Traditional,
        // Named by 078 (CenterpointQuoteControls).
        DealerQuote = 11,
        // Named by 078 (CenterpointQuoteControls).
        TwoStepPO = 12,
        // Named by 009 (WeltaRia.ClientApplication).
        SalesOrder = 13,
        // Named by 232 (pricing worksheet).
        StandardToConvert = 14,
        ContractDocument = 15,
        // Named by 070 (LineItemInfo).
        CostBasedPricing = 16,
        // Named by 225 (the manual line's dealer prices).
        twoStepDealer = 17,
        // Named by 087 (the invoice XML creator) (appended).
        ticketConfigQuote = 18,
    }
}
