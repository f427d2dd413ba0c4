' The true divided lite details of a stile-and-rail unit's dimension detail (.26's AddTdlDetails): the helpers it calls.
Partial Public Class NonCS_DrawingLogic
    ''' <summary>The lites (sub-units) of a true divided lite unit by row, keyed by the row's bottom, each row left to right;
    ''' Nothing when the unit has no lites.</summary>
    Private Function BuildTdlLitesByRow(ByVal sourceUnit As AWindow, ByVal settings As DimensionDrawingSettings) As SortedDictionary(Of Single, List(Of AWindow))
        If sourceUnit.SubUnits.Count = 0 Then Return Nothing
        Dim rows As New SortedDictionary(Of Single, List(Of AWindow))
        For Each lite As AWindow In sourceUnit.SubUnits
            Dim rowKey As Single = CSng(Math.Round(lite.StartY, 3))
            If Not rows.ContainsKey(rowKey) Then rows.Add(rowKey, New List(Of AWindow))
            rows(rowKey).Add(lite)
        Next
        For Each row As List(Of AWindow) In rows.Values
            row.Sort(Function(a, b) a.StartX.CompareTo(b.StartX))
        Next
        Return rows
    End Function

    ''' <summary>One height line a row, beside its first lite (its last when the heights stand on the right).</summary>
    Private Sub AddTdlVerticalDetails(ByVal rows As SortedDictionary(Of Single, List(Of AWindow)), ByVal lines As List(Of DrawDimensionClass), ByVal settings As DimensionDrawingSettings)
        Dim onRight As Boolean = settings.DimensionDetails.HeightLocation = VerticalDimensionLocations.Right
        For Each row As List(Of AWindow) In rows.Values
            Dim lite As AWindow = If(onRight, row(row.Count - 1), row(0))
            Dim guide As Single = If(onRight, lite.EndX, lite.StartX)
            Dim heightLine As New DrawDimensionClass(settings.DimensionDetails) With {.StartCoordinate = lite.StartY, .EndCoordinate = lite.EndY,
                                                                                     .StartPointGuideLength = guide, .EndPointGuideLength = guide}
            heightLine.DisplayText = ConvertDistanceForDisplay(heightLine.Length, settings)
            AddDrawDimension(lines, lines, heightLine)
        Next
    End Sub

    ''' <summary>One width line a lite of the bottom row (of the top row when the widths stand on top).</summary>
    Private Sub AddTdlHorizontalDetails(ByVal rows As SortedDictionary(Of Single, List(Of AWindow)), ByVal lines As List(Of DrawDimensionClass), ByVal settings As DimensionDrawingSettings)
        Dim onTop As Boolean = settings.DimensionDetails.WidthLocation = HorizontalDimensionLocations.Top
        For Each lite As AWindow In If(onTop, rows.Values.Last(), rows.Values.First())
            Dim guide As Single = If(onTop, lite.EndY, lite.StartY)
            Dim widthLine As New DrawDimensionClass(settings.DimensionDetails) With {.StartCoordinate = lite.StartX, .EndCoordinate = lite.EndX,
                                                                                    .StartPointGuideLength = guide, .EndPointGuideLength = guide}
            widthLine.DisplayText = ConvertDistanceForDisplay(widthLine.Length, settings)
            AddDrawDimension(lines, lines, widthLine)
        Next
    End Sub
End Class
