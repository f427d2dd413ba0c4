/*
 * Lists the DXF group codes read for user coordinate system entries.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum EUCSGroupCodes {
        OrthographicType = 71,
        OtherCode = 79,
        Elevation = 146,
        BaseHandle = 346
    }
}
