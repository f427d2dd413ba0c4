namespace ZALDETIA.GeneralUI {
    /// <summary>
    /// Identifies which host is running the dialogs, including a test harness.
    /// </summary>
    public enum TouchQuoteAssessmentsContext { 
        CenterpointMainForm,
        CenterpointQuote,
        TestHarness
    }
}
