Imports WeltaRia
Imports Xunit

''' <summary>150's Library (window shapes and their functions) sizing bay and hexagon window sets the test builds.</summary>
Public Class BayAndHexagonSizingTests
    Private Shared Function NumericDimension(name As String, value As Single) As Dimension
        Return New Dimension(name, MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = name, .DisplayName = name, .Value = value, .Visible = True}
    End Function

    Private Shared Function NewWindow(width As Single, height As Single) As Window
        Dim w As New Window()
        w.Dimensions.Add(NumericDimension("Frame Width", width))
        w.Dimensions.Add(NumericDimension("Frame Height", height))
        Return w
    End Function

    Private Shared Sub AddWindow(ws As Windowset, w As Window)
        ws.Windows.Add(w)
        w.ParentWindowset = ws
    End Sub

    <Fact>
    Public Sub BayFourWide_WidthOrOtherSizeChanged_FlankersAndBothCentresShareTheOpenings()
        Dim library As New WeltaRia.Library.Library()
        Dim cos30 = Math.Cos(Math.PI / 6)
        Dim ws As New Windowset() With {.DisplayName = "Bay", .NumberWide = 4}
        ws.Dimensions.Add(NumericDimension("Overall Frame Width", 96))
        ws.Dimensions.Add(NumericDimension("Angle Of Deflection", 30))
        ws.Dimensions.Add(NumericDimension("Flanker Width", 0))
        ws.Dimensions.Add(NumericDimension("Center Width", 0))

        ' 96 of openings: the two centres take half, 24 each, and each flanker opens a quarter
        library.CSAfterWindowSetDimensionChangeLogic(ws.Dimensions("Overall Frame Width"), ws.Dimensions("Overall Frame Width"), ws)
        Assert.Equal(24.0, ws.Dimensions("Center Width").Value, 3)
        Assert.Equal(24 / cos30, ws.Dimensions("Flanker Width").Value, 3)

        ' flankers of 40 open 40 * cos 30 each, and the two centres share the rest
        ws.Dimensions("Flanker Width").Value = 40
        library.CSAfterWindowSetDimensionChangeLogic(ws.Dimensions("Angle Of Deflection"), ws.Dimensions("Angle Of Deflection"), ws)
        Assert.Equal((96 - 2 * 40 * cos30) / 2, ws.Dimensions("Center Width").Value, 3)
    End Sub

    <Fact>
    Public Sub BayOverallWidth_GrowSizeSetOfOneWindow_ReturnsNoWidth()
        Dim library As New WeltaRia.Library.Library()
        Dim ws As New Windowset() With {.DisplayName = "Bay", .WSID = 1030, .NumberWide = 1}
        ws.Dimensions.Add(NumericDimension("Overall Frame Width", 36))
        ws.Dimensions.Add(NumericDimension("Angle Of Deflection", 30))
        ws.GrowSize = True
        AddWindow(ws, NewWindow(36, 48))

        Assert.Equal(0.0F, library.CSgetBayBowOverallWidth(ws, TipToTipTypes.None))
    End Sub

    <Fact>
    Public Sub BayProjection_At45Degrees_UsesTheSineOf45()
        Dim library As New WeltaRia.Library.Library()
        Dim ws As New Windowset() With {.DisplayName = "Bay", .WSID = 1030, .NumberWide = 3}
        Dim angle As New Dimension("Angle Of Deflection", MeasurementTypes.Width, QuestionTypes.Standard) With {.BackendName = "Angle Of Deflection", .Visible = True}
        For Each degrees In {30.0F, 45.0F}
            angle.Answers.Add(New Answer(CStr(degrees)) With {.BackendName = CStr(degrees), .FloatValue = degrees, .Visible = True})
        Next
        angle.CurrentAnswer = angle.Answers("45")
        ws.Dimensions.Add(angle)
        For Each width In {24.0F, 48.0F, 24.0F}
            AddWindow(ws, NewWindow(width, 60))
        Next

        ' a side of 24 projects 24 * sin 45 + 3.4595
        Assert.Equal(24 * 0.707106781 + 3.4595, library.CSgetBayBowProjection(ws), 3)
    End Sub

    <Fact>
    Public Sub Hexagon_HeightEntered_KeepsTheHeightAndWidensTheFrame()
        Dim library As New WeltaRia.Library.Library()
        Dim ws As New Windowset()
        ws.Dimensions.Add(NumericDimension("Overall Frame Width", 92.376F))
        ws.Dimensions.Add(NumericDimension("Overall Frame Height", 80))
        AddWindow(ws, NewWindow(92.376F, 80))

        Dim height = ws.Dimensions("Overall Frame Height")
        Dim old = DirectCast(height.Clone(), Dimension)
        height.Value = 100
        library.DimensionChangeLogicHexagon(height, old, ws)

        Assert.Equal(100.0F, height.Value, 3)
        Assert.Equal(115.47F, ws.Dimensions("Overall Frame Width").Value, 2)
        Assert.Equal(100.0F, ws.Windows(0).Dimensions("Frame Height").Value, 3)
    End Sub
End Class
