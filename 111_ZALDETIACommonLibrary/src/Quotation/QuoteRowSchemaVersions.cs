namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// The first version is 0. New versions go at the end.
	/// </summary>
	public enum QuoteRowSchemaVersions : int
	{
		VersionOne,
		VersionTwo
	}
}
