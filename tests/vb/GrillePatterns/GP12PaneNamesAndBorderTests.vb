Imports WeltaRia
Imports Xunit

' Pattern 12 as the configurator loads it, on plain sashes.
Public Class GP12PaneNamesAndBorderTests
    ''' <summary>A list question whose answers carry the numbers 0 to 10, its first answer current.</summary>
    Private Shared Function Numbers(name As String) As Question
        Return GP13BringThroughTests.Numbers(name, 10, 0)
    End Function

    Private Shared Function Q(name As String, value As Single, ParamArray answers As String()) As Question
        Return GrillePatternTests.Q(name, value, answers)
    End Function

    ''' <summary>Pattern 12 with the questions its data gives it; it adds the specify questions itself.</summary>
    Private Shared Function NewPattern12(f As TelvoTia) As clsGrillePattern
        Dim gp = DirectCast(f.GetObject("grillepattern", "12", "com.asicode://paradigmplus//GrillePattern//12", 0), clsGrillePattern)
        gp.GPI = 12
        For Each qn In {Q("Grille Division Type", 0, "Typical", "Custom", "Custom Specify", "None"),
                        Q("Pattern Configuration", 0, "Standard", "Ladder", "Border", "Closed Hub", "Solid Hub", "Open Hub", "Split Hub"),
                        Numbers("Number Wide"), Numbers("Number High"), Numbers("Number of Radius Bars"), Numbers("Number of Spokes"),
                        Q("Horizontal Bars", 0, "N/A", "Top & Bottom"), Q("Vertical Bars", 0, "N/A", "Left & Right"),
                        Q("Bring Horizontal Bars Through", 0, "No", "Yes"), Q("Bring Vertical Bars Through", 0, "No", "Yes", "Custom Aligned"),
                        Q("Custom Specify Type", 0, "Daylight Opening", "CL Coordinates from OS Glass (Baseline)"),
                        Q("Custom Specify Direction", 0, "Left to Right, Bottom to Top", "Left to Right, Top to Bottom"),
                        Q("Lower Rectangle Specify Type", 0, "Daylight Opening"), Q("Pattern Limitations", 0),
                        Q("Number of Lites", 0), Q("Number of Rectangle Lites", 0), Q("Number of Radius Lites", 0)}
            gp.Questions.Add(qn)
        Next
        Return gp
    End Function

    <Fact>
    Public Sub ThreePanesListedRightToLeft_AreNamedWhereTheyStand()
        Dim f = GrillePatternTests.NewFactory()
        Dim gp = NewPattern12(f)
        Dim w = GrillePatternTests.NewSash(f, gp)
        w.WindowType = WindowTypes.Rectangle
        ' three panes in a row, listed from the right
        w.glass.Clear()
        For Each x In {70.0F, 40.0F, 10.0F}
            w.glass.Add(New Glass With {.StartX = x, .StartY = 5, .Width = 25, .Height = 40, .DOStartX = x, .DOStartY = 5, .DOWidth = 25, .DOHeight = 40, .GlassShape = WindowTypes.Rectangle})
        Next
        Dim da As New GrilleDataAccess(gp)
        w.DataAccess = da.Access
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        gp.grilleEngine.LibraryObject = library
        gp.grilleEngine.SetupSteps()

        gp.Initialize()

        Assert.Equal({"Right Grille Division Type", "Center Grille Division Type", "Left Grille Division Type"},
                     w.glass.Cast(Of Glass)().Select(Function(g) g.Questions("Grille Division Type").DisplayName).ToArray())
    End Sub
    <Fact>
    Public Sub BorderWithOneHorizontalBar_KeepsItsBarUnfixed()
        Dim f = GrillePatternTests.NewFactory()
        Dim gp = NewPattern12(f)
        Dim w = GrillePatternTests.NewSash(f, gp)
        w.WindowType = WindowTypes.Rectangle
        w.glass(0).GlassShape = WindowTypes.Rectangle
        Dim da As New GrilleDataAccess(gp)
        w.DataAccess = da.Access
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        gp.grilleEngine.LibraryObject = library
        gp.grilleEngine.SetupSteps()
        gp.Initialize()

        ' a border grid one bar high: with fewer than three bars none is a border bar, as across
        Dim g = w.glass(0)
        For Each a In {New With {.Q = "Grille Division Type", .A = "Custom"}, New With {.Q = "Pattern Configuration", .A = "Border"},
                       New With {.Q = "Number Wide", .A = "1"}, New With {.Q = "Number High", .A = "1"}}
            g.Questions(a.Q).CurrentAnswer = g.Questions(a.Q).Answers(a.A)
        Next
        gp.ApplyLayout()

        Assert.Equal({"False", "False"}, {g.Questions("Vertical Changed 1").CurrentStringValue, g.Questions("Horizontal Changed 1").CurrentStringValue})
    End Sub
End Class
