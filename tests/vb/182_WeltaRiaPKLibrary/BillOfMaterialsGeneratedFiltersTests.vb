Imports WeltaRia
Imports Xunit

''' <summary>Generated instruction filters of the bill of materials (145, compiled into PK240.dll) as GenerateBOM asks
''' them through the PK class that TelvoTia loads.</summary>
Public Class BillOfMaterialsGeneratedFiltersTests
    <Fact>
    Public Sub InstructionFilter1028_KeepsTheInstruction_ForASeriesOutsideItsListWithGrilleApplication6()
        Dim bom As Object = PKChainTests.LoadPK(240, "BillOfMaterials")
        Dim w As New Window() With {.SeriesID = 4}
        w.Grilleapp = New clsGrilleApp() With {.GAI = 6}
        Assert.True(CBool(bom.CSAssemblyInstructionFiltering(w, 1, 1028)))
        ' a listed series is dropped whatever its grille application
        Dim listed As New Window() With {.SeriesID = 19}
        listed.Grilleapp = New clsGrilleApp() With {.GAI = 6}
        Assert.False(CBool(bom.CSAssemblyInstructionFiltering(listed, 1, 1028)))
    End Sub
End Class
