Imports WeltaRia.PKLibrary
Imports Xunit

' The advanced drawing parametrics that WeltaRia.PKLibrary takes from 170: an intermediate container recalculated with a
' held intermediate on its line, and a glass and a frame copied and given an inside component.
Public Class ContainerAndCopyTests
    Private Shared Function Rectangle(startY As Double, height As Double) As GeneralShapeParametric
        Dim adp As New GeneralShapeParametric()
        adp.StartX = 0 : adp.StartY = startY : adp.Width = 80 : adp.Height = height : adp.Shape = ExtendedShapes.Rectangle
        Return adp
    End Function

    ' A vertical container 80 x 200 has its line at x 40. The held intermediate lies on it at 100; the free one, whose
    ' reference projects to 120, is spread halfway between it and the line's end, to 150.
    <Fact>
    Public Sub IntermediateContainer_WithAHeldIntermediateOnItsLine_SpreadsTheFreeOneFromIt()
        Dim container = New IntermediateItemContainerParametric()
        container.StartX = 0 : container.StartY = 0 : container.Width = 80 : container.Height = 200
        container.Shape = ExtendedShapes.Rectangle
        container.ConfigurationOrientationType = IntermediateItemContainerParametric.StandardConfigurationOrientationTypes.Vertical
        Dim held = Rectangle(95, 10), free = Rectangle(115, 10)
        held.HoldLocation = True
        held.FaceLocationReferencePoint = New PointD(40, 100)
        free.FaceLocationReferencePoint = New PointD(10, 120)
        container.IntermediateParametrics.Add(held)
        container.IntermediateParametrics.Add(free)

        container.Recalculate(container, Nothing, RecalculationDirections.FromParent)

        Assert.True(held.HoldLocation)
        Assert.Equal(95, held.StartY, 6)
        Assert.Equal(145, free.StartY, 6)
    End Sub

    ' A glass without a daylight opening copies like any shape; a glass or a frame that has an inside component gets the
    ' new one in its place and keeps its own size.
    <Fact>
    Public Sub GlassAndFrame_CopyWithoutAnOpening_AndKeepTheirSizeWhenTheirInsideComponentIsReplaced()
        Dim glass As New StandardGlassParametric()
        glass.Width = 30 : glass.Height = 40
        Dim copy = glass.Clone()
        Assert.Null(copy.DaylightOpeningComponent)
        Assert.Equal(30, copy.Width, 6)

        Dim opening = Rectangle(0, 10)
        glass.DaylightOpeningComponent = Rectangle(0, 5)
        glass.InsideComponent = opening
        Assert.Same(opening, glass.InsideComponent)
        Assert.Equal(New Double() {30, 40}, New Double() {glass.Width, glass.Height})

        Dim frame As New StandardFrameParametric()
        frame.Width = 50 : frame.Height = 60
        frame.InsideFrameComponent = Rectangle(0, 5)
        frame.InsideComponent = opening
        Assert.Same(opening, frame.InsideComponent)
        Assert.Equal(New Double() {50, 60}, New Double() {frame.Width, frame.Height})
    End Sub
End Class
