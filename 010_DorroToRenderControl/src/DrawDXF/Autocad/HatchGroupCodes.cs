/*
 * Internal DXF group codes for hatch fill, boundary vertex, pattern and scale values.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    enum HatchGroupCodes {
        SolidFillFlag = 70,
        NumberOfVertices = 93,
        VertexPointX = 10,
        VertexPointY = 20,
        NumberOfPatternLines = 78,
        PixelSize = 47,
        Scale = 41
    }
}
