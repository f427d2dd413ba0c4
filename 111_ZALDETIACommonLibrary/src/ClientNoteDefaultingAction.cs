// When a client's notes are copied onto a quote (missing from the first commit).
namespace ZALDETIA.CommonLibrary
{
    public enum ClientNoteDefaultingAction
    {
        UponCreateLineItem = 0
    }
}
