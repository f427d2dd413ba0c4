using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum ServiceTypes
	{
		NotSpecified,
		LockUp,
		Warranty,
		Searched,
		Measurement = 4,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		DealerService = 5,
	    // Members the business logic names (appended).
	    Outright = 6,
		Completion,
		RetailService = 8,
	}

    /// <summary>
    /// A flags enum, so a signature can combine roles, for example Customer | Witness = 3. Zero has
    /// no name and means no signature.
    /// </summary>
    [Flags]
    public enum WBCSignatureType
    {
        Customer = 1,
        Witness = 2,
        Accepted = 4
    }

    public enum ServiceLineEditTypes
    {
        Unknown,
        Add,
        Edit,
        Delete,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ChildQuoteAddNewLine = 4, ChildQuoteEditExistingLine
    }
}
