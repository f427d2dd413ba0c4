Imports System.IO
Imports WeltaRia
Imports Xunit

''' <summary>The bill of materials PK library (PK240.dll) as the configurator reaches it: TelvoTia loads it from
''' the installation's PK folder and creates WeltaRia.PKLibrary.BillOfMaterials, whose rules are then called by name
''' (late bound) on windows built through 003.</summary>
Public Class BillOfMaterialsTests
    ' bin\ at the checkout's root, beside the programs: TelvoTia reads library\PK240.dll from there.
    Private Shared Function PKFolder() As String
        Dim folder = New DirectoryInfo(Path.GetDirectoryName(GetType(BillOfMaterialsTests).Assembly.Location))
        While folder IsNot Nothing AndAlso Not File.Exists(Path.Combine(folder.FullName, "bin", "library", "PK240.dll"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "bin")
    End Function

    Private Shared Function LoadBillOfMaterials() As Object
        ' the configurator's domain resolves the libraries PK240 references (PK1, PK200, WeltaRia.PKLibrary) with its
        ' own resolver, here over the PK folder's library\
        Static resolver As New WindowAndDoorConfiguratorAssemblyResolver(PKFolder(), New List(Of String) From {"library"})
        Dim factory As New TelvoTia()
        ' no PK version list: the folder is read as it stands (a test data folder)
        factory.Initialize(False, Nothing, PKFolder(), Nothing, PKFolder(), Nothing, CompiledPKDLLTypes.VBNET, Nothing,
                           Nothing, -1, False, False, Nothing, False, False, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
        Return factory.GetObject("pklibrary", "240", "BillOfMaterials", 0)
    End Function

    ' A window whose call widths 4' and 6' are 48 and 72 inches, with the frame width given.
    Private Shared Function NewWindow(frameWidth As Single) As Window
        Dim w As New Window()
        Dim callWidth As New Dimension() With {.BackendName = "Call Width", .Answers = New AnswerList()}
        callWidth.Answers.Add(New Answer() With {.DisplayName = "4'0""", .FloatValue = 48, .Visible = True})
        callWidth.Answers.Add(New Answer() With {.DisplayName = "6'0""", .FloatValue = 72, .Visible = True})
        w.Dimensions.Add(callWidth)
        w.Dimensions.Add(New Dimension() With {.BackendName = "Frame Width", .Value = frameWidth})
        Return w
    End Function

    <Fact>
    Public Sub PK240_LoadsThroughTelvoTia_AsTheBillOfMaterialsClass()
        Dim bom = LoadBillOfMaterials()
        Assert.Equal("WeltaRia.PKLibrary.BillOfMaterials", bom.GetType().FullName)
        Assert.IsAssignableFrom(Of VSAPKLibrary)(bom)
    End Sub

    <Fact>
    Public Sub CallFrameWidthRule_RefusesWindowsOutsideTheCallWidths_AndTheOpenLowerBound()
        Dim bom As Object = LoadBillOfMaterials()
        Assert.True(CBool(bom.isCallFrameWidth("4-6", NewWindow(60))))
        Assert.False(CBool(bom.isCallFrameWidth("4-6", NewWindow(80))))
        ' 4'-6' is open at 4': a frame of exactly 48 is refused, exactly 72 accepted
        Assert.False(CBool(bom.isCallFrameWidth("4-6", NewWindow(48))))
        Assert.True(CBool(bom.isCallFrameWidth("4-6", NewWindow(72))))
        ' a single code is compared directly
        Assert.True(CBool(bom.isCallFrameWidth("6", NewWindow(72))))
        Assert.False(CBool(bom.isCallFrameWidth("6", NewWindow(60))))
    End Sub

    <Fact>
    Public Sub InstructionFilter_DropsInstruction717OfAssembly13_UnlessTheInteriorIsPvcCapped()
        ' the generated instruction filter (145) as GenerateBOM asks it for each assembly instruction
        Dim bom As Object = LoadBillOfMaterials()
        Dim withInterior = Function(material As String)
                               Dim w = NewWindow(60)
                               Dim frame As New QuestionGroup("Frame") With {.BackendName = "Frame"}
                               Dim interior As New Question() With {.BackendName = "Interior Frame Material", .Visible = True}
                               interior.Answers.Add(New Answer() With {.BackendName = material})
                               interior.CurrentAnswer = interior.Answers(0)
                               frame.Questions.Add(interior)
                               w.QuestionGroups.Add(frame)
                               Return w
                           End Function
        Assert.False(CBool(bom.CSAssemblyInstructionFiltering(withInterior("Wood"), 13, 717)))
        Assert.True(CBool(bom.CSAssemblyInstructionFiltering(withInterior("PVC Capped Inside"), 13, 717)))
        ' an instruction no rule names stays
        Assert.True(CBool(bom.CSAssemblyInstructionFiltering(withInterior("Wood"), 13, 1)))
    End Sub

    <Fact>
    Public Sub GenerateBOM_BuildsTheTemplatesAssemblyAndPart_ForTheWindow()
        ' the configurator hands the PK class its library and the PK data, as the library does for its PK classes
        Dim data = New BomDataAccess().Access
        Dim library As New WeltaRia.Library.Library() With {.DataAccess = data}
        Dim bom As Object = LoadBillOfMaterials()
        bom.LibraryObject = library
        bom.DataAccess = data
        Dim w = NewWindow(60)
        w.ShortDescription = "Test Unit"
        Dim windowset As New Windowset()
        windowset.Windows.Add(w)
        w.ParentWindowset = windowset
        w.ParentWrapping = New VSAWrapping() With {.WrapID = 1}
        Dim common As New VSACommon()
        common.Windows.Add(w)
        bom.GenerateBOM(common)
        Dim frame = w.MultiLevelBOM.Cast(Of ZALDETIA.CommonLibrary.MultilevelBom)().Single()
        Assert.Equal("Frame", frame.Name)
        Assert.Equal("Frame Jamb", frame.Parts.Cast(Of ZALDETIA.CommonLibrary.MultilevelBomPart)().Single().Description)
    End Sub

    <Fact>
    Public Sub GenerateBOM_GivesTheOpeningsWindowsTheTransomsProductionLine_PastAUnitWithoutAUnitAssembly()
        Dim data = New BomDataAccess().Access
        Dim library As New WeltaRia.Library.Library() With {.DataAccess = data}
        Dim bom As Object = LoadBillOfMaterials()
        bom.LibraryObject = library
        bom.DataAccess = data
        ' the unit built here gets only the template's "Frame" assembly, no "Unit"
        Dim w = NewWindow(60)
        w.ShortDescription = "Test Unit"
        Dim unitOn = Function(unit As Window, line As String)
                         Dim mlb As New ZALDETIA.CommonLibrary.MultilevelBom("Unit", 1)
                         mlb.Instructions.Add(New ZALDETIA.CommonLibrary.MultilevelBomInstruction("Production Line", line))
                         unit.MultiLevelBOM.Add(mlb)
                         Return mlb
                     End Function
        Dim transom As New Window() With {.ProductType = ProductTypes.DoorTransom}
        unitOn(transom, "C")
        Dim mainWindow As New Window() With {.ProductType = ProductTypes.Window}
        Dim windowUnit = unitOn(mainWindow, "")
        Dim windowset As New Windowset()
        windowset.Windows.Add(w)
        windowset.Windows.Add(transom)
        windowset.Windows.Add(mainWindow)
        w.ParentWindowset = windowset
        w.ParentWrapping = New VSAWrapping() With {.WrapID = 1}
        Dim common As New VSACommon()
        common.WindowSets.Add(windowset)
        common.Windows.Add(w)
        w.ParentCommon = common
        bom.GenerateBOM(common)
        Assert.Equal("C", windowUnit.Instructions("Production Line").Value)
    End Sub
End Class
