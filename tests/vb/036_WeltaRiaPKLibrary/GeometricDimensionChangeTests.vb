Imports WeltaRia
Imports Xunit

''' <summary>The dimension logic PK library (id 215) changing a shaped windowset's overall sizes, through its
''' shape dispatch (StandardGeometricDimensionChangeLogic), loaded from library\PK215.dll through TelvoTia.</summary>
Public Class GeometricDimensionChangeTests
    Private Shared Function NumericDimension(name As String, value As Single) As Dimension
        Return New Dimension(name, MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = name, .Value = value, .Visible = True}
    End Function

    ''' <summary>A windowset of that shape whose roof pitch entry is answered Yes, with a rise of 6 over a run of 12.</summary>
    Private Shared Function PitchedWindowset(shape As WindowTypes, width As Single, height As Single, shortSide As Single, headLength As Single) As Windowset
        Dim ws As New Windowset() With {.Shape = shape}
        ws.Dimensions.Add(NumericDimension("Overall Frame Width", width))
        ws.Dimensions.Add(NumericDimension("Overall Frame Height", height))
        ws.Dimensions.Add(NumericDimension("Overall Frame Short Side", shortSide))
        ws.Dimensions.Add(NumericDimension("Overall Frame Head Length", headLength))
        ws.Dimensions.Add(NumericDimension("Roof Pitch Rise", 6))
        ws.Dimensions.Add(NumericDimension("Roof Pitch Run", 12))
        Dim entry As New Dimension("Roof Pitch Entry", MeasurementTypes.Width, QuestionTypes.Standard) With {.BackendName = "Roof Pitch Entry", .Visible = True}
        For Each a In {"No", "Yes"}
            entry.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True})
        Next
        entry.CurrentAnswer = entry.Answers("Yes")
        ws.Dimensions.Add(entry)
        Return ws
    End Function

    Private Shared Sub Change(logic As Object, ws As Windowset, name As String, value As Single)
        Dim changed = ws.Dimensions(name)
        Dim old = DirectCast(changed.Clone(), Dimension)
        changed.Value = value
        logic.StandardGeometricDimensionChangeLogic(changed, old, ws)
    End Sub

    <Fact>
    Public Sub DoubleClipCorner_WidthNarrowerThanBothSlopes_RaisesTheShortSideInsteadOfANegativeHead()
        Dim logic As Object = PKChainTests.LoadPK(215, "WindowDimensionLogic")
        ' 60 wide, 40 high, short side 30: each slope runs 20 (a rise of 10 at 6/12), the head is 20
        Dim ws = PitchedWindowset(WindowTypes.DoubleClipCorner, 60, 40, 30, 20)

        Change(logic, ws, "Overall Frame Width", 30)

        ' the head stays, the two slopes shrink to 5 each, rising 2.5: the short side becomes 37.5
        Assert.Equal(20.0F, ws.Dimensions("Overall Frame Head Length").Value)
        Assert.Equal(37.5F, ws.Dimensions("Overall Frame Short Side").Value)
    End Sub

    <Fact>
    Public Sub Trapezoid_RunChangedWhileTheWidthIsUnanswered_KeepsTheHeight()
        Dim logic As Object = PKChainTests.LoadPK(215, "WindowDimensionLogic")
        Dim ws = PitchedWindowset(WindowTypes.Trapezoid, 0, 48, 30, 0)

        Change(logic, ws, "Roof Pitch Run", 24)

        Assert.Equal(48.0F, ws.Dimensions("Overall Frame Height").Value)
        Assert.Equal(30.0F, ws.Dimensions("Overall Frame Short Side").Value)
    End Sub
End Class
