/*
 * Lists the save, upload, sync and cleanliness states that a locally held quote can be marked
 * with.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum LocalQuoteDirtyBit
	{
		TemporarySave = -1,
        None = 0,
        UploadToServer,
        UploadToCache,
        JustUploadChildQuoteFlag,
        FromCloud,
        FromCloudButDontKill,
        QuoteHeader,
		/// <summary>
		/// QuoteHeader works out to 6, so this is 7 and ForceDirtyBit is 8; adding a member before
		/// QuoteHeader would push ForceDirtyBit onto Clean_ClientAndServer's fixed 9.
		/// </summary>
		SaveOnLocalServer = QuoteHeader + 1,
		ForceDirtyBit = SaveOnLocalServer + 1,
		Clean_ClientAndServer = 9,
		Clean_ClientOnly = 10,
		// Named by 009 (Form1).
		Clear = 11, CreateNew, DB_UNCLEANED, Quote, QuoteHeaderChangedOnServer, Updated, downloadNeeded, uploadNeeded,
		// Named by 009 (WeltaRia.ClientApplication).
		CacheQuoteFailed = 42,
		// Named by 009 (Form1.CreateAlternateAndCopy).
		DeleteSave = 43, Save = 44,
		QuoteStructureDirty = 45,
		Unknown = 46,
	} 
}
