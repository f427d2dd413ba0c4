// ClientNoteTypes: missing from the first commit; written from its callers. The kind of a client note.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientNoteTypes
    {
        Normal = 0
    }
}
