namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// The mode a quote was opened in.
	/// </summary>
	public enum OpenedLockStatus
	{
        Normal,
        ReadOnly,
        Certification,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        LockFailed = 3, ReadOnly_ProactiveRecertification
	}
}
