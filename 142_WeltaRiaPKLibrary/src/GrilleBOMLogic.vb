' The grille BOM logic's types and helpers that NonCS_DrawingLogic's grille dimensions (.27, .32, .33) name as
' GrilleBOMLogic.X. The settings carry the bar BOM list of BillOfMaterials (182), whose grille hooks fill it.
Public Class GrilleBOMLogic
    Public Enum HorizontalDimLocations
        Top
        Bottom
    End Enum
    Public Enum VerticalDimLocations
        Left
        Right
    End Enum
    Public Enum DimOrient
        Horizontal
        Vertical
        Angle
        Angled
    End Enum

    ''' <summary>How a glass's grille dimensions are drawn.</summary>
    Public Class DrawingDimensionProperties
        Public Enum DimensionStartPointEnum
            DrawingOrigin
            OpeningWindow
        End Enum
        Public Enum NotchLocationEnum
            Center
            BarEnd
        End Enum
        Public Enum GrilleDimensionTypes
            ContinuousString
            IndividualLine
            Both
        End Enum
        Public DimensionStartPoint As DimensionStartPointEnum
        Public NotchLocation As NotchLocationEnum
        Public GrilleDimensionType As GrilleDimensionTypes
        Public GrilleDimensionVisible As Boolean
        Public DrawSpokeLengths As Boolean
        Public LayerName As String
    End Class

    ''' <summary>The window, glass and grille bar BOM whose grille dimensions are drawn.</summary>
    Public Structure GrilleBOMSettings
        Public SourceWindow As AWindow
        Public SourceGlass As Glass
        Public OriginalGrilleBOM As BillOfMaterials.GrilleBarBOMList
    End Structure

    ''' <summary>The bearing of a line from its start to its end, 0 to under 2 pi.</summary>
    Public Shared Function GetAngle(ByVal oLine As LineSegment) As Double
        Return SharedLibrary.DrawingHelpers.GetAngle(oLine)
    End Function

    ''' <summary>Sorts the window's grille bars: those whose middle lies on the glass into GlassBars, the others into OtherBars.</summary>
    Public Shared Sub GetGrillesPerGlass(ByVal SourceWindow As AWindow, ByVal SourceGlass As Glass, ByVal GlassBars As GrilleBarList, ByVal OtherBars As GrilleBarList)
        For Each bar As GrilleBar In SourceWindow.Grillepattern.GrilleBars
            Dim midX As Single = (bar.DrawStartX + bar.DrawEndX) / 2, midY As Single = (bar.DrawStartY + bar.DrawEndY) / 2
            If midX >= SourceGlass.StartX AndAlso midX <= SourceGlass.StartX + SourceGlass.Width AndAlso
               midY >= SourceGlass.StartY AndAlso midY <= SourceGlass.StartY + SourceGlass.Height Then
                GlassBars.Add(bar)
            Else
                OtherBars.Add(bar)
            End If
        Next
    End Sub
End Class
