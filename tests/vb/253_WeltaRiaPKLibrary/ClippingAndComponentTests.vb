Imports WeltaRia.PKLibrary
Imports WeltaRia.PKLibrary.ClipperLib
Imports WeltaRia.PKLibrary.PkGeometry
Imports ZALDETIA.CommonLibrary
Imports Xunit

Public Class ClippingAndComponentTests
    ' A 2 m frame in the metric clipper scale (2048 per mm) has corners about four million units out.
    <Fact>
    Public Sub LineCrossing_OfDiagonalsAFewMillionUnitsLong_IsTheirMidpoint()
        Dim crossing = LineEdge.GetIntersections(New IntPoint(0, 0), New IntPoint(4000000, 4000000),
                                                 New IntPoint(0, 4000000), New IntPoint(4000000, 0)).Single()
        Assert.Equal(New IntPoint(2000000, 2000000), crossing)
    End Sub

    ' The dimensioning templates hold head arcs to a quarter circle; a quarter circle stays on its own centre.
    <Fact>
    Public Sub QuarterCircleConstraint_KeepsAQuarterArcOnItsCentre()
        Dim arc As New RadiusComponent(100, New PointD(0, 0), 0, Math.PI / 2)
        Dim constraint As New RadiusTypeTemplateConstraint()
        constraint.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.QuarterCircle
        constraint.Components.Add(arc)

        Assert.True(constraint.EnforceConstraint())

        Assert.Equal(0, arc.CenterPoint.X, 6)
        Assert.Equal(0, arc.CenterPoint.Y, 6)
        Assert.Equal(100, arc.Radius, 6)
        Assert.Equal(100, arc.StartPoint.X, 6)
        Assert.Equal(100, arc.EndPoint.Y, 6)
    End Sub

    ' Path markup draws an arc from its start point; the same quarter arc walked back must bend the same way.
    <Fact>
    Public Sub ArcPathMarkup_OfAReversedArc_FlipsOnlyTheSweepFlag()
        Dim forward = New RadiusComponent(10, New PointD(0, 0), 0, Math.PI / 2).GetXAMLPathString()
        Dim reversed = New RadiusComponent(10, New PointD(0, 0), Math.PI / 2, 0).GetXAMLPathString()

        ' rotation, large-arc flag, sweep flag
        Assert.Contains(" 0.0 0 1 ", forward)
        Assert.Contains(" 0.0 0 0 ", reversed)
    End Sub
End Class
