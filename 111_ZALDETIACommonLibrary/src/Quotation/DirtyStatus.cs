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
		Dirty = Heavy
	}
}
