namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Values are explicit, so new locations should take the next free number, 8.
    /// </summary>
    public enum UpdateLocations
    {
        PKUpdate = 0,
        Contract = 1,
        Book = 2,
        Certify = 3,
        Order = 4,
        LoadQuote = 5,
        UpdateDP = 6,
        LoadTouchQuoteForWindows = 7,
        Unknown = 8,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        fromOrderFlow = 9,
		Configurator = 10,
        // Named by 009 (Form1).
        AlwaysWhenLoadingQuote = 11, Booking, DuringPrint, General, POWindow, Price, UpdatePKCopyOperation, UpdateQuoteIfNeeded,
        // Named by 009 (WeltaRia.ClientApplication).
        OrderPending,
        // Named by 009 (WeltaRia.ClientApplication).
        Both = 32
    }
}
