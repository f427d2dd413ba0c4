' Checks that a sliding door copy keeps the width the source sums from its track ends, panels and
' overlap, and that a bay's centre opening height follows the centre frame. Also checks that a
' pairing detail keeps a paired ID it cannot resolve when it is saved again.
Imports WeltaRia.PKLibrary
Imports Xunit

Public Class GenericHelperAndPanelTests
    <Fact>
    Public Sub SlidingDoorCopy_KeepsTheSourceWidth()
        ' Two panels of 33 overlapping by 1, a plain track end of 5 on each side: 33 + 33 - 1 + 5 + 5 = 75.
        Dim door As New MultiPanelSlidingDoorHelper
        door.TrackEndConfigurationType = MultiPanelSlidingDoorHelper.TrackEndConfigurationTypes.BypassBypass
        CType(door.LeftTrackEnd, TrackEndHelper).SetWidth(5)
        CType(door.RightTrackEnd, TrackEndHelper).SetWidth(5)
        For i As Integer = 1 To 2
            Dim panel As New MultiPanelSlidingDoorPanelHelper
            ' Each panel is 2 + 29 + 2 = 33 wide, the figure the width sum above uses.
            panel.LeftStile.SetWidth(2) : panel.RightStile.SetWidth(2) : panel.GlassWidth = 29
            door.AddPanel(panel)
        Next
        door.PanelOverlapOffsets(0).PanelOverlapOffset = 1
        Assert.Equal(75.0F, door.Width)

        Dim copy As New MultiPanelSlidingDoorHelper
        copy.Copy(door)
        Assert.Equal(door.Width, copy.Width)
    End Sub

    <Fact>
    Public Sub BayCenterOpeningHeight_FollowsTheCenterFrameHeight()
        Dim bay As New BayCalculationProperties
        bay.FlankerUnitsFrameHeight = 40
        ' The flanker height of 40 differs from the centre's, so the assertion shows which one is
        ' used.
        bay.CenterUnitFrameHeight = 60
        Assert.Equal(60.0, bay.CenterUnitOpeningHeight)
    End Sub

    <Fact>
    Public Sub PairingDetail_SavedAgain_KeepsItsUnresolvedPairedID()
        Dim id As Guid = Guid.NewGuid()
        Dim xml As New Xml.XmlDocument
        xml.LoadXml("<ADPDrawingDetail><PairedADPID Value=""" & id.ToString() & """ /></ADPDrawingDetail>")
        Dim detail As New ComponentPairingDetail
        ' The ID is freshly generated, so no ADP carries it and it stays unresolved.
        detail.LoadSerialization(xml.DocumentElement, False)

        Assert.Contains(id.ToString(), detail.GetSerialization(False, False))
    End Sub
End Class
