namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// The mode a quote was opened in.
	/// </summary>
	public enum OpenedLockStatus
	{
        Normal,
        ReadOnly,
        Certification
	}
}
