// FaxMessageType, ContactReasonType: a fax queue entry's kind and contact reason, as the FaxQueue table's MessageType,
// ParentType and ContactReason columns hold them; used by 121 RemoteDataAccessSQL.FaxQueue.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxMessageType
    {
        NotSet = 0,
        Unspecified = 1,
        QuoteFax = 2,
        BatchFax = 3
    }

    public enum ContactReasonType
    {
        None = 0
    }
}
