// When a client's notes are copied onto a quote.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientNoteDefaultingAction
    {
        UponCreateLineItem = 0
    }
}
