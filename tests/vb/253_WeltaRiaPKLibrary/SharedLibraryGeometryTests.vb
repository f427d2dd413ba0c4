Imports WeltaRia.PKLibrary
Imports Xunit

Public Class SharedLibraryGeometryTests
    ' The drawing chain bounds an arc's composite segment as SharedLibrary.CalcComLengthHelpers.GetArcWidthHeight does.
    Private Shared Function Box(startAngle As Double, sweep As Double) As Integer()
        Dim rb = SharedLibrary.CalcComLengthHelpers.GetArcWidthHeight(0, 0, 10, startAngle, sweep)
        Return New Integer() {rb.StartPoint.X, rb.StartPoint.Y, rb.EndPoint.X, rb.EndPoint.Y}
    End Function

    <Fact>
    Public Sub ArcBox_ReachesTheRadiusOnlyOnTheSidesTheArcCrosses()
        Assert.Equal(New Integer() {0, 0, 10, 10}, Box(0, Math.PI / 2))
        Assert.Equal(New Integer() {-10, -10, 0, 10}, Box(Math.PI / 2, Math.PI))
        ' across 0: the start 3π/2 lies at the bottom, the end π/2 at the top
        Assert.Equal(New Integer() {0, -10, 10, 10}, Box(3 * Math.PI / 2, Math.PI))
        Assert.Equal(New Integer() {-10, -10, 10, 10}, Box(1, 2 * Math.PI))
    End Sub

    <Fact>
    Public Sub ArcBox_TurnsANegativeSweepIntoTheSameArcForward()
        Assert.Equal(Box(0, Math.PI / 2), Box(Math.PI / 2, -Math.PI / 2))
    End Sub

    ' GenerateComponentsFromShape is how an ADP builds its outline from its shape and sizes.
    <Fact>
    Public Sub EllipseShapes_BuildAClosedClockwiseOutlineUnderAnEllipticalHead()
        For Each shp In New ExtendedShapes() {ExtendedShapes.Ellipse, ExtendedShapes.ExtendedEllipse}
            Dim adp As New GeneralShapeParametric()
            adp.Width = 60 : adp.Height = 20 : adp.ShortSide = 5 : adp.MinorRadius = 10 : adp.Shape = shp
            Assert.True(adp.GenerateComponentsFromShape(shp, False), shp.ToString())
            Assert.True(adp.IsClosedShape(), shp.ToString())
            Dim arcs = adp.Components.OfType(Of RadiusComponent)().ToList()
            Assert.Equal(3, arcs.Count)
            Assert.All(arcs, Sub(a) Assert.Equal(ComponentLocations.Head, a.ComponentLocation))
            ' the head runs from the left end of the curve to its right end
            Assert.Equal(0, arcs(0).StartPoint.X, 6)
            Assert.Equal(60, arcs(2).EndPoint.X, 6)
        Next
    End Sub

    ' A grid is saved with its cells; one ADP may fill several cells and a cell may be empty.
    <Fact>
    Public Sub GridManager_SavesAnEmptyCell_AndASharedCellOncePerPosition()
        Dim grid As New GenericADPGridManager()
        grid.RowCount = 1 : grid.ColumnCount = 3
        Dim filling = New GeneralShapeParametric()
        grid.SetCellADP(0, 0, filling)
        grid.SetCellADP(0, 1, filling)
        grid.SetCellADP(0, 2, Nothing)
        Dim doc As New System.Xml.XmlDocument()
        doc.LoadXml(grid.GetSerialization(False, False))
        Dim cells = doc.SelectNodes("//Cells/Cell")
        Assert.Equal(2, cells.Count)
        Assert.Equal("0", cells(0).Attributes("Column").Value)
        Assert.Equal("1", cells(1).Attributes("Column").Value)
    End Sub

    ' A custom size is stepped to the manufacturer's rounding: Up goes to the next step above, Down to the one below.
    <Fact>
    Public Sub Round_UpGivesTheStepAbove_DownTheStepBelow()
        Assert.Equal(1.3, SharedLibrary.MathHelpers.Round(1.23, 0.1, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Up), 6)
        Assert.Equal(1.2, SharedLibrary.MathHelpers.Round(1.23, 0.1, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Down), 6)
    End Sub

    ' A window turned into a window set keeps its frame sizes as the set's overall sizes.
    <Fact>
    Public Sub WindowToWindowset_KeepsTheFrameSizesAsOverallSizes()
        Dim source As New WeltaRia.Window()
        source.Dimensions.Add(New WeltaRia.Dimension("Frame Width") With {.BackendName = "Frame Width", .Value = 30, .Visible = True})
        source.Dimensions.Add(New WeltaRia.Dimension("Frame Height") With {.BackendName = "Frame Height", .Value = 50, .Visible = True})
        Dim converted = SharedLibrary.GenerateWindowsetFromWindow(source)
        Assert.Equal(30.0F, converted.Dimensions("Overall Frame Width").Value)
        Assert.Equal(50.0F, converted.Dimensions("Overall Frame Height").Value)
    End Sub

    ' An outline that holds the same edge twice keeps that edge once.
    <Fact>
    Public Sub SimplifyComponentList_KeepsOneOfTwoEqualEdges()
        Dim first As New LineComponent(New PointD(0, 0), New PointD(10, 0))
        Dim second As New LineComponent(New PointD(0, 0), New PointD(10, 0))
        Dim side As New LineComponent(New PointD(10, 0), New PointD(10, 10))
        Dim result = SharedLibrary.DrawingHelpers.SimplifyComponentList(New IComponent() {first, second, side})
        Assert.Equal(2, result.Length)
    End Sub
End Class
