Imports DorroTo.RenderControl.Primes
Imports Xunit

' More of the parametric shapes, drawn through the loader and helpers of ParametricsTests.
Partial Public Class ParametricsTests

    ' A plain rectangular stile and rail door, with no top rail shape given: its top row keeps straight outlines, and
    ' the stile between its two openings stands where the first opening ends.
    <Fact>
    Public Sub StileRailDoor_WithNoTopRailShape_DrawsItsTopRowAsRectangles()
        Dim p = Load("StileRailDoor")
        Dim layers = DrawLayers(p, "StartX", 0, "StartY", 0, "Slab Width", 40, "Slab Height", 80, "Left Stile Width", 4,
                                "Right Stile Width", 4, "Bottom Rail Height", 10, "Top Rail Height", 5,
                                "Number of Rows High", 1, "Row 1 Wide", 2, "Row 1 Panel 1 Width", 12,
                                "Vertical Intermediate 1 Face Dimension", 3, "Panel Prefit", 0.125)
        Dim stile = layers.Single(Function(l) l.sLayerName = "Intermintent Stile 1")
        Dim r = stile.oPrimes.Cast(Of ADrawItems)().Single().GetThisPrimeRect()
        ' from the left stile's 4 plus the opening's 12, 3 wide, from the bottom rail's 10 to the top rail's 75
        Assert.Equal(New Single() {16, 10, 3, 65}, New Single() {r.X, r.Y, r.Width, r.Height})
    End Sub

    ' A four-panel slider whose centre panels share what the flankers leave: the four glasses stand side by side
    ' within the frame, the right-centre one ending where the right one begins.
    <Fact>
    Public Sub QuadSlider_SplitsTheCentreBetweenItsTwoPanels_WithinTheFrame()
        Dim glassStarts = Function(proportionType As String, proportionName As String, proportion As Single)
                              Dim p = Load("QuadSlider")
                              p.AddParameter("Proportion Type", proportionType)
                              For Each panel In {"Left", "Left-Center", "Right-Center", "Right"}
                                  For Each edge In {"Sill", "Side", "Interlock", "Left Interlock", "Right Interlock", "Head"}
                                      p.AddParameter("Glass " & panel & " " & edge & " Offset", 1.0F)
                                      p.AddParameter("Daylight Opening " & panel & " " & edge & " Offset from Glass", 0.5F)
                                  Next
                              Next
                              Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 120, "Frame Height", 50, proportionName, proportion)
                              Return p.glass.Cast(Of WeltaRia.Glass)().Select(Function(g) New Single() {g.StartX, g.StartX + g.Width}).ToList()
                          End Function
        ' flankers of 1 + 28 + 1 leave 60 for the two centre panels: 30 each, each glass 1 in from its edges
        For Each glasses In {glassStarts("Glass Width", "Proportion", 28), glassStarts("Center Proportion", "Center Proportion", 60)}
            Assert.Equal(New Single() {1, 29}, glasses(0))
            Assert.Equal(New Single() {31, 59}, glasses(1))
            Assert.Equal(New Single() {61, 89}, glasses(2))
            Assert.Equal(New Single() {91, 119}, glasses(3))
        Next
    End Sub

    ' A single sash quarter circle whose radius point lies further in than its side insets: the daylight opening is the
    ' glass less the opening's own sill and head offsets.
    <Fact>
    Public Sub QuarterCircle_DaylightOpening_IsTheGlassLessItsOffsets()
        Dim p = Load("QuarterCircle")
        p.AddParameter("Facing", "Right")
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 30, "Frame Height", 50, "Frame Radius", 30,
             "Radius Point Offset", 5, "Glass Sill Offset", 1, "Glass Side Offset", 1, "Glass Head Offset", 1,
             "Daylight Opening Sill Offset from Glass", 0.5, "Daylight Opening Side Offset from Glass", 0.5,
             "Daylight Opening Head Offset from Glass", 0.5)
        Dim g = p.glass(0)
        ' straight sides of 20 below an arc of 30: the glass 50 - 1 - 1, its opening 1.5 + 1.5 less
        Assert.Equal(48, g.Height)
        Assert.Equal(47, g.DOHeight)
    End Sub
End Class
