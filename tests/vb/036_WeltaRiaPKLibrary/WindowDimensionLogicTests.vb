Imports WeltaRia
Imports Xunit

''' <summary>The dimension logic PK library (id 215: 038's NonCS_DimensionLogic, 036's WindowDimensionLogic) as 150's
''' Library calls it, loaded from library\PK215.dll through TelvoTia, on windows the test builds.</summary>
Public Class WindowDimensionLogicTests
    ''' <summary>A window of that frame short side alone in its windowset, whose overall short side is 10.</summary>
    Private Shared Function NewWindow(shortSide As Single) As Window
        Dim w As New Window()
        w.Dimensions.Add(New Dimension("Frame Short Side", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.BackendName = "Frame Short Side", .Value = shortSide, .Visible = True})
        Dim ws As New Windowset()
        ws.Dimensions.Add(New Dimension("Overall Frame Short Side", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.BackendName = "Overall Frame Short Side", .Value = 10, .Visible = True})
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Return w
    End Function

    <Fact>
    Public Sub BeforeDimensionChange_RaisesAShortSideUnderSixToSix_ForTheWindowAndItsSet()
        Dim logic As Object = PKChainTests.LoadPK(215, "WindowDimensionLogic")
        Assert.Equal("WeltaRia.PKLibrary.WindowDimensionLogic", logic.GetType().FullName)

        Dim w = NewWindow(4)
        Dim shortSide = w.Dimensions("Frame Short Side")
        logic.BeforeWindowDimensionChangeLogic(shortSide, shortSide, w)
        Assert.Equal(6.0F, shortSide.Value)
        Assert.Equal(6.0F, w.ParentWindowset.Dimensions("Overall Frame Short Side").Value)

        ' -1 (no short side) and a side of six or more stay as they are
        For Each kept In {-1.0F, 8.0F}
            w = NewWindow(kept)
            shortSide = w.Dimensions("Frame Short Side")
            logic.BeforeWindowDimensionChangeLogic(shortSide, shortSide, w)
            Assert.Equal(kept, shortSide.Value)
            Assert.Equal(10.0F, w.ParentWindowset.Dimensions("Overall Frame Short Side").Value)
        Next
    End Sub
End Class
