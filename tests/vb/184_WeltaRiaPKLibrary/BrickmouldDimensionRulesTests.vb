' Builds questions, question groups and a one-window-set common in code, loads the brickmould
' calculator through BrickmouldDimensionCalculatorTests.LoadCalculator, and calls its
' configuration-wide rules late-bound on that common. Each test puts a sidelite beside a steel
' door, before the door in one test and after it in the other, so the order of units handed to
' NewCommon is part of what each test checks.
Imports WeltaRia
Imports Xunit

''' <summary>184's BrickmouldDimensionCalculator (008's chain on PK210), built as library\PKBrickmouldDimensionCalculator.dll
''' beside the other PK libraries: its configuration-wide rules run on the units of a common the test builds.</summary>
Public Class BrickmouldDimensionRulesTests
    ''' <summary>A question with its answers, the first current.</summary>
    Private Shared Function Q(name As String, ParamArray answers As String()) As Question
        Dim qn As New Question() With {.BackendName = name, .DisplayName = name, .Visible = True}
        For Each a In answers
            qn.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True})
        Next
        ' The first answer is read without a check, so every caller passes at least one.
        qn.CurrentAnswer = qn.Answers(0)
        Return qn
    End Function

    ''' <summary>A free numeric question holding that value.</summary>
    Private Shared Function Num(name As String, value As Single) As Question
        ' Holds its value in CurrentFloatValue with no answer list, and the tests read results
        ' back from that same property.
        Return New Question() With {.BackendName = name, .DisplayName = name, .Visible = True, .CurrentFloatValue = value}
    End Function

    Private Shared Function Group(name As String, ParamArray questions As Question()) As QuestionGroup
        Dim g As New QuestionGroup(name) With {.BackendName = name}
        For Each qn In questions
            g.Questions.Add(qn)
        Next
        Return g
    End Function

    ''' <summary>A common of one window set holding these units in this order.</summary>
    Private Shared Function NewCommon(ParamArray units As Window()) As VSACommon
        Dim common As New VSACommon()
        Dim ws As New Windowset()
        For Each unit In units
            ws.Windows.Add(unit)
            ' Each unit is linked both ways: it sits in the window set and points back to the
            ' common.
            unit.ParentCommon = common
        Next
        common.WindowSets.Add(ws)
        Return common
    End Function

    <Fact>
    Public Sub BrickmouldCut_IsSetOnTheDoor_ThoughTheSideliteBeforeItHasNoBrickmouldQuestions()
        Dim calculator As Object = BrickmouldDimensionCalculatorTests.LoadCalculator()
        ' The sidelite has no question groups at all, and it comes first in the common.
        Dim sidelite As New Window() With {.ProductType = ProductTypes.Sidelite}
        Dim door As New Window() With {.ProductType = ProductTypes.AmSteel}
        door.QuestionGroups.Add(Group("Unit Type", Q("Swing Orientation", "Inswing")))
        door.QuestionGroups.Add(Group("Frame", Q("Brickmould or Nail Fin", "Brickmould"),
                                      Num("Brickmould Width (tip to tip)", 40), Num("Brickmould Height (tip to tip)", 82.5F),
                                      Num("Brickmould Width (Cut)", 0), Num("Brickmould Height (Cut)", 0)))
        ' Both cut questions start at 0, so the asserted values can only come from the rule.
        calculator.SetBrickmouldDimensionCut(NewCommon(sidelite, door))

        ' no extended sill: the cut sizes are the tip-to-tip sizes
        Assert.Equal(40.0F, door.QuestionGroups("Frame").Questions("Brickmould Width (Cut)").CurrentFloatValue)
        Assert.Equal(82.5F, door.QuestionGroups("Frame").Questions("Brickmould Height (Cut)").CurrentFloatValue)
    End Sub

    <Fact>
    Public Sub DesignCollectionSlab_IsFound_InADoorWithASideliteAfterIt()
        Dim calculator As Object = BrickmouldDimensionCalculatorTests.LoadCalculator()
        Dim door As New Window() With {.ProductType = ProductTypes.AmSteel}
        ' Only the door holds the Mundo Slab style; the sidelite after it answers Flush.
        door.QuestionGroups.Add(Group("Door Panel", Q("Steel Slab Style", "Mundo Slab")))
        Dim sidelite As New Window() With {.ProductType = ProductTypes.Sidelite}
        sidelite.QuestionGroups.Add(Group("Door Panel", Q("Steel Slab Style", "Flush")))

        Assert.True(calculator.HasNovatechDesignCollectionSlab(NewCommon(door, sidelite)))
    End Sub
End Class
