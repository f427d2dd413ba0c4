Imports WeltaRia
Imports Xunit

' Pattern 13 on a sash of two panes side by side: the second pane is offered the first pane's
' horizontal bars to bring through.
Public Class GP13BringThroughTests
    ''' <summary>A list question whose answers carry the numbers 0 to count, its first answer current.</summary>
    Friend Shared Function Numbers(name As String, count As Integer, current As Integer) As Question
        Dim qn As New Question() With {.BackendName = name, .DisplayName = name, .Visible = True, .QuestionType = QuestionTypes.MultiChoiceNumeric}
        For n = 0 To count
            qn.Answers.Add(New Answer(CStr(n)) With {.BackendName = CStr(n), .DisplayName = CStr(n), .StringValue = CStr(n), .FloatValue = n, .Visible = True})
        Next
        qn.CurrentAnswer = qn.Answers(CStr(current))
        Return qn
    End Function

    Private Shared Function Q(name As String, value As Single, ParamArray answers As String()) As Question
        Return GrillePatternTests.Q(name, value, answers)
    End Function

    ''' <summary>Pattern 13 with the questions its data gives it.</summary>
    Private Shared Function NewPattern13(f As TelvoTia) As clsGrillePattern
        Dim gp = DirectCast(f.GetObject("grillepattern", "13", "com.asicode://paradigmplus//GrillePattern//13", 0), clsGrillePattern)
        gp.GPI = 13
        For Each qn In {Q("Grille Division Type", 0, "Typical", "Custom", "Custom Specify", "None"), Q("Hub Type", 0, "Open Hub", "Closed Hub"),
                        Numbers("Number Wide", 10, 2), Numbers("Number High", 10, 2), Numbers("Number of Radius Bars", 10, 0), Numbers("Number of Spokes", 10, 0),
                        Q("Bring Horizontal Bars Through", 0, "Yes", "No"), Q("Bring Vertical Bars Through", 0, "Yes", "No", "Custom Aligned"),
                        Q("Lower Rectangle Pattern", 0, "No", "Yes"), Q("Rectangle Shape Type", 0, "Rectangle"),
                        Q("Custom Specify Type", 0, "Daylight Opening", "CL Coordinates from OS Glass (Baseline)", "Hub(s) Width", "Outside to Outside"),
                        Q("Custom Specify Direction", 0, "Left to Right, Bottom to Top", "Left to Right, Top to Bottom"),
                        Q("Standard", 0, "No", "Yes"), Q("Grille Config String", 0), Q("Pattern Limitations", 0),
                        Q("Number of Lites", 0), Q("Number of Rectangle Lites", 0), Q("Number of Radius Lites", 0), Q("Number of Gothic Lites", 0)}
            gp.Questions.Add(qn)
        Next
        For n = 1 To 10
            For Each name In {"Vertical Specify ", "Horizontal Specify "}
                gp.Questions.Add(Q(name & n, 0))
            Next
            For Each name In {"Vertical Changed ", "Horizontal Changed "}
                gp.Questions.Add(Q(name & n, 0, "False", "True"))
            Next
        Next
        Return gp
    End Function

    ''' <summary>Gives each pane the pattern's questions, joins the data layer and library, and lays the pattern out.</summary>
    Private Shared Sub LayOut(gp As clsGrillePattern, w As Window)
        For Each g As Glass In w.glass
            g.Questions = CType(gp.Questions.Clone(), QuestionList)
        Next
        Dim da As New GrilleDataAccess(gp)
        w.DataAccess = da.Access
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        gp.grilleEngine.LibraryObject = library
        gp.grilleEngine.SetupSteps()

        gp.Initialize()
        gp.ApplyLayout()
    End Sub

    <Fact>
    Public Sub SecondPane_IsOfferedTheFirstPanesHorizontalBars()
        Dim f = GrillePatternTests.NewFactory()
        Dim gp = NewPattern13(f)
        Dim w = GrillePatternTests.NewSash(f, gp)
        w.WindowType = WindowTypes.Square
        w.glass(0).GlassShape = WindowTypes.Square
        w.glass.Add(New Glass With {.StartX = 40, .StartY = 5, .Width = 30, .Height = 40, .DOStartX = 40, .DOStartY = 5, .DOWidth = 30, .DOHeight = 40, .GlassShape = WindowTypes.Square})
        LayOut(gp, w)

        ' two lites high: the first pane gets its middle bar, and the second pane, beside it at the
        ' same height, is offered that bar, brings it through by default and draws it at that height
        Dim through = w.glass(1).Questions("Bring Horizontal Bars Through")
        Assert.True(through.Visible)
        Assert.Equal("Yes", through.CurrentStringValue)
        Dim bars = gp.GrilleBars.Cast(Of GrilleBar)().ToList()
        Assert.Equal({GrilleBarTypes.Horizontal, GrilleBarTypes.Horizontal}, bars.Select(Function(b) b.GrilleBarType).ToArray())
        Assert.Equal({10.0F, 40.0F}, bars.Select(Function(b) b.DrawStartX).ToArray())
        Assert.Equal({25.0F, 25.0F}, bars.Select(Function(b) b.DrawStartY).ToArray())
    End Sub

    ''' <summary>The 30 wide pane at x 10 of a sash of the given type, with one connection point picked at (x, 20).</summary>
    Private Shared Function CustomAlignedOffered(windowType As WindowTypes, x As Single) As Boolean
        Dim f = GrillePatternTests.NewFactory()
        Dim gp = NewPattern13(f)
        Dim w = GrillePatternTests.NewSash(f, gp)
        w.WindowType = windowType
        w.glass(0).GlassShape = WindowTypes.Square
        gp.SelectedConnectionPoints.Add(New WeltaRia.Point(x, 20))
        LayOut(gp, w)
        Return w.glass(0).Questions("Bring Vertical Bars Through").Answers("Custom Aligned").Visible
    End Function

    <Fact>
    Public Sub ConnectionPoints_OfferCustomAlignedBars()
        ' a point at the middle of the pane: one bar there, two lites
        Assert.True(CustomAlignedOffered(WindowTypes.Square, 25))
        ' in a center peak gable a point left of the pane's centre (25) stands for a mirrored
        ' pair of bars, so it is counted against the pane's own start and width
        Assert.True(CustomAlignedOffered(WindowTypes.CenterPeakGable, 17))
    End Sub
End Class
