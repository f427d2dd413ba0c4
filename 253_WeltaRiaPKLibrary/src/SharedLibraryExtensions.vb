''' <summary>
''' Extension methods that sort ProductTypes values into product families and navigate from a window
''' or windowset up to its window group. The family tests are fixed lists of enum values, and the
''' combined tests OR two simpler ones. IsEntryDoor lists only values that IsDoor also lists, and
''' IsEntryDoorSidelite lists only values that IsSidelite also lists, so the entry tests are subsets
''' of the general ones. Both LoadingConfiguration overloads go through the same chain of window,
''' windowset and group. They report the group's flag, or True when any link in the chain is
''' missing.
''' </summary>
Public Module SharedLibraryExtensions

    ''' <summary>
    ''' Returns True only for the five listed values, and any other value, including an undefined
    ''' numeric one, returns False. Four of these five are also doors under IsDoor, but
    ''' StileAndRailBow2 is listed under IsSidelite instead.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsStileAndRail(ByVal source As ProductTypes) As Boolean

        Select Case source
            Case ProductTypes.SaintLouisFrenchDoor, ProductTypes.StileAndRailBay1, ProductTypes.StileAndRailBay2, ProductTypes.StileAndRailBow1, ProductTypes.StileAndRailBow2
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Membership is a fixed list, and adding a new sidelite enum value needs an entry here.
    ''' StileAndRailBow2 is included, so for that value both IsStileAndRail and IsSidelite return
    ''' True.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsSidelite(ByVal source As ProductTypes) As Boolean

        Select Case source
            Case ProductTypes.TiltAndTurnSidelite, ProductTypes.StationarySidelite, ProductTypes.StationaryHorizontalSidelite, ProductTypes.StationaryVerticalSidelite, ProductTypes.StileAndRailBow2, ProductTypes.CasementSidelite, ProductTypes.FixedSidelite, ProductTypes.SlidingSidelite, ProductTypes.SingleHungSidelite, ProductTypes.StandardSidelite, ProductTypes.TriplePaneDoubleStrengthSidelite
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Every value accepted by IsEntryDoor is also in this list, so an entry door always passes
    ''' IsDoor too. Values missing from the list fall to Case Else and count as non-doors.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsDoor(ByVal source As ProductTypes) As Boolean

        Select Case source
            Case ProductTypes.CasementDoor, ProductTypes.InSwingDoor, ProductTypes.InSwingBifoldDoorTwo, ProductTypes.StaticDoor, ProductTypes.PocketSlider2Track, ProductTypes.OutswingFrenchDoor, ProductTypes.InSwingBifoldDoorThree, ProductTypes.InSwingBifoldDoorFour, ProductTypes.SingleSwingPatioDoor, ProductTypes.DoubleSwingPatioDoor, ProductTypes.SaintLouisFrenchDoor, ProductTypes.StileAndRailBay1, ProductTypes.StileAndRailBay2, ProductTypes.StileAndRailBow1, ProductTypes.SingleSwingMultiblindEntryDoor, ProductTypes.DoubleSwingMultiblindEntryDoor, ProductTypes.SlidingEntryRightDoor, ProductTypes.SlidingEntryLeftDoor, ProductTypes.SingleSwingMultiblindEntryDoorTransom, ProductTypes.SlidingEntrySlidingRightDoor, ProductTypes.SlidingEntrySlidingLeftDoor, ProductTypes.PocketSlider3Track, ProductTypes.PocketSlider, ProductTypes.TripleSwingPatioDoor, ProductTypes.SidePocketSlider, ProductTypes.PocketSliderRightHand, ProductTypes.PocketSliderLeftHand, ProductTypes.TruthfulStaticEntryDoor, ProductTypes.InSwingGlassDoor, ProductTypes.InSwingTransomDoubleDoor, ProductTypes.InSwingTransomPair, ProductTypes.EscapePocketSliderRightHand, ProductTypes.EscapePocketSliderLeftHand, ProductTypes.LightSensorPocketSliderRightHand, ProductTypes.LightSensorPocketSliderLeftHand, ProductTypes.EntryDoor, ProductTypes.EscapeEntryDoor, ProductTypes.SlidingEntryDoor, ProductTypes.LightSensorEntryDoor, ProductTypes.LightSensorSlidingEntryDoor, ProductTypes.WineCellarDoor, ProductTypes.DoubleLeafPatioDoor, ProductTypes.PatioDoorOutswingFrench, ProductTypes.PatioDoorOutswingDouble, ProductTypes.PatioDoorInswingFrench, ProductTypes.PatioDoorInswingDouble, ProductTypes.CasementDoorWith44Sidelite, ProductTypes.CasementDoorWith53Sidelite, ProductTypes.CasementDoorWith62Sidelite, ProductTypes.CasementDoorWith26Sidelite, ProductTypes.CasementDoorWithVentSidelite, ProductTypes.LoadCenterDoor, ProductTypes.LoadCenterDoor1080, ProductTypes.LoadCenterDoor1806, ProductTypes.LoadCenterDoorPanelite, ProductTypes.LoadCenterDoorStile
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' OrElse skips the sidelite test once IsDoor succeeds. For example, StileAndRailBow2 fails
    ''' IsDoor, then passes IsSidelite, so the result is True.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsDoorOrSidelite(ByVal source As ProductTypes) As Boolean

        Return source.IsDoor OrElse source.IsSidelite

    End Function

    ''' <summary>
    ''' Accepts three values, and each of them is also accepted by IsSidelite.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsEntryDoorSidelite(ByVal source As ProductTypes) As Boolean

        Select Case source
            Case ProductTypes.TiltAndTurnSidelite, ProductTypes.FixedSidelite, ProductTypes.TriplePaneDoubleStrengthSidelite
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' This is a subset of IsDoor, so a True result here implies IsDoor is True.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsEntryDoor(ByVal source As ProductTypes) As Boolean

        Select Case source
            Case ProductTypes.SlidingEntryLeftDoor, ProductTypes.SlidingEntryRightDoor, ProductTypes.SingleSwingMultiblindEntryDoor, ProductTypes.DoubleSwingMultiblindEntryDoor, ProductTypes.EscapePocketSliderRightHand, ProductTypes.EscapePocketSliderLeftHand, ProductTypes.LightSensorPocketSliderRightHand, ProductTypes.LightSensorPocketSliderLeftHand, ProductTypes.EntryDoor, ProductTypes.SlidingEntryDoor, ProductTypes.EscapeEntryDoor, ProductTypes.LightSensorEntryDoor
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Because both parts are subsets of the general tests, a True result here implies
    ''' IsDoorOrSidelite is also True.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsEntryDoorOrSidelite(ByVal source As ProductTypes) As Boolean

        Return source.IsEntryDoor OrElse source.IsEntryDoorSidelite

    End Function

    ''' <summary>
    ''' Only Bay and Bow count, and every other configuration returns False.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsBayBow(ByVal source As ProductConfigurations) As Boolean

        Select Case source
            Case ProductConfigurations.Bay, ProductConfigurations.Bow
                Return True
            Case Else
                Return False
        End Select

    End Function


    ''' <summary>
    ''' Walks from the window to its ParentWindowset and then to that windowset's ParentWindowGroup.
    ''' A missing window or windowset returns Nothing instead of throwing, so callers must handle
    ''' Nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function GetWindowGroup(ByVal sourceWindow As AWindow) As AWindowGroup

        If sourceWindow Is Nothing Then Return Nothing
        If sourceWindow.ParentWindowset Is Nothing Then Return Nothing
        Return sourceWindow.ParentWindowset.ParentWindowGroup

    End Function

    ''' <summary>
    ''' Conversion relies on the PointD constructor that accepts a PointF.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToPointD(ByVal source As System.Drawing.PointF) As PointD

        Return New PointD(source)

    End Function

    ''' <summary>
    ''' OfType drops elements that are not AWindow, so the list can be shorter than the source. A
    ''' Nothing source returns Nothing, not an empty list.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal source As WindowList) As List(Of AWindow)

        If source IsNot Nothing Then
            Return source.OfType(Of AWindow).ToList
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Defaults to True when there is no window or no reachable group, so a detached window is
    ''' treated as still loading.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function LoadingConfiguration(ByVal source As AWindow) As Boolean

        If source Is Nothing Then Return True
        ' Called as a plain module function, this is the same lookup as the GetWindowGroup
        ' extension and returns Nothing when the windowset is missing.
        Dim windowGroup As AWindowGroup = GetWindowGroup(source)
        If windowGroup IsNot Nothing Then
            Return windowGroup.LoadingConfiguration
        End If
        Return True

    End Function

    ''' <summary>
    ''' The windowset links directly to its group, so there is one fewer step than in the AWindow
    ''' overload. The same True default applies when the group is missing.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function LoadingConfiguration(ByVal source As AWindowset) As Boolean

        If source Is Nothing Then Return True
        Dim windowGroup As AWindowGroup = source.ParentWindowGroup
        If windowGroup IsNot Nothing Then
            Return windowGroup.LoadingConfiguration
        End If
        Return True

    End Function

End Module
