/*
 * Maps line type table properties to the integer DXF group codes that tag each value, so a reader
 * can switch on the code.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum ELineTypeGroupCodes {
        TotalPatternLength = 40,
        XOffset = 44,
        YOffset = 45,
        ScaleValue = 46,
        DashDotSpaceLength = 49,
        RotationValue = 50,
        AlignmentCode = 72,
        NumberElememts = 73,
        ComplexElementType = 74,
        ShapeNumber = 75,
        PointerToStyleObj = 340
    }
}
