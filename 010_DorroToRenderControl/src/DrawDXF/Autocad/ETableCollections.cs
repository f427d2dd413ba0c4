/*
 * Names the DXF table kinds a table reports; None means no kind.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum ETableCollections {
        Appid,
        Block_Record,
        DimStyle,
        Layer,
        LType,
        Style,
        UCS,
        View,
        VPort,
        None
    }
}
