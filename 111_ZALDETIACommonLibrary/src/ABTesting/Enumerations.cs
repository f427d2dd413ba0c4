namespace ZALDETIA.CommonLibrary.ABTesting
{
    /// <summary>
    /// Represents the Test Codes status.
    /// </summary>
    public enum ABTestCodeStatus
    {
        Active = 0,
        Inactive = 1,
        Archive = 2,
        Delete = 3,
        Deleted = Delete
    }

    /// <summary>
    /// Represents the Test Code Groups.
    /// </summary>
    public enum ABTestGroup
    {
        /// <summary>
        /// None is 2, so the default value 0 is Control, not None.
        /// </summary>
        Control = 0,
        Treatment = 1,
        None = 2,
        Active = Treatment, Inactive = None

    }

    /// <summary>
    /// Represents the Group assignment reason for the a/b testing
    /// </summary>
    public enum ABTestGroupReason
    {
        /// <summary>
        /// Explicit values keep stored reasons stable if members are reordered.
        /// </summary>
        Assigned=0,
        Copy=1,
        Alternate=2,
        Administrative=3,
        None = 4

    }
}
