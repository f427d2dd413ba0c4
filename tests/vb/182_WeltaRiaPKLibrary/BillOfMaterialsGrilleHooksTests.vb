Imports System.Collections
Imports Xunit

''' <summary>The grille hooks of the bill of materials PK library (PK240.dll, whose NonCS_BillOfMaterials comes from
''' 110), loaded through TelvoTia as the configurator loads it, on plain grille settings.</summary>
Public Class BillOfMaterialsGrilleHooksTests
    Private Shared Function LoadBillOfMaterials() As Object
        Return PKChainTests.LoadPK(240, "BillOfMaterials")
    End Function

    <Fact>
    Public Sub GrilleLookup_TakesTheXIntersectionWideCheckRailStemThickness_ByItsOwnName()
        Dim bom As Object = LoadBillOfMaterials()
        Dim settingsType = bom.GetType().Assembly.GetType("WeltaRia.PKLibrary.BillOfMaterials+GrilleBOMSettings", True)
        ' the grille settings go by reference, as the grille questions' reader hands them over
        Dim args = New Object() {Activator.CreateInstance(settingsType), "STEM_THICKNESS_X_INTERSECTION_WIDECR", "0.75"}
        bom.GetType().GetMethod("SetGrilleLookupProperties").Invoke(bom, args)
        Assert.Equal(0.75F, CSng(settingsType.GetField("Stem_Thickness_X_Intersection_WideCR").GetValue(args(0))))
    End Sub

    <Fact>
    Public Sub PhantomBars_AreAddedToANewParsedList_WhenTheGrilleHasNoParsedBarsYet()
        Dim bom As Object = LoadBillOfMaterials()
        Dim pk = bom.GetType().Assembly
        Dim settingsType = pk.GetType("WeltaRia.PKLibrary.BillOfMaterials+GrilleBOMSettings", True)
        Dim barBomType = pk.GetType("WeltaRia.PKLibrary.BillOfMaterials+GrilleBarBom", True)
        ' a vertical bar whose start touches the frame at x 20, in a daylight opening that starts at x 10
        Dim bar As Object = Activator.CreateInstance(barBomType)
        Dim barType = barBomType.GetField("BarType")
        barType.SetValue(bar, [Enum].Parse(barType.FieldType, "gbtVertical"))
        Dim grilleBar As Object = Activator.CreateInstance(barBomType.GetField("GrilleBar").FieldType)
        grilleBar.StartTouch = True
        grilleBar.DrawStartX = 20.0F
        barBomType.GetField("GrilleBar").SetValue(bar, grilleBar)
        Dim original = DirectCast(Activator.CreateInstance(settingsType.GetField("OriginalGrilleBOM").FieldType), IList)
        original.Add(bar)
        Dim glass As Object = Activator.CreateInstance(settingsType.GetField("SourceGlass").FieldType)
        glass.DOStartX = 10.0F
        glass.DOWidth = 30.0F
        glass.DOHeight = 40.0F
        ' held as ValueType, not Object: VB copies a boxed structure held As Object when it passes it on
        Dim settings = DirectCast(Activator.CreateInstance(settingsType), ValueType)
        settingsType.GetField("OriginalGrilleBOM").SetValue(settings, original)
        settingsType.GetField("SourceGlass").SetValue(settings, glass)

        ' by reference, as ReportGrilleBOM hands them over before it reads the parsed list
        Dim args = New Object() {settings}
        bom.GetType().GetMethod("GetOverallBarLocationPhantomBars").Invoke(bom, args)

        Dim parsed = DirectCast(settingsType.GetField("ParsedGrilleBOM").GetValue(args(0)), IList)
        Assert.Equal(1, parsed.Count)
        Dim notches = DirectCast(barBomType.GetProperty("Notches").GetValue(parsed(0)), IList)
        Assert.Equal(1, notches.Count)
        Assert.Equal(10.0F, CSng(notches(0).Length))
    End Sub
End Class
