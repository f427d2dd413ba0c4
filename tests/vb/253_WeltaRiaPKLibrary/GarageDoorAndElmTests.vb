' Checks how garage door, section and panel parametrics find their parent door, copy an empty
' door, and name panels when a section is cloned.
Imports WeltaRia.PKLibrary
Imports Xunit

Public Class GarageDoorAndElmTests
    <Fact>
    Public Sub GarageDoorPanel_FindsTheGarageDoorAtTheTopOfItsParents()
        Dim door As New GarageDoorParametric
        Dim section As New GarageDoorSectionParametric
        section.ParentADP = door
        Dim panel As New GarageDoorPanelParametric
        panel.ParentADP = section

        Assert.Same(door, panel.GetParentGarageDoorAdp())
    End Sub

    <Fact>
    Public Sub GarageDoor_CopyFromADoorWithoutSections_LeavesNoSections()
        Dim door As New GarageDoorParametric
        door.NumberOfSections = 2

        ' The source is a fresh door, so copying must clear the two sections already made.
        door.CopyFromExisting(New GarageDoorParametric)

        Assert.Equal(0, door.NumberOfSections)
        Assert.Empty(door.Sections)
    End Sub

    <Fact>
    Public Sub GarageDoorSection_Clone_NamesItsPanelsAfterTheCopiedSectionNumber()
        Dim door As New GarageDoorParametric
        door.NumberOfSections = 2
        ' Sections(1) is the second section, which is why the cloned panel's layer is named 2-1.
        door.Sections(1).NumberOfPanels = 1

        Dim copy = DirectCast(door.Sections(1).Clone(), GarageDoorSectionParametric)

        Assert.Equal("Garage Door Panel 2-1", copy.Panels(0).DrawingSettings.LayerName)
    End Sub
End Class
