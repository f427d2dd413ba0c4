namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Levels of unsaved change, where None is 0.
	/// </summary>
	public enum DirtyStatus
	{
		None,
		Light,
		Heavy,
		Dirty = Heavy,
		// Named by 009 (Form1).
		Clean = None, CLEAN = None, NotDirty = None, IsDirty = Dirty, eDirty = Dirty, ADDED = Heavy + 1, BackgroundClean, Certified, DATACHANGE, NeedsToCalculate, Off, Quote, QuoteSendAttempted, ReallyReallyDirty, Saved, SavedButUnordered,
		// Named by 009 (WeltaRia.ClientApplication).
		DocumentDirty = Dirty
	}
}
