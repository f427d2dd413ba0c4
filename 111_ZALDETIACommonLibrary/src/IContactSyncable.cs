namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// What the upload thread (WeltaRia.TalbeNor.UploadQuoteThread.ContactSyncObject) calls to sync the contacts
    /// after quotes were uploaded.
    /// </summary>
    public interface IContactSyncable
    {
        void PerformContactSync();
    }
}
