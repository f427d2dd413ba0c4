/*
 * DXF group codes for one hatch pattern line: angle, base point, offset, dash length.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    enum PatternLineGroupCodes {
        LineAngle = 53,
        BasePointX = 43,
        BasePointY = 44,
        LineOffsetX = 45,
        LineOffsetY = 46,
        DashLength = 49
    }
}
