Option Explicit On


Partial Public Class NonCS_WindowsetInitialSetup
    Inherits VSAPKLibrary

    Public Overridable Function GetSubUnitTypesToCreate(ByRef window As AWindow) As List(Of SubUnitTypes)
        ' The 7 is only a starting capacity, not a limit. The longest list built here has 5
        ' entries.
        Dim SubUnitTypesToCreate As New List(Of SubUnitTypes)(7)

        'Return the appropriate subunit type that needs to be created or an empty list 
        'for the SubUnitType of the given window when creating a new window
        If UseEdsAdpAsDoor(window.CurrentTemplates) Then
            'This Window will be an EDS Opening and Panels will be added to it so Create a "Panel 1" SurSubUnit for it if it doesn't 
            'already exist.
            If window.SubUnitType = SubUnitTypes.Surround Then
                ' Only a Surround gets a Panel 1 here; every other subunit type under an EDS
                ' door template gets an empty list.
                SubUnitTypesToCreate.Add(SubUnitTypes.PanelOne)
            End If
            ' Returning here skips the product type switch, so the template setting overrides
            ' the product type.
            Return SubUnitTypesToCreate
        ElseIf UseEdsAdpAsTransom(window.CurrentTemplates) Then
            'This Window will be an EDS Transom and Panels will be added to it so return an empty list since EDS does NOT need a "Panel 1" SubUnit
            Return SubUnitTypesToCreate
        End If
        ' Only includeStileRailCreation changes the result. Any product type that does not set
        ' it to True returns the empty list from above.
        Dim includeStileRailCreation As Boolean = False
        Dim includePanelOneCreation = False
        Dim includePanelTwoCreation = True
        'Select Case based on Product Types
        Select Case window.ProductType
            ' For these casement types, the list depends on the window's SubUnitType and comes
            ' from StileRailGetSubUnitTypesToCreate.
            Case ProductTypes.Casement, ProductTypes.VentCasement, ProductTypes.EgressCasement, ProductTypes.CasementOXO
                'Include Stile/Rail Creation
                includeStileRailCreation = True
                includePanelOneCreation = True
                includePanelTwoCreation = False
            ' EgressPicture gets the same stile/rail handling as the casements, and the
            ' windowset overload does the same.
            Case ProductTypes.EgressPicture
                includeStileRailCreation = True
                includePanelOneCreation = True
                includePanelTwoCreation = False
            Case ProductTypes.FullCircle, ProductTypes.Lanai, ProductTypes.FixedAwning, ProductTypes.Fixed, _
                     ProductTypes.SingleHung, ProductTypes.DoubleHung, ProductTypes.AwningSwingH, ProductTypes.AwningSwingV, _
                     ProductTypes.AwningOXO, ProductTypes.ReverseAwning, ProductTypes.Specialty, ProductTypes.SlidingAwning, _
                     ProductTypes.FixedTrans, ProductTypes.AwningTrans, ProductTypes.TwistOutAwning, ProductTypes.ShingleFixed, ProductTypes.Arch, ProductTypes.Shingle, _
                     ProductTypes.FixedArch, ProductTypes.ArchOXO, ProductTypes.CircleOXO, ProductTypes.TriangleOXO, ProductTypes.TriangleOXO6x4, _
                     ProductTypes.CircleOXOInSq, ProductTypes.FullCircleInSq, ProductTypes.Trapezoid, ProductTypes.TrapezoidOXO, ProductTypes.TrapezoidOXOInSq, ProductTypes.TrapezoidOXOInSq8x8, _
                     ProductTypes.TriangleOXO7x35, ProductTypes.TriangleOXO8x4, ProductTypes.CircleOXO7x35, ProductTypes.CircleOXO8x4, _
                     ProductTypes.ArchOXO8x4, ProductTypes.FullCircle8x4, ProductTypes.ShingleFixed8x4, ProductTypes.FullCircleInSq8x4, ProductTypes.ArchFixed8x4, _
                     ProductTypes.Trapezoid8x4, ProductTypes.Square8x4, ProductTypes.Octagon8x4, ProductTypes.Triangle8x4, ProductTypes.Circle8x4, _
                     ProductTypes.SideOpening, ProductTypes.DualFoldingDoor, ProductTypes.Tilt, ProductTypes.TiltWash, _
                     ProductTypes.Octagon, ProductTypes.Square, ProductTypes.Circle, ProductTypes.Triangle
                'Include -Panel 1- Creation
                includePanelOneCreation = True
                'Do Not Include -Panel 2- Creation
                includePanelTwoCreation = False
            Case ProductTypes.Door, ProductTypes.DoorOXO, ProductTypes.HingedPatioDoor, ProductTypes.FrenchDoor, ProductTypes.SlidingPatioDoor, _
                    ProductTypes.MonumentDoor, ProductTypes.PocketDoor, ProductTypes.UtilityDoor, _
                    ProductTypes.FixedDoor, ProductTypes.SingleFoldDoorFixed, ProductTypes.SingleFoldDoorOperable
                'Include -Panel One- Creation
                includePanelOneCreation = True
                'Do Not Include -Panel Two- Creation
                includePanelTwoCreation = False
            Case ProductTypes.Garden, ProductTypes.DoorwallAdp, ProductTypes.SillNosing, ProductTypes.FoldingStair
                'Do Not Include -Panel Two- Creation
                includePanelTwoCreation = False
        End Select
        'Return final list based on based on above switch statement
        If includeStileRailCreation Then SubUnitTypesToCreate = StileRailGetSubUnitTypesToCreate(window)
        'Return final list
        Return SubUnitTypesToCreate
    End Function
    ''' <summary>
    ''' Any SubUnitType without a case below, such as RightStile or TopRail, returns an empty
    ''' list.
    ''' </summary>
    Protected Function StileRailGetSubUnitTypesToCreate(ByVal window As AWindow) As List(Of SubUnitTypes)
        Dim SubUnitTypesToCreate As New List(Of SubUnitTypes)(7)
        Select Case window.SubUnitType
            Case SubUnitTypes.Surround
                'The Parent window units will have "Panel 1" as their new subunit Just created
                SubUnitTypesToCreate.Add(SubUnitTypes.PanelOne)
            Case SubUnitTypes.PanelOne
                'The Parent window units will have the new subunits required which are here
                '"Vertical 1", "Horizontal 1" and "Sash"
                'and its order: 
                SubUnitTypesToCreate.Add(SubUnitTypes.VerticalOne)
                SubUnitTypesToCreate.Add(SubUnitTypes.HorizontalOne)
                SubUnitTypesToCreate.Add(SubUnitTypes.Sash)
            Case SubUnitTypes.Sash
                'The New Subunit just Created needs their siblings created which are: 
                'Left Stile, Right Stile, the Sash under it, Contents and Grid 2
                'and its order: 
                SubUnitTypesToCreate.Add(SubUnitTypes.LeftStile)
                SubUnitTypesToCreate.Add(SubUnitTypes.RightStile)
                ' Sash appears in its own list, so creating a sash asks for another sash
                ' beneath it.
                SubUnitTypesToCreate.Add(SubUnitTypes.Sash)
                SubUnitTypesToCreate.Add(SubUnitTypes.Contents)
                SubUnitTypesToCreate.Add(SubUnitTypes.GridTwo)
            Case SubUnitTypes.Contents
                'A Sash will be created after a loadsash is completed which then its siblings will be created
                'by themselve since the above case SubUnitTypes.Sash is reached. However, the Contents and Grid 2 Units needs to be created
                'and its order: 
                SubUnitTypesToCreate.Add(SubUnitTypes.Contents)
                SubUnitTypesToCreate.Add(SubUnitTypes.GridTwo)
            ' A Left Stile asks for the same Contents and Grid 2 pair as the Contents case.
            Case SubUnitTypes.LeftStile
                SubUnitTypesToCreate.Add(SubUnitTypes.Contents)
                SubUnitTypesToCreate.Add(SubUnitTypes.GridTwo)
            ' GridOne is what the windowset overload returns, so a grid created at windowset
            ' level leads here to a Top Rail.
            Case SubUnitTypes.GridOne
                'When a grid is created, a Top Rail should be created as well.
                SubUnitTypesToCreate.Add(SubUnitTypes.TopRail)
        End Select
        Return SubUnitTypesToCreate
    End Function

    ''' <summary>
    ''' For the stile/rail product types the result is always GridOne alone, whatever the
    ''' windowset's own SubUnitType is. All other product types return an empty list.
    ''' </summary>
    Public Overridable Function GetSubUnitTypesToCreate(ByRef windowset As AWindowset) As List(Of SubUnitTypes)
        Dim SubUnitTypesToCreate As New List(Of SubUnitTypes)(7)
        Dim includeStileRailCreation As Boolean = False
        Select Case windowset.ProductType
            Case ProductTypes.Casement, ProductTypes.VentCasement, ProductTypes.EgressCasement, ProductTypes.CasementOXO, ProductTypes.EgressPicture
                includeStileRailCreation = True
        End Select
        'Select Case based on Product Types
        'Return final list based on based on above switch statement
        If includeStileRailCreation Then SubUnitTypesToCreate.AddRange(StileRailGetSubUnitTypesToCreate(windowset))
        'Return final list
        Return SubUnitTypesToCreate
    End Function

    ''' <summary>
    ''' Unlike the window overload, this one does not depend on the subunit type, and it always
    ''' returns a single GridOne.
    ''' </summary>
    Protected Function StileRailGetSubUnitTypesToCreate(ByRef windowset As AWindowset) As List(Of SubUnitTypes)
        Dim SubUnitTypesToCreate As New List(Of SubUnitTypes)
        SubUnitTypesToCreate.Add(SubUnitTypes.GridOne)
        'Return final list
        Return SubUnitTypesToCreate
    End Function

    ''' <summary>
    ''' A window group gets no subunits by default. Because the function is Overridable, a
    ''' derived class can return a list instead.
    ''' </summary>
    Public Overridable Function GetSubUnitTypesToCreate(ByRef SourceWindowGroup As AWindowGroup) As List(Of SubUnitTypes)
        Dim SubUnitTypesToCreate As New List(Of SubUnitTypes)

        Return SubUnitTypesToCreate
    End Function
End Class
