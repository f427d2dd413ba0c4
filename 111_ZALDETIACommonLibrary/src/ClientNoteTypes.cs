// ClientNoteTypes: the kind of a client note.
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
