using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum ServiceTypes
	{
		NotSpecified,
		LockUp,
		Warranty,
		Searched,
		None = NotSpecified,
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
        Delete
    }
}
