' Checks that shrinking a stile and rail door's slab count or a configuration panel's panel count
' drops the extra items, and that recalculating a special panel from its parent builds its inside
' configuration.
Imports WeltaRia.PKLibrary
Imports Xunit

Public Class StileAndRailTests
    <Fact>
    Public Sub Door_WithFewerSlabs_DropsTheExtraSlabsAndInterlocks()
        Dim door As New StileAndRailDoor
        door.SlabCount = 3
        ' Growing to 3 first means there are extra slabs and interlocks to drop.
        door.SlabCount = 1

        Assert.Single(door.Slabs)
        Assert.Empty(door.Interlocks)
    End Sub

    <Fact>
    Public Sub ConfigurationPanel_SplitBackToNoSubPanels_HasNone()
        Dim panel As New SnRConfigurationPanelParametric
        panel.PanelCount = 2
        panel.PanelCount = 0

        Assert.Equal(0, panel.PanelCount)
        Assert.Empty(panel.Panels)
        Assert.Empty(panel.IntermediateItems)
    End Sub

    <Fact>
    Public Sub SpecialPanel_NewPanel_Recalculates()
        Dim panel As New SnRSpecialPanelParametric
        panel.Width = 20 : panel.Height = 40
        panel.Recalculate(panel, panel, RecalculationDirections.FromParent)

        Assert.NotNull(panel.InsideSpecialConfiguration)
    End Sub
End Class
