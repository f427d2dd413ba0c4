/*
 * A callback for a changed quote header field with its serialized data, plus enums for cache lock
 * kinds and lock details.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public delegate void QuoteHeaderFieldChanged(QuoteHeaderFieldTypes fieldType, string serializedData);

	public enum CacheLockFileType
	{
		ReadLock,
		WriteLock,
		OpenLock,
		FileLock,
		MasterCacheLock
	}

	public enum CacheLockInfo
	{
		UserID,
		UserFirstName,
		QuotationName,
		MachineName
	}
}
