Imports WeltaRia
Imports Xunit

''' <summary>PK220's drawing logic (142's NonCS_DrawingLogic), loaded through TelvoTia as the configurator loads it.</summary>
Public Class DrawingLogicTests
    ' Runs a PK220 sub that takes a window and the drawing information (PK1's structure) by reference, with a new
    ' parameter list and the product type and parametric name set, and hands back the information as the sub left it.
    Private Shared Function RunWithInfo(drawing As Object, subName As String, unit As AWindow, productType As ProductTypes,
                                        parametricName As String) As ValueType
        Dim method = drawing.GetType().GetMethod(subName)
        Dim info = DirectCast(Activator.CreateInstance(method.GetParameters()(1).ParameterType.GetElementType()), ValueType)
        info.GetType().GetField("Parameters").SetValue(info, Activator.CreateInstance(info.GetType().GetField("Parameters").FieldType))
        info.GetType().GetField("ProductType").SetValue(info, productType)
        info.GetType().GetField("ParametricName").SetValue(info, parametricName)
        Dim args() As Object = {unit, info}
        method.Invoke(drawing, args)
        Return DirectCast(args(1), ValueType)
    End Function

    Private Shared Function Field(info As ValueType, name As String) As Object
        Return info.GetType().GetField(name).GetValue(info)
    End Function

    <Fact>
    Public Sub PK220_GetImageRegionParameters_GivesTheGroupItsSmallestStartXAndStartY()
        Dim drawing As Object = PKChainTests.LoadPK(220, "WindowDrawing")
        Dim group As New WindowGroup()
        Dim unit As New Window() With {.ProductType = ProductTypes.Casement}
        For Each start In {New System.Drawing.PointF(10, 50), New System.Drawing.PointF(30, 20)}
            Dim ws As New Windowset() With {.StartX = start.X, .StartY = start.Y, .ParentWindowGroup = group}
            group.WindowSets.Add(ws)
            If unit.ParentWindowset Is Nothing Then unit.ParentWindowset = ws
        Next

        Dim info = RunWithInfo(drawing, "GetImageRegionParameters", unit, ProductTypes.Casement, "ImageRegion")
        Dim parameters As Object = Field(info, "Parameters")
        Assert.Equal(10.0F, CSng(parameters("Window Group StartX").FloatValue))
        Assert.Equal(20.0F, CSng(parameters("Window Group StartY").FloatValue))
    End Sub

    <Fact>
    Public Sub PK220_GetGlassCount_CountsOnePanePerSlabForAnEntryDoorGroupWithoutOffsets()
        Dim drawing As Object = PKChainTests.LoadPK(220, "WindowDrawing")
        Dim door As New Window() With {.ProductType = ProductTypes.DoubleEntryDoor, .EntryDoorGroupID = 3}
        door.DataAccess = New DoorDataAccess("GetEntryDoorSlabGlassOffsetGroup", New EntryDoorSlabGlassOffsetGroup() With {.ID = 3, .Offsets = New EntryDoorSlabGlassOffsetList()}).Access

        Dim info = RunWithInfo(drawing, "GetGlassCount", door, ProductTypes.DoubleEntryDoor, "Rectangle")
        ' two slabs, one pane each
        Assert.Equal(2, CInt(Field(info, "GlassCount")))
    End Sub

    <Fact>
    Public Sub PK220_CrossSectionDetailsEqual_MatchesTwoDetailsWhosePanelsAnswerAlike()
        Dim drawing As Object = PKChainTests.LoadPK(220, "WindowDrawing")
        ' two details across a left and a right panel of different widths, alike panel by panel
        Dim first = CrossSection(drawing, Panel(10), Panel(20))
        Dim second = CrossSection(drawing, Panel(10), Panel(20))

        Assert.True(CBool(drawing.CrossSectionDetailsEqual(first, second, New List(Of SubUnitTypes) From {SubUnitTypes.Panel})))
    End Sub

    Private Shared Function Panel(width As Single) As Window
        Dim unit As New Window() With {.SubUnitType = SubUnitTypes.Panel}
        Dim group As New QuestionGroup("Panel") With {.BackendName = "Panel"}
        group.Questions.Add(New Question() With {.BackendName = "Panel Width", .QuestionType = QuestionTypes.FloatText, .CurrentFloatValue = width})
        unit.QuestionGroups.Add(group)
        Return unit
    End Function

    ' A cross section detail (142's) across the sub-units, detected by a horizontal line.
    Private Shared Function CrossSection(drawing As Object, ParamArray subUnits As Window()) As Object
        Dim detail As Object = Activator.CreateInstance(drawing.GetType().Assembly.GetType("WeltaRia.PKLibrary.NonCS_DrawingLogic+CrossSectionDetail"))
        For Each unit In subUnits
            detail.AssociatedSubUnits.Add(unit)
            detail.AssociatedSubUnitTypes.Add(unit.SubUnitType)
        Next
        Dim line As Object = New WeltaRia.PKLibrary.LineComponent()
        Dim pointType As Type = line.GetType().GetProperty("StartPoint").PropertyType
        line.StartPoint = Activator.CreateInstance(pointType, 0.0R, 5.0R)
        line.EndPoint = Activator.CreateInstance(pointType, 30.0R, 5.0R)
        detail.DetectionComponent = line
        Return detail
    End Function
End Class
