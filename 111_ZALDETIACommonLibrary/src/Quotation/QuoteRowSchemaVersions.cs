namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// The first version is 0. New versions go at the end.
	/// </summary>
	public enum QuoteRowSchemaVersions : int
	{
		VersionOne,
		VersionTwo,
		VersionPreHistory = 2,
		Column = 3,
		Table = 4,
		SMALL = 5,
		EVERYTHING = 6,
		One = VersionOne,
		V1 = VersionOne,
		Version1 = VersionOne,
		Version_1 = VersionOne,
		SchemaVersionOne = VersionOne,
		v1SavedFromWTSPDAOrEarlier = VersionOne,
		Two = VersionTwo,
		Version2 = VersionTwo,
		Version_2 = VersionTwo,
		SchemaVersionTwo = VersionTwo,
		v2SavedFromWTSPDAOrLater = VersionTwo,
		CurrentVersion = VersionTwo,
		// Named by 009 (WeltaRia.ClientApplication).
		SMARTLINEITEM = 7
	}
}
