namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Archived still takes the next position so the values before it stay the same.
	/// </summary>
	public enum ChildQuoteTypes : int
	{
		None = 0,
		Return,
		Credit,
		ContractAdjustment,
		ServiceOrder,
		Remake,
		TemplateOption,
		Archived,   // Deprecated value; no quote should have this option
		Print,
		Revision,
		EngineerSpec,
		ServiceCallQuote = 11,
		WorkOrderQuote = 12,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		ChildQuote = 13, Repricing,
		// Named by 078 (CenterpointQuoteControls).
		Inventory = 15, VirtualModel,
	    // Members the business logic names (appended).
	    FieldData = 17,
	    ShippingRevision = 18,
        // Named by 123 (BaseQuoteHeader).
        CloseCoupling = 19,
        Pad = 20,
		// Named by 009 (Form1).
		ChangeOrder = 23, Complaint, LinearProduct = 26, Parent = 28, PrimaryQuote, PurchaseOrder, Reorder, Service, Source, StdQuote,
		CommercialCentralServiceChild = 35,
		ReturnService = 37,
		SelectCareQuote = 38,
		// Named by 070 (LineItemInfo).
		OrderEntry = 41,
		// Named by 059's window and door configurator (appended).
		Warranty = 42
	}
}
