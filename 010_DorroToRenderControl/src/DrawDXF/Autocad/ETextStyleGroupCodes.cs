/*
 * Gives the DXF group codes that tag each text style table value.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public enum ETextStyleGroupCodes {
        FixedTextHeight = 40,
        WidthFactor = 41,
        LastHeight = 42,
        ObliqueAngle = 50,
        TextGenerationFlag = 71
    }
}
