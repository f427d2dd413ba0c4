Imports WeltaRia
Imports Xunit

''' <summary>038's NonCS_DimensionLogic in PK215 (loaded from library\PK215.dll through TelvoTia): the overall short
''' side that a gothic eyebrow above the springline takes from its width and height when its one unit has a call
''' width.</summary>
Public Class ShortSideFromWidthTests
    Private Shared Function NewWindowset(width As Single, height As Single) As Windowset
        Dim ws As New Windowset()
        ws.Dimensions.Add(New Dimension("Overall Frame Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = "Overall Frame Width", .Value = width, .Visible = True})
        ws.Dimensions.Add(New Dimension("Overall Frame Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.BackendName = "Overall Frame Height", .Value = height, .Visible = True})
        ws.Dimensions.Add(New Dimension("Overall Frame Short Side", MeasurementTypes.ShortSide, QuestionTypes.FreeNumeric) With {.BackendName = "Overall Frame Short Side", .Value = 0, .Visible = True})
        ws.Dimensions.Add(New Dimension("Overall Frame Radius", MeasurementTypes.Radius, QuestionTypes.FreeNumeric) With {.BackendName = "Overall Frame Radius", .Value = 0, .Visible = True})
        Dim w As New Window()
        w.Dimensions.Add(New Dimension("Call Width", MeasurementTypes.CalloutWidth, QuestionTypes.FreeNumeric) With {.BackendName = "Call Width", .Value = width, .Visible = True})
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Return ws
    End Function

    <Fact>
    Public Sub FillGothicEyebrowAboveSpringline_TakesEachWidthBandsShortSide()
        Dim logic As Object = PKChainTests.LoadPK(215, "WindowDimensionLogic")
        ' width, height, short side: the bands either side of 43.3125 and 45.3125, under 84 high and above
        For Each c In {({42.0F, 70.0F, 23.75F}), ({44.0F, 70.0F, 19.875F}), ({44.0F, 90.0F, 43.875F}), ({46.0F, 70.0F, 19.125F})}
            Dim ws = NewWindowset(c(0), c(1))
            logic.FillGothicEyebrowAboveSpringline(ws)
            Assert.Equal(c(2), ws.Dimensions("Overall Frame Short Side").Value)
        Next
    End Sub
End Class
