namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Numbered by position. Error comes last, after Finished.
	/// </summary>
	public enum SpecialOrderStatus
	{
		None,
		Pending,
		Pricing,
		Approval,
		Description,
		Terms,
		Drawing,
		BOM,
		Routing,
		ExtraData,
		Finished,
		Error,
		Complete = Finished,
	}
}
