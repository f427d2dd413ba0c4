Imports WeltaRia
Imports Xunit

' Parametric shapes drawn again on the glass list of their first draw, a commodity door and the layer list of a
' double hung eyebrow, through the loader and helpers of ParametricsTests.
Partial Public Class ParametricsTests

    ' A triple hung unit whose lower pane is not glazed keeps two glass entries, the centre and the upper pane, and
    ' drawing it again updates them in that order.
    <Fact>
    Public Sub TripleHung_WithItsLowerPaneUnglazed_DrawsAgainOnItsTwoGlasses()
        Dim p = Load("TripleHung")
        p.AddParameter("Proportion Type", "Glass")
        p.AddParameter("Draw Lower Glass", "False")
        For Each pane In {"Lower", "Center", "Upper"}
            For Each edge In {"Sill", "Left Side", "Right Side", "Head"}
                p.AddParameter("Glass " & pane & " " & edge & " Offset", 1.0F)
                p.AddParameter("Daylight Opening " & pane & " " & edge & " Offset from Glass", 0.5F)
            Next
        Next
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 40, "Frame Height", 90, "Bottom Proportion", 25,
             "Center Proportion", 25)
        p.DrawMeLayers(New ArrayList)

        ' the centre glass starts above the lower pane's 1 + 25 + 1 and its own sill 1, the upper one 25 + 1 + 1 higher
        Assert.Equal(2, p.glass.Count)
        Assert.Equal(New Single() {28, 55}, New Single() {p.glass(0).StartY, p.glass(1).StartY})
    End Sub

    ' An ogee eyebrow drawn once as a single unit keeps one glass; made French and drawn again, it glazes both leaves,
    ' the right one from mid-width plus its interlock offset.
    <Fact>
    Public Sub OgeeEyebrow_MadeFrenchAfterAFirstDraw_GlazesBothLeaves()
        Dim p = Load("OgeeEyebrow")
        For Each edge In {"Sill", "Side", "Head"}
            p.AddParameter("Glass " & edge & " Offset", 1.0F)
            p.AddParameter("Daylight Opening " & edge & " Offset from Glass", 0.5F)
        Next
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 60, "Frame Height", 30, "Frame Major Radius", 40,
             "Frame Minor Radius", 10, "Radius Point Offset", 20)
        Assert.Equal(1, p.glass.Count)

        p.AddParameter("Product Type", "French")
        For Each edge In {"Sill", "Side", "Interlock", "Head"}
            p.AddParameter("Glass Fixed " & edge & " Offset", If(edge = "Interlock", 0.5F, 1.0F))
            p.AddParameter("Daylight Opening Fixed " & edge & " Offset from Glass", 0.5F)
        Next
        p.DrawMeLayers(New ArrayList)

        Assert.Equal(2, p.glass.Count)
        Assert.Equal(New Single() {1, 28.5F}, New Single() {p.glass(0).StartX, p.glass(0).Width})
        Assert.Equal(New Single() {30.5F, 28.5F}, New Single() {p.glass(1).StartX, p.glass(1).Width})
    End Sub

    ' A commodity entry door with no glass image keys draws its lite as a daylight opening.
    <Fact>
    Public Sub EntryDoor_CommodityWithNoGlassImage_DrawsItsLite()
        Dim p = Load("EntryDoor")
        ' the door reads the count of the glass list it is handed
        p.glass = New GlassList()
        p.AddParameter("Door Type", "Single")
        p.AddParameter("Is Commodity", "True")
        p.AddParameter("Glass Shape", "Rectangle")
        p.AddParameter("Pattern Image Name", "Slab.jpg")
        p.AddParameter("Pattern Image Name 1", "Slab.jpg")
        Dim layers = Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 37.5, "Frame Height", 81.5,
                          "Frame Side Thickness", 1.25, "Frame Head Thickness", 1.25, "Frame Sill Thickness", 1,
                          "Common Side Thickness", 1.25, "Glass Num Wide", 1, "Panel Width", 20, "Panel Height", 40,
                          "Stile Width", 5)
        Assert.Contains("Daylight Opening", layers)
        Assert.Equal(1, p.glass.Count)
    End Sub

    ' A double hung eyebrow lists its frame, its glass and its daylight opening once each.
    <Fact>
    Public Sub DoubleHungEyebrow_ListsEachOfItsLayersOnce()
        Dim p = Load("DoubleHungEyebrow")
        p.AddParameter("Proportion Type", "Glass")
        For Each sash In {"Lower", "Upper"}
            For Each edge In {"Sill", "Side", "Head"}
                p.AddParameter("Glass " & sash & " " & edge & " Offset", 1.0F)
                p.AddParameter("Daylight Opening " & sash & " " & edge & " Offset from Glass", 0.5F)
            Next
        Next
        Dim layers = Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 60, "Frame Height", 50, "Frame Radius", 40,
                          "Proportion", 20)
        Assert.Equal(New String() {"Outside Frame", "Glass", "Daylight Opening"}, layers.ToArray())
    End Sub
End Class
