using System.Xml.Serialization;
namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Which side the window is handed to; NotSupported marks a unit with no facing instead of
    /// defaulting to Left.
    /// </summary>
    public enum WindowFacing
    {
        Left,
        Right,
        NotSupported,
        // Named by 091 (the XML EDI import) (appended).
        None = NotSupported
    }
}
