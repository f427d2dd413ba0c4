' Checks that the width solver returns for a sunroom grid whose two rows hold fixed parts of
' unequal width. Also checks that a double hung window takes its top-fixed and bottom-fixed
' operation from the question mapped to its Operation property.
Imports WeltaRia.PKLibrary
Imports Xunit

Public Class AdvancedDrawingParametricTests
    <Fact>
    Public Sub SunroomWidths_WithTwoStackedPartsOfDifferentFixedWidths_SolveWithoutHanging()
        ' Two rows of a two-column sunroom grid, each filled by one part with a fixed width: 100 above, 120 below.
        Dim grid As New ASunroomGridManager
        grid.ColumnCount = 2 : grid.RowCount = 2 : grid.Width = 100
        For row As Integer = 0 To 1
            Dim part As New GenericEUEFParametric
            ' Row 0 gets width 100 and row 1 gets 120, each fixed by the user, so the rows
            ' disagree.
            part.Width = 100 + 20 * row
            part.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
            grid.SetCellADP(row, 0, part) : grid.SetCellADP(row, 1, part)
        Next

        Dim widths As GaussianRow = Nothing
        ' Solving on a background thread lets a hang fail the test after 10 seconds instead of
        ' blocking the run.
        Dim solver As New Threading.Thread(Sub() widths = New ADPEquationManager(grid, grid.GetChildADPs(False), False).SolveWidth())
        solver.IsBackground = True
        solver.Start()
        Assert.True(solver.Join(10000), "SolveWidth did not return")
        Assert.NotNull(widths)
    End Sub

    <Fact>
    Public Sub DoubleHung_TakesTopFixedAndBottomFixedFromTheOperationQuestion()
        Dim question As New WeltaRia.Question("Operation / Venting")
        For Each name In New String() {"Fixed", "Operating", "TopFixed", "BottomFixed"}
            question.Answers.Add(New WeltaRia.Answer(name))
        Next
        Dim window As New DoubleHungParametric
        ' The mapping under the name Operation is what the sync reads when the question changes.
        window.PropertyToQuestion.Add("Operation", question)

        question.CurrentAnswer = question.Answers.Item("TopFixed")
        window.AttemptSyncFromAssignedOnQuestionChanged(question)
        Assert.Equal(DoubleHungParametric.DoubleHungOperations.TopFixed, window.Operation)

        question.CurrentAnswer = question.Answers.Item("BottomFixed")
        window.AttemptSyncFromAssignedOnQuestionChanged(question)
        Assert.Equal(DoubleHungParametric.DoubleHungOperations.BottomFixed, window.Operation)
    End Sub
End Class
