Imports System.IO
Imports WeltaRia
Imports DorroTo.RenderControl.Primes
Imports Xunit

' The VB parametric shapes (P<moniker>.dll), loaded as the configurator loads them: TelvoTia, set up with the
' configurator's PK folder, opens P + the moniker's last part + .dll from its \p\ folder and creates the class.
Public Class ParametricsTests
    Private Const Moniker As String = "com.asicode://paradigmplus//Parametric//"

    ' <checkout>\bin\Configurators\PP\PP1, found from the test assembly's folder upwards
    Private Shared Function ConfiguratorPath() As String
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1"))
            dir = dir.Parent
        End While
        Return Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1")
    End Function

    ' As the configurator's InitializeClassFactory: the PK location is the configurator path plus PK and the version.
    Private Shared Function NewClassFactory() As TelvoTia
        Dim factory As New TelvoTia()
        factory.Initialize(False, Nothing, ConfiguratorPath() & "\PK1", Nothing, ConfiguratorPath(), Nothing,
                           CompiledPKDLLTypes.VBNET, Nothing, Nothing, 1, False, False, Nothing, False, False,
                           ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
        Return factory
    End Function

    Private Shared Function Load(className As String) As Parametric
        Return DirectCast(NewClassFactory().GetObject("parametric", className, Moniker & className, 0), Parametric)
    End Function

    Private Shared Function Draw(p As Parametric, ParamArray sizes() As Object) As List(Of String)
        Return DrawLayers(p, sizes).Select(Function(l) l.sLayerName).ToList()
    End Function

    Private Shared Function DrawLayers(p As Parametric, ParamArray sizes() As Object) As List(Of LayerContainer)
        For i = 0 To sizes.Length - 1 Step 2
            p.AddParameter(CStr(sizes(i)), CSng(sizes(i + 1)))
        Next
        Dim layers As New ArrayList
        p.DrawMeLayers(layers)
        Return layers.Cast(Of LayerContainer)().ToList()
    End Function

    <Fact>
    Public Sub EveryParametricDll_LoadsByItsMoniker_AsItsClass()
        Dim dlls = Directory.GetFiles(Path.Combine(ConfiguratorPath(), "PK1", "p"), "P*.dll")
        Assert.True(dlls.Length >= 42)
        For Each dll In dlls
            Dim className = Path.GetFileNameWithoutExtension(dll).Substring(1)
            Dim p = Load(className)
            Assert.Equal("WeltaRia.Parametrics." & className, p.GetType().FullName)
        Next
        Assert.ThrowsAny(Of Exception)(Function() Load("NoSuchShape"))
    End Sub

    <Fact>
    Public Sub ElongatedCircle_DrawsItsFrameGlassAndOpening_ForTheSizeGiven()
        Dim p = Load("ElongatedCircle")
        Dim layers = Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 60, "Frame Height", 20,
                          "Glass Head Offset", 1.5, "Daylight Opening Head Offset from Glass", 0.5)
        Assert.Equal(New String() {"Outside Frame", "Glass", "Daylight Opening"}, layers.ToArray())
        Dim g = p.glass(0)
        Assert.Equal(New Single() {1.5F, 1.5F, 57, 17}, New Single() {g.StartX, g.StartY, g.Width, g.Height})
        Assert.Equal(New Single() {2, 2, 56, 16}, New Single() {g.DOStartX, g.DOStartY, g.DOWidth, g.DOHeight})
        ' the glass outline: end arcs of radius 10 - 1.5 about (10, 10) and (50, 10), joined by its long sides
        Dim arcs = g.GlassSegments.Cast(Of ISegment)().OfType(Of RadiusSegment)().ToList()
        Assert.Equal(New Single() {8.5F, 8.5F}, arcs.Select(Function(a) a.Radius).ToArray())
        Assert.Equal(New Single() {10, 50}, arcs.Select(Function(a) a.CenterX).ToArray())
        Dim sides = g.GlassSegments.Cast(Of ISegment)().OfType(Of LineSegment)().ToList()
        Assert.Equal(New Single() {18.5F, 1.5F}, sides.Select(Function(s) s.StartY).ToArray())
        Assert.Equal(New Single() {40, 40}, sides.Select(Function(s) s.Length).ToArray())
    End Sub

    ' The shapes draw any size they are given; the one they refuse is a glass corner below its minimum radius.
    <Fact>
    Public Sub Quattrefoil_RefusesAGlassCornerBelowItsMinimum_ButNotTheOpenings()
        Dim p = Load("Quattrefoil")
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 48, "Rectangle Width", 20, "Frame Radius", 10,
             "Frame Inside Radius", 1, "Minimum Glass Radius", 3, "Glass Head Offset", 1,
             "Daylight Opening Head Offset from Glass", 0.5)
        Dim radii = Function(segments As SegmentList) segments.Cast(Of ISegment)().OfType(Of RadiusSegment)().
            Select(Function(a) a.Radius).Distinct().OrderBy(Function(r) r).ToArray()
        ' the glass's corners: 1 + 1 is below 3, so 3; its head arcs 10 - 1. The opening's keep 1 + 1.5 and 10 - 1.5.
        Assert.Equal(New Single() {3, 9}, radii(p.glass(0).GlassSegments))
        Assert.Equal(New Single() {2.5F, 8.5F}, radii(p.glass(0).DOSegments))
    End Sub

    ' Drawn away from the origin, the shape is the same outline moved by its start: the quarter outline is turned about
    ' the frame's own corner, not about the drawing's origin.
    <Fact>
    Public Sub Quattrefoil_DrawnAwayFromTheOrigin_IsTheSameOutlineMoved()
        Dim outline = Function(startX As Integer, startY As Integer)
                          Dim p = Load("Quattrefoil")
                          Draw(p, "StartX", startX, "StartY", startY, "Frame Width", 48, "Rectangle Width", 20,
                               "Frame Radius", 10, "Frame Inside Radius", 1, "Glass Head Offset", 1)
                          Return p.glass(0).GlassSegments.Cast(Of ISegment)().Select(
                              Function(s) If(TypeOf s Is LineSegment,
                                             New Single() {DirectCast(s, LineSegment).StartX, DirectCast(s, LineSegment).StartY},
                                             New Single() {DirectCast(s, RadiusSegment).CenterX, DirectCast(s, RadiusSegment).CenterY})).ToList()
                      End Function
        Dim atOrigin = outline(0, 0)
        Dim moved = outline(100, 50)
        Assert.Equal(atOrigin.Count, moved.Count)
        For i = 0 To atOrigin.Count - 1
            Assert.Equal(atOrigin(i)(0) + 100, moved(i)(0), 3)
            Assert.Equal(atOrigin(i)(1) + 50, moved(i)(1), 3)
        Next
    End Sub

    ' A slider split by a daylight percent measured from the right: the right pane's daylight opening takes that share
    ' of the daylight width. A pane with no offsets of its own is not glazed, and the shape draws again on the glass it
    ' keeps.
    <Fact>
    Public Sub Slider_SplitsAtTheDaylightPercent_AndDrawsAgainWithOnlyItsRightPaneGlazed()
        Dim p = Load("Slider")
        p.AddParameter("Operation", "XO")
        p.AddParameter("Proportion Type", "Daylight Percent")
        For Each edge In {"Sill", "Side", "Interlock", "Head"}
            p.AddParameter("Glass Fixed " & edge & " Offset", 1.0F)
            p.AddParameter("Daylight Opening Fixed " & edge & " Offset from Glass", 0.5F)
        Next
        Draw(p, "StartX", 0, "StartY", 0, "Frame Width", 100, "Frame Height", 50, "Proportion", 0.25)
        p.DrawMeLayers(New ArrayList)

        ' the daylight width is 100 less the right pane's side offsets 1 + 1 and 0.5 + 0.5: 97, a quarter of it 24.25
        Assert.Single(p.glass)
        Dim g = p.glass(0)
        Assert.Equal(New Single() {73.75F, 25.25F}, New Single() {g.StartX, g.Width})
        Assert.Equal(New Single() {74.25F, 24.25F}, New Single() {g.DOStartX, g.DOWidth})
    End Sub

    ' A French eyebrow drawn away from the origin: its glass starts at the start plus the glass offset, and each layer is
    ' drawn once.
    <Fact>
    Public Sub EyebrowFrench_DrawnAwayFromTheOrigin_PlacesItsGlassOnceAtTheStart()
        Dim p = Load("EyebrowFrench")
        p.AddParameter("Operation", "XO")
        p.AddParameter("Proportion Type", "Proportion Left")
        For Each edge In {"Sill", "Side", "Interlock", "Head"}
            p.AddParameter("Glass Fixed " & edge & " Offset", 1.0F)
            p.AddParameter("Daylight Opening Fixed " & edge & " Offset from Glass", 0.5F)
        Next
        Dim layers = Draw(p, "StartX", 100, "StartY", 50, "Frame Width", 96, "Frame Height", 50, "Frame Radius", 60,
                          "Frame X-Axis", 0, "Proportion", 48)
        Assert.Equal(New String() {"Outside Frame", "Glass", "Daylight Opening"}, layers.ToArray())
        ' the left glass's frame side rises from (100 + 1, 50 + 1), its opening's from (101 + 0.5, 51 + 0.5)
        Dim side = DirectCast(p.glass(0).GlassSegments(0), LineSegment)
        Assert.Equal(New Single() {101, 51}, New Single() {side.StartX, side.StartY})
        Dim doSide = DirectCast(p.glass(0).DOSegments(0), LineSegment)
        Assert.Equal(New Single() {101.5F, 51.5F}, New Single() {doSide.StartX, doSide.StartY})
    End Sub
End Class
