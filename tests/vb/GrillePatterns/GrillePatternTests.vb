Imports System.IO
Imports WeltaRia
Imports Xunit

' The grille patterns, the grille engine, the wrapping and the window group as the configurator
' reaches them: TelvoTia loads each from its folder under <configurator>\PK<version>\ by file name.
Public Class GrillePatternTests
    ''' <summary>bin\Configurators\PP\PP1\PK1 of the checkout that holds the test assembly (or the working folder).</summary>
    Friend Shared Function PkFolder() As String
        For Each start In {Path.GetDirectoryName(GetType(GrillePatternTests).Assembly.Location), Environment.CurrentDirectory}
            Dim d = New DirectoryInfo(start)
            While d IsNot Nothing
                Dim pk = Path.Combine(d.FullName, "bin", "Configurators", "PP", "PP1", "PK1")
                If Directory.Exists(pk) Then Return pk
                d = d.Parent
            End While
        Next
        Throw New DirectoryNotFoundException("bin/Configurators/PP/PP1/PK1")
    End Function

    ''' <summary>The class factory as the configurator sets it up for compiled (VB.NET) PK DLLs, without version information.</summary>
    Friend Shared Function NewFactory() As TelvoTia
        Dim f As New TelvoTia()
        f.Initialize(False, Nothing, PkFolder(), Nothing, Path.GetDirectoryName(PkFolder()), Nothing, CompiledPKDLLTypes.VBNET, Nothing, Nothing,
                     1, False, False, Nothing, False, False, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
        Return f
    End Function

    <Fact>
    Public Sub Loader_FindsEachPlugInByTheFileNameItAsksFor()
        Dim f = NewFactory()
        For Each n In {1, 2, 3, 5, 10, 11, 12, 13, 15, 20, 25}
            Dim gp = DirectCast(f.GetObject("grillepattern", n.ToString(), "com.asicode://paradigmplus//GrillePattern//" & n, 0), clsGrillePattern)
            Assert.Equal("WeltaRia.GrillePattern.GP" & n, gp.GetType().FullName)
        Next
        Assert.Equal("WeltaRia.GrilleEngine.VSAGrilleEngine", f.GetObject("grilleengine", "", 0).GetType().FullName)
        Assert.IsAssignableFrom(Of MIREVELWrapping)(f.GetObject("mullwindowgroup", "1", 0))
        Dim failed As Exception = Nothing
        Assert.IsAssignableFrom(Of WeltaRia.WindowGroup)(f.GetObject("windowgroup", 0, failed))
        Assert.Null(failed)
        Assert.IsAssignableFrom(Of Window)(f.GetObject("window", "1", "com.asicode://paradigmplus//Window//1", 0))
        ' a pattern no DLL holds
        Assert.ThrowsAny(Of Exception)(Function() f.GetObject("grillepattern", "99", "com.asicode://paradigmplus//GrillePattern//99", 0))
    End Sub

    ''' <summary>A sash of one 30 x 40 glass at (10, 5), its grille application and the engine, as the configurator joins them.</summary>
    Friend Shared Function NewSash(f As TelvoTia, gp As clsGrillePattern) As Window
        Dim w As New Window()
        Dim g As New Glass With {.StartX = 10, .StartY = 5, .Width = 30, .Height = 40, .DOStartX = 10, .DOStartY = 5, .DOWidth = 30, .DOHeight = 40, .GlassShape = WindowTypes.RectangleSingleLite}
        w.glass.Add(g)
        Dim ws As New Windowset() With {.ParentWindowGroup = New WeltaRia.WindowGroup()}
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Dim engine = DirectCast(f.GetObject("grilleengine", "", 0), AGrilleEngine)
        engine.WindowSets.Add(ws)
        engine.Windows.Add(w)
        ' the window hands its engine, grille application and glass on to its pattern
        w.GrilleEngine = engine
        w.Grilleapp = New clsGrilleApp() With {.BarThickness = 1, .MinDistance = 2}
        w.Grillepattern = gp
        Return w
    End Function

    ''' <summary>A question of the pattern as its data gives it: a list with its first answer current, else a number.</summary>
    Friend Shared Function Q(name As String, value As Single, ParamArray answers As String()) As Question
        Dim qn As New Question() With {.BackendName = name, .DisplayName = name, .Visible = True}
        qn.QuestionType = If(answers.Length > 0, QuestionTypes.MultiChoiceText, QuestionTypes.FreeNumeric)
        For Each a In answers
            qn.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True})
        Next
        If answers.Length > 0 Then qn.CurrentAnswer = qn.Answers(0) Else qn.CurrentFloatValue = value
        Return qn
    End Function

    ''' <summary>Pattern 3 (prairie) with the questions its data gives it.</summary>
    Friend Shared Function NewPrairie(f As TelvoTia) As clsGrillePattern
        Dim gp = DirectCast(f.GetObject("grillepattern", "3", "com.asicode://paradigmplus//GrillePattern//3", 0), clsGrillePattern)
        gp.GPI = 3
        For Each qn In {Q("Grille Division Type", 0, "Custom", "None"), Q("Vertical Bars", 0, "Left & Right", "Left Only", "Right Only", "Centered", "None"),
                        Q("Horizontal Bars", 0, "Top & Bottom", "Top Only", "Bottom Only", "Centered", "None"),
                        Q("Grille Bar Spacing", 3), Q("Vertical Bar Daylight Opening", 3), Q("Horizontal Bar Daylight Opening", 3),
                        Q("Bar to Bar Daylight Opening", 3), Q("Number of Lites", 0), Q("Number of Rectangle Lites", 0)}
            gp.Questions.Add(qn)
        Next
        Return gp
    End Function

    <Fact>
    Public Sub Prairie_LaysItsBarsIntoTheSash()
        Dim f = NewFactory()
        Dim gp = NewPrairie(f)
        Dim w = NewSash(f, gp)
        For Each g As Glass In w.glass
            g.Questions = CType(gp.Questions.Clone(), QuestionList)
        Next
        gp.Initialize()
        ' "Custom" with too little room for side bars: the bars go to the centre, a pair of
        ' vertical bars 3 apart about the middle (x = 25), cut at the glass's head and sill
        Dim bars = gp.GrilleBars.Cast(Of GrilleBar)().ToList()
        Assert.Equal("Centered", w.glass(0).Questions("Vertical Bars").CurrentStringValue)
        Assert.Equal({23.5F, 26.5F}, bars.Select(Function(b) b.DrawStartX).ToArray())
        For Each b In bars
            Assert.Equal(GrilleBarTypes.Vertical, b.GrilleBarType)
            Assert.Equal(b.DrawStartX, b.DrawEndX, 3)
            Assert.Equal({5.0F, 45.0F}, {b.DrawStartY, b.DrawEndY}.OrderBy(Function(y) y).Select(Function(y) CSng(Math.Round(y, 3))).ToArray())
            Assert.Equal(2, b.GrilleBarSegments.Count)
        Next

        ' "None": the pattern takes its bars away
        Dim division = w.glass(0).Questions("Grille Division Type")
        division.CurrentAnswer = division.Answers("None")
        gp.ApplyLayout()
        Assert.Empty(gp.GrilleBars)
    End Sub

    <Fact>
    Public Sub Prairie_NumbersEachPanesBarsFromOne()
        Dim f = NewFactory()
        Dim gp = NewPrairie(f)
        gp.Questions.Add(Q("Vertical Specify 1", 0))
        gp.Questions.Add(Q("Vertical Specify 2", 0))
        Dim w = NewSash(f, gp)
        ' two panes side by side, each of two lites, whose bars run up through the pane
        w.glass(0).GlassShape = WindowTypes.RectangleDoubleLite
        w.glass.Add(New Glass With {.StartX = 50, .StartY = 5, .Width = 30, .Height = 40, .DOStartX = 50, .DOStartY = 5, .DOWidth = 30, .DOHeight = 40, .GlassShape = WindowTypes.RectangleDoubleLite})
        For Each g As Glass In w.glass
            g.Questions = CType(gp.Questions.Clone(), QuestionList)
        Next
        gp.Initialize()
        ' each pane keeps the places of its own two centred bars in its own first two specify questions
        For Each pane In {New With {.Glass = w.glass(0), .Bars = {23.5F, 26.5F}}, New With {.Glass = w.glass(1), .Bars = {63.5F, 66.5F}}}
            Assert.Equal(pane.Bars, {pane.Glass.Questions("Vertical Specify 1").CurrentFloatValue, pane.Glass.Questions("Vertical Specify 2").CurrentFloatValue})
        Next
    End Sub

    <Fact>
    Public Sub Engine_AppliesThePatternToTheWindow()
        Dim f = NewFactory()
        Dim gp = NewPrairie(f)
        Dim w = NewSash(f, gp)
        w.Grillepattern = Nothing
        Dim da As New GrilleDataAccess(gp)
        w.DataAccess = da.Access
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        gp.grilleEngine.LibraryObject = library

        ' the window takes its pattern from the data layer, each glass a copy of its questions; the
        ' pattern lays its bars, the engine makes the window its one step, then the PK hook runs
        gp.grilleEngine.ApplyGrillePatternToWindow(w, gp)
        Assert.Same(gp, w.Grillepattern)
        Assert.NotSame(gp.Questions("Vertical Bars"), w.glass(0).Questions("Vertical Bars"))
        Assert.Equal(2, gp.GrilleBars.Count)
        Assert.Equal(1, gp.grilleEngine.Steps.Count)
        Assert.Same(w, gp.grilleEngine.Steps(0).window)
        Assert.Equal("GetGrillePattern:3", da.Calls.First())
        Assert.Equal("AfterGrillePatternChangedLogic", da.Calls.Last())

        ' pattern 0 is no grilles: the window gets no step
        gp.GPI = 0
        gp.grilleEngine.SetupSteps()
        Assert.Empty(gp.grilleEngine.Steps)
    End Sub

    ''' <summary>The dimension lines the wrapping draws, as "text orientation".</summary>
    Private Shared Function DimensionLines(wrap As MIREVELWrapping) As String()
        Dim lines As New List(Of String)
        For Each layer As DorroTo.RenderControl.Primes.LayerContainer In wrap.oPC.oLayers
            For Each dl In layer.oPrimes.OfType(Of DorroTo.RenderControl.Primes.DrawDimensionLine)()
                ' the orientation by its value: its enum's aliases make ToString pick any of a value's names
                Dim orientation = If(dl.Orientation = DorroTo.RenderControl.Primes.DimensionOrientation.Vertical, "Vertical",
                    If(dl.Orientation = DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, "Horizontal", CInt(dl.Orientation).ToString()))
                lines.Add(dl.DimensionText & " " & orientation)
            Next
        Next
        Return lines.ToArray()
    End Function

    <Fact>
    Public Sub Wrapping_DimensionsTheWindow()
        Dim w As New Window()
        For Each d In {New Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.Value = 30.5},
                       New Dimension("Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.Value = 40}}
            w.Dimensions.Add(d)
        Next
        Dim ws As New Windowset()
        ws.Windows.Add(w)
        Dim wrap = DirectCast(NewFactory().GetObject("mullwindowgroup", "1", 0), MIREVELWrapping)
        wrap.QuestionGroups = New QuestionGroupList()
        wrap.Windows = New WindowList()
        wrap.Windows.Add(w)
        wrap.WindowSets = New WindowSetList()
        wrap.WindowSets.Add(ws)

        wrap.DrawMe()
        Assert.Equal({"30.5 Horizontal", "40 Vertical"}, DimensionLines(wrap))

        ' the drawing questions ask for fractions
        Dim drawing As New QuestionGroup("Drawing") With {.BackendName = "Drawing"}
        drawing.Questions.Add(Q("Display Type", 0, "Fraction"))
        wrap.QuestionGroups.Add(drawing)
        wrap.DrawMe()
        Assert.Equal({"30 1/2 Horizontal", "40 Vertical"}, DimensionLines(wrap))
    End Sub

    <Fact>
    Public Sub WindowGroup_PricesEachMullGroupAndHandsItsCustomProcessDown()
        Dim failed As Exception = Nothing
        Dim wg = DirectCast(NewFactory().GetObject("windowgroup", 0, failed), WeltaRia.WindowGroup)
        Dim da As New GrilleDataAccess(Nothing)
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        wg.LibraryObject = library
        ' a mull group whose common has a line with an additional line, and a sub-group with a line of its own
        Dim line As New VSACommon(), extra As New VSACommon(), subLine As New VSACommon()
        Dim group As New MullWindowGroups() With {.CommonDLL = New VSACommon()}
        group.CommonDLL.Children.Add(line)
        line.AdditionalLines.Add(extra)
        Dim subGroup As New MullWindowGroups() With {.CommonDLL = New VSACommon()}
        subGroup.CommonDLL.Children.Add(subLine)
        group.Children.Add(subGroup)
        wg.mullWindowGroups.Add(group)

        wg.CalculateBOM()
        ' only the top group is priced; its flag reaches its lines and the sub-group's lines
        Assert.Equal({"Pricing"}, da.Calls.ToArray())
        Assert.True(line.CustomProcess AndAlso extra.CustomProcess AndAlso subLine.CustomProcess)
        Assert.False(subGroup.CommonDLL.CustomProcess)
    End Sub
End Class
