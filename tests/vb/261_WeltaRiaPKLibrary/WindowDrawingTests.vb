' Tests PK220's WindowDrawing, loaded with LoadPK and called late-bound, on windows, layers and
' drawing sections built in code. ParametricName fills the ByRef drawing information structure by
' reflection and reads the name back from the argument array. Picture makes a drawing section for
' one unit. RecordingParametric keeps every parameter handed to it and notes whether it was drawn.
' DoorDataAccess is an IDataAccess proxy that returns one given value for one member name and
' empty or default values for the rest, so the drawing code runs without a database.
Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports Xunit

''' <summary>PK220 (142 -> 265 -> 261, WindowDrawing), loaded through TelvoTia as the configurator loads it, drawing
''' windows the test builds.</summary>
Partial Public Class PKChainTests
    <Fact>
    Public Sub PK220_GetParametricName_NamesTheShapeThatDrawsTheWindow()
        Dim drawing As Object = LoadPK(220, "WindowDrawing")
        ' The loaded object is WindowDrawing itself, not a class lower in the chain.
        Assert.Equal("WeltaRia.PKLibrary.WindowDrawing", drawing.GetType().FullName)

        ' the shape's own template (the chain's base), the product's (WindowDrawing), a series', and a shape above all
        Assert.Equal("Octagon", ParametricName(drawing, NewWindow(ProductTypes.Casement), WindowTypes.rtOctagon))
        ' The same octagon shape gets a different name per product, series and shape: QuadSlider's
        ' own, series 20's Thermo, and TruncatedHip, which wins even on a QuadSlider.
        Assert.Equal("QuadSlider", ParametricName(drawing, NewWindow(ProductTypes.QuadSlider), WindowTypes.rtOctagon))
        Dim thermo = NewWindow(ProductTypes.Casement)
        thermo.SeriesID = 20
        Assert.Equal("Thermo", ParametricName(drawing, thermo, WindowTypes.rtOctagon))
        Assert.Equal("TruncatedHip", ParametricName(drawing, NewWindow(ProductTypes.QuadSlider), WindowTypes.TruncatedHip))
    End Sub

    <Fact>
    Public Sub PK220_CommonDrawMe_PutsTheSlabImagesBehindTheGlassImages()
        Dim drawing As Object = LoadPK(220, "WindowDrawing")
        Dim unit = NewWindow(ProductTypes.Casement)
        Dim slab As New LayerContainer("Slab Images"), glass As New LayerContainer("Glass Images"), frame As New LayerContainer("Frame")
        ' Layers go in as slab, glass, frame.
        unit.oPC.AddLayer(slab) : unit.oPC.AddLayer(glass) : unit.oPC.AddLayer(frame)
        ' The frame's draw order is taken before the call, so the test can show it is left alone.
        Dim frameOrder = frame.DrawOrder
        Dim common As New VSACommon()
        common.Windows.Add(unit)

        ' 082's Common.DrawMe hands the common to CommonDrawMe
        drawing.CommonDrawMe(common)
        Assert.True(slab.DrawOrder < glass.DrawOrder)
        Assert.Equal(frameOrder, frame.DrawOrder)
    End Sub

    <Fact>
    Public Sub PK220_FilterAvailableDrawings_ShowsOnePictureForTheUnitsThatShareIt()
        Dim drawing As Object = LoadPK(220, "WindowDrawing")
        Dim upper = NewWindow(ProductTypes.Casement), lower = NewWindow(ProductTypes.Casement), other = NewWindow(ProductTypes.Casement)
        ' Upper has StartY 40 and lower keeps its default; lower's A comes first in the expected
        ' name.
        upper.VisualIndicator = "B" : upper.StartY = 40
        lower.VisualIndicator = "A"
        other.VisualIndicator = "C"
        Dim drawings As New DrawingSectionList()
        ' Both lever pictures share one image name; the knob's differs.
        drawings.Add(Picture("Hardware", "lever.png", lower))
        drawings.Add(Picture("Hardware", "lever.png", upper))
        drawings.Add(Picture("Hardware", "knob.png", other))

        ' The list is filtered in place.
        drawing.FilterAvailableDrawings(drawings)
        ' the two levers are one drawing of both units, named bottom up; the knob stays its own
        Assert.Equal(2, drawings.Count)
        Assert.Equal("A, B", drawings.Single(Function(d) d.ImageName = "lever.png").WindowDisplayString)
        Assert.Equal("C", drawings.Single(Function(d) d.ImageName = "knob.png").WindowDisplayString)
    End Sub

    <Fact>
    Public Sub PK220_BeforeWindowDrawMe_DrawsACustomDrawnDoorThatAsksNoSwingOrientation()
        Dim drawing As Object = LoadPK(220, "WindowDrawing")
        Dim door As New RecordingParametric()
        ' One proxy serves both the drawing and the window, and its GetParametric hands back the
        ' recording door.
        Dim data = New DoorDataAccess(door).Access
        DirectCast(drawing, VSAPKLibrary).DataAccess = data
        ' a vertical pocket bifold is drawn by the custom door drawing; its unit type group asks no swing orientation
        Dim bifold = NewWindow(ProductTypes.VerticalPocketBifold)
        bifold.Dimensions.Add(New Dimension() With {.BackendName = "Width", .MeasurementKind = MeasurementTypes.Width, .QuestionType = QuestionTypes.FreeNumeric, .Value = 36})
        bifold.Dimensions.Add(New Dimension() With {.BackendName = "Height", .MeasurementKind = MeasurementTypes.Height, .QuestionType = QuestionTypes.FreeNumeric, .Value = 80})
        ' The Unit Type group is empty, so there is no Swing Orientation question to read.
        bifold.QuestionGroups.Add(New QuestionGroup("Unit Type") With {.BackendName = "Unit Type"})
        bifold.DataAccess = data

        drawing.BeforeWindowDrawMe(bifold)
        ' the door is drawn, with no swing
        Assert.True(door.Drawn)
        Assert.Equal("", door.Parameters("Swing"))
    End Sub

    <Fact>
    Public Sub PK220_Drawing_AddDimensionParameters_HandsAQuarterCircleItsRadiusPointOffset()
        Dim drawing As Object = LoadPK(220, "WindowDrawing")
        Dim shape = NewWindow(ProductTypes.Casement)
        shape.WindowType = WindowTypes.FTC
        shape.Dimensions.Add(New Dimension() With {.BackendName = "Frame Radius", .Value = 30})
        shape.Dimensions.Add(New Dimension() With {.BackendName = "Frame Short Side", .Value = 12})
        ' The offset of 4 is expected back as the string 4, through RecordingParametric's Single
        ' overload.
        shape.Dimensions.Add(New Dimension() With {.BackendName = "Frame Radius Point Offset", .Value = 4})
        Dim parametric As New RecordingParametric()

        drawing.Drawing_AddDimensionParameters(shape, parametric)
        Assert.Equal("4", parametric.Parameters("Radius Point Offset"))
    End Sub

    ' GetParametricName fills the drawing information (PK1's structure) it is handed by reference; held as a ValueType,
    ' which VB does not copy when it is passed on as an Object.
    Private Shared Function ParametricName(drawing As Object, unit As Window, shape As WindowTypes) As String
        Dim method = drawing.GetType().GetMethod("GetParametricName")
        Dim info = DirectCast(Activator.CreateInstance(method.GetParameters()(1).ParameterType.GetElementType()), ValueType)
        info.GetType().GetField("Shape").SetValue(info, shape)
        info.GetType().GetField("ProductType").SetValue(info, unit.ProductType)
        Dim args() As Object = {unit, info}
        method.Invoke(drawing, args)
        ' The name is read from args(1), where Invoke wrote back the ByRef structure.
        Return CStr(args(1).GetType().GetField("ParametricName").GetValue(args(1)))
    End Function

    Private Shared Function Picture(name As String, imageName As String, unit As Window) As DrawingSection
        ' A 1x1 bitmap gives the section an image.
        Dim section As New DrawingSection(7, name) With {.Image = New System.Drawing.Bitmap(1, 1), .ImageName = imageName}
        section.Windows.Add(unit)
        Return section
    End Function
End Class

''' <summary>A parametric that keeps the parameters handed to it, and whether it was drawn.</summary>
Friend Class RecordingParametric : Inherits Parametric
    ''' <summary>
    ''' Keyed by name, so a parameter given twice keeps its last value.
    ''' </summary>
    Public ReadOnly Parameters As New Dictionary(Of String, String)
    Public Drawn As Boolean

    Public Sub New()
        glass = New GlassList()
    End Sub

    Public Overrides Sub AddParameter(name As String, value As String)
        Parameters(name) = value
    End Sub

    Public Overrides Sub AddParameter(name As String, value As Single)
        ' CStr of a Single, so 4 is stored as 4 and 82.5 as 82.5.
        Parameters(name) = CStr(value)
    End Sub

    ''' <summary>
    ''' Returns an empty list and ignores the layers passed in; only the flag records the call.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef layers As ArrayList) As ArrayList
        Drawn = True
        Return New ArrayList()
    End Function
End Class

''' <summary>A data layer with no data that hands out the door parametric, or the one value given for the member named.</summary>
Friend Class DoorDataAccess : Inherits System.Runtime.Remoting.Proxies.RealProxy
    Private ReadOnly member As String
    Private ReadOnly answer As Object

    Public Sub New(door As Parametric)
        ' With only a door given, the one member answered is GetParametric.
        Me.New("GetParametric", door)
    End Sub

    Public Sub New(member As String, answer As Object)
        MyBase.New(GetType(WeltaRia.Data.IDataAccess))
        Me.member = member
        Me.answer = answer
    End Sub

    Public ReadOnly Property Access As WeltaRia.Data.IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), WeltaRia.Data.IDataAccess)
        End Get
    End Property

    Public Overrides Function Invoke(msg As System.Runtime.Remoting.Messaging.IMessage) As System.Runtime.Remoting.Messaging.IMessage
        Dim c = DirectCast(msg, System.Runtime.Remoting.Messaging.IMethodCallMessage)
        ' The return type decides the fallback value for every other member.
        Dim returns = DirectCast(c.MethodBase, System.Reflection.MethodInfo).ReturnType
        Dim value As Object = Nothing
        ' The named member gets the answer whatever its arguments.
        If c.MethodName = member Then
            value = answer
        ElseIf returns Is GetType(String) Then
            value = ""
        ElseIf returns.IsValueType AndAlso returns IsNot GetType(Void) Then
            ' Other value types get their default, such as 0 or False; Void and reference types
            ' get Nothing.
            value = Activator.CreateInstance(returns)
        End If
        ' No out arguments are returned.
        Return New System.Runtime.Remoting.Messaging.ReturnMessage(value, Nothing, 0, c.LogicalCallContext, c)
    End Function
End Class
