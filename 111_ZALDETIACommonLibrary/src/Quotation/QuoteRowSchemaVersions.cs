/*
 * Quote row schema versions. VersionOne is 0, so VersionTwo is 1 and VersionPreHistory is 2.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteRowSchemaVersions : int
	{
		VersionOne,
		VersionTwo,
		VersionPreHistory = 2,
		Column = 3,
		Table = 4,
		SMALL = 5,
		EVERYTHING = 6,
		// Named by 009 (WeltaRia.ClientApplication).
		SMARTLINEITEM = 7
	}
}
