// ClientNoteTypes: missing from the first commit; written from its callers. The kind of a client note.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientNoteTypes
    {
        Changes = 0,
        Reference = 1,
        Normal = Changes,
        // Named by 009 (Form1).
        Display = 2, Warning
    }
}
