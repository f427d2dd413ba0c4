Imports WeltaRia.PKLibrary
Imports Xunit

Public Class RailAndElmChainTests
    <Fact>
    Public Sub ContinuousRail_Recalculate_RaisesRecalculatedOnce()
        Dim rail As New SnRContinuousIntermediateRailParametric
        rail.Width = 40 : rail.Height = 4
        Dim raised As Integer = 0
        AddHandler rail.Recalculated, Sub(sender, e) raised += 1

        rail.Recalculate()

        Assert.Equal(1, raised)
    End Sub

    <Fact>
    Public Sub IntermediateRail_Copy_MovingTheCopysPanelLeavesTheSourcesPanel()
        Dim source As New SnRIntermediateRailParametric
        Dim panel As New SnRGlassPanelParametric
        panel.Width = 10 : panel.Height = 4
        source.RailConfigurationItems.Add("Bullet Panel", panel)

        Dim copy As New SnRIntermediateRailParametric
        copy.CopyFromExisting(source)
        copy.RailConfigurationItems("Bullet Panel").StartX = 25

        Assert.IsType(Of SnRGlassPanelParametric)(copy.RailConfigurationItems("Bullet Panel"))
        Assert.Equal(0.0, panel.StartX)
    End Sub

    <Fact>
    Public Sub ElmChain_FlipVertically_FlipsItsThicknessAndVirtualLengthLines()
        Dim chain As New ELMChainParametric
        chain.ThicknessReferenceLine = New LineComponent(New PointD(0, 0), New PointD(0, 5))
        chain.VirtualLengthReferenceLine = New LineComponent(New PointD(0, 1), New PointD(8, 1))

        chain.FlipVertically(New PointD(0, 10))

        Assert.Equal(20, chain.ThicknessReferenceLine.StartPoint.Y, 6)
        Assert.Equal(15, chain.ThicknessReferenceLine.EndPoint.Y, 6)
        Assert.Equal(19, chain.VirtualLengthReferenceLine.StartPoint.Y, 6)
    End Sub
End Class
