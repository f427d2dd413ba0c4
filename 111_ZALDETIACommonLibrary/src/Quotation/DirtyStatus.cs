/*
 * Quote dirtiness levels; ADDED and the names after it continue on from Heavy (2).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum DirtyStatus
	{
		None,
		Light,
		Heavy,
		// Named by 009 (Form1).
		ADDED = Heavy + 1, BackgroundClean, Certified, DATACHANGE, NeedsToCalculate, Quote = 9, QuoteSendAttempted, ReallyReallyDirty, SavedButUnordered = 13
	}
}
