' The draw numbers, layer orders, attribute groups and line styles that NonCS_DrawingLogic's pieces name.
Partial Public Class NonCS_DrawingLogic
    ''' <summary>The draw numbers of the cross-section drawings (GetCrossSectionedElevationDrawingSection and
    ''' GetCrossSectionDrawingSection build their sections with them).</summary>
    Public Enum DrawingSectionEnum
        CrossSectionedElevationDrawingSection = 100
        CrossSectionDrawingSection = 101
    End Enum

    ''' <summary>The draw orders of the image layers, backmost first: the slab images, the glass behind them, the other images.</summary>
    Public Enum PrimeSortOrder
        ContiguousBackgroundImages
        GlassImages_BehindSlabImages
        Images
    End Enum

    ''' <summary>The attribute groups that SharedLibrary.GetAttrFloatValue looks a window's attributes up in.</summary>
    Public Enum AttributeTypes
        Dimension = 1
    End Enum

    ''' <summary>The line styles a DrawLine takes.</summary>
    Public Enum LineStyleConstants As Short
        Solid
    End Enum
End Class
