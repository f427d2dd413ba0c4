Imports WeltaRia.PKLibrary
Imports Xunit

Public Class GeometryAndBowTests
    ' -0.3 is three steps of 0.1, though binary division gives -2.9999999999999996 of them.
    <Fact>
    Public Sub Round_KeepsANegativeExactMultipleOfTheTolerance()
        Assert.Equal(-0.3, SharedLibrary.MathHelpers.Round(-0.3, 0.1, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Down), 6)
    End Sub

    <Fact>
    Public Sub SizingMethod_RebuildsAMeasurementInfoThatWasSetToNothing()
        Dim adp As New GeneralShapeParametric()
        adp.SetMeasurementInfo(ExtendedMeasurementTypes.Width, Nothing)
        adp.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
        Assert.Equal(MeasurementSizingMethods.Fixed, adp.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width))
    End Sub

    ' With an offset the traversing radii alternate half a segment plus and minus it, so the last of an even
    ' count is the smaller; its end angle must put its end over the line's end, as the first arc's start is over its start.
    <Fact>
    Public Sub UniformTraversingCurves_WithAnOffsetAndAnEvenCount_EndOverTheLinesEnd()
        Dim arcs = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(0, 0), New PointD(100, 0), False), 2, 5.0, False)
        Assert.Equal(2, arcs.Length)
        Assert.Equal(0.0, arcs(0).StartPoint.X, 4)
        Assert.Equal(100.0, arcs(1).EndPoint.X, 4)
    End Sub

    ' A bow of two units, 60 high in the frame; opening heights of 50 are given, as the bow's window does.
    <Fact>
    Public Sub Bow_KeepsTheOpeningHeightsItIsGiven()
        Dim ws As New WeltaRia.Windowset()
        For i As Integer = 0 To 1
            Dim w As New WeltaRia.Window()
            For Each name In New String() {"Frame Width", "Frame Height", "Opening Width", "Opening Height"}
                w.Dimensions.Add(New WeltaRia.Dimension(name, WeltaRia.MeasurementTypes.Width, WeltaRia.QuestionTypes.FreeNumeric) With {.BackendName = name, .Value = If(name = "Frame Height", 60, 30)})
            Next
            ws.Windows.Add(w)
        Next
        Dim bow As New BowCalculationProperties(ws)
        bow.UnitOpeningHeight = New Double() {50, 50}
        Assert.Equal(New Double() {50, 50}, bow.UnitOpeningHeight)
        Assert.Equal(50.0, bow.OverallOpeningHeight)
    End Sub
End Class
