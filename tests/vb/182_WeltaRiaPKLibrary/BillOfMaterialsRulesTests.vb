Imports WeltaRia
Imports Xunit

''' <summary>Rules of the bill of materials PK library (PK240.dll, loaded through TelvoTia) that the BOM conditions call
''' by name on the windows of a unit.</summary>
Public Class BillOfMaterialsRulesTests
    ''' <summary>A window of that series whose call widths 4' and 6' are 48 and 72 inches, with the frame width given and
    ''' the operating panel answered.</summary>
    Private Shared Function PanelWindow(seriesID As Integer, frameWidth As Single, operatingPanel As String) As Window
        Dim w As New Window() With {.SeriesID = seriesID}
        Dim callWidth As New Dimension() With {.BackendName = "Call Width", .Answers = New AnswerList()}
        callWidth.Answers.Add(New Answer() With {.DisplayName = "4'0""", .FloatValue = 48, .Visible = True})
        callWidth.Answers.Add(New Answer() With {.DisplayName = "6'0""", .FloatValue = 72, .Visible = True})
        w.Dimensions.Add(callWidth)
        w.Dimensions.Add(New Dimension() With {.BackendName = "Frame Width", .Value = frameWidth})
        w.QuestionGroups.Add(Answered("Unit Type", "Operating Panel (Exterior View)", operatingPanel))
        Return w
    End Function

    Private Shared Function Answered(group As String, question As String, answer As String) As QuestionGroup
        Dim g As New QuestionGroup(group) With {.BackendName = group}
        Dim q As New Question() With {.BackendName = question, .Visible = True}
        q.Answers.Add(New Answer() With {.BackendName = answer})
        q.CurrentAnswer = q.Answers(0)
        g.Questions.Add(q)
        Return g
    End Function

    <Fact>
    Public Sub CallFrameWidthRule_AddsTheCaulToACenterPanel_ButRefusesACallWidthTheWindowDoesNotOffer()
        Dim bom As Object = PKChainTests.LoadPK(240, "BillOfMaterials")
        ' series 4 adds 1 7/16 for the caul: 73 lies within 4'-6' (49.4375 to 73.4375)
        Assert.True(CBool(bom.isCallFrameWidth("4-6", PanelWindow(4, 73, "Center Panel Operating Left"))))
        ' no 7' answer: the interval cannot be checked, whatever the caul
        Assert.False(CBool(bom.isCallFrameWidth("4-7", PanelWindow(4, 80, "Center Panel Operating Left"))))
    End Sub

    <Fact>
    Public Sub NovatechSlabCondition_FindsTheSlab_WhenAnotherSlabFollowsIt()
        Dim bom As Object = PKChainTests.LoadPK(240, "BillOfMaterials")
        Dim ws As New Windowset()
        Dim common As New VSACommon()
        For Each style In {"Mundo Slab", "Flush"}
            Dim w As New Window()
            w.QuestionGroups.Add(Answered("Door Panel", "Steel Slab Style", style))
            ws.Windows.Add(w)
            w.ParentWindowset = ws
            common.Windows.Add(w)
        Next
        common.WindowSets.Add(ws)
        Assert.True(CBool(bom.HasNovatechDesignCollectionSlab(common)))
    End Sub
End Class
