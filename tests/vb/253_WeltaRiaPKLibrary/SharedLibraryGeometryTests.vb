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
End Class
