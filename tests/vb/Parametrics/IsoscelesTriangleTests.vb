Imports WeltaRia
Imports Xunit

' A double hung isosceles triangle with unequal side offsets, through the loader and helpers of ParametricsTests.
Partial Public Class ParametricsTests

    ' A 30 wide, 50 high triangle on a short side of 30, its lower sash 12 high. The upper glass stands 1 in from the
    ' left and 3 from the right, and its opening 0.5 more: the outline turns at 27 and closes at 1, the opening's at
    ' 26.5 and 1.5. The opening's straight side rises from the sill 1 + 12 + 1 + 1 + 0.5 to the short side less its head
    ' offset 1.5 and that offset's drop on the 4:3 slope, 1.5 / 0.6: 30 - 15.5 - 1.5 - 2.5 = 10.5.
    <Fact>
    Public Sub IsoscelesTriangle_DoubleHungWithUnequalSideOffsets_ClosesItsOutlinesAndKeepsTheUpperOpeningHeight()
        Dim p = Load("IsoscelesTriangle")
        p.AddParameter("Operation", "DoubleHung")
        p.AddParameter("Proportion Type", "Bottom Sash")
        For Each sash In {"Lower", "Upper"}
            For Each edge In {"Sill", "Left Side", "Right Side", "Head"}
                p.AddParameter(sash & " Glass " & edge & " Offset", If(sash = "Upper" AndAlso edge = "Right Side", 3.0F, 1.0F))
                p.AddParameter("Daylight Opening " & sash & " " & edge & " Offset from Glass", 0.5F)
            Next
        Next
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 30, "Frame Height", 50, "Frame Short Side", 30, "Proportion", 12)

        Dim upper = p.glass(1)
        Dim glassSill = DirectCast(upper.GlassSegments(upper.GlassSegments.Count - 1), LineSegment)
        Assert.Equal(New Single() {27, 1}, New Single() {glassSill.StartX, glassSill.EndX})
        Dim openingSill = DirectCast(upper.DOSegments(upper.DOSegments.Count - 1), LineSegment)
        Assert.Equal(New Single() {26.5F, 1.5F}, New Single() {openingSill.StartX, openingSill.EndX})
        Assert.Equal(10.5, upper.DOHeight, 4)
    End Sub
End Class
