/*
 * Kinds of opening a view can show; Window is the default, 0.
 */
namespace ZALDETIA.CommonLibrary
{
    public enum WcpViewOpeningType
    {
        Window,
        Door,
        GarageDoor
    }
}
