' Builds or refreshes the stile-and-rail parametric drawing objects attached to a window tree and
' wires their events back into this class. Each Update function keeps the window's existing ADP
' when it already has the expected type; otherwise it disposes it and creates and initializes a
' fresh one, then calls GenerateFromWindow. The door system, door, slab and intermediate rail
' functions first recurse into sub-units through UpdateStileRailParametricRecurse, so child
' parametrics exist before the parent links them. Each Update returns True only when it created a
' new ADP. Existing ADPs whose inputs changed are appended to the shared ADPsToRecalc list
' instead, and new ones signal their parent through the return value. The handler subroutines
' subscribe each parametric's events with remove-then-add pairs and route recalculation and
' default-property requests back into this class.
Imports WeltaRia
Imports System.Drawing.Drawing2D

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits WeltaRia.VSAPKLibrary



#Region "Parametric Shape Creation and Updates"
    ''' <summary>
    ''' Refreshes a slab window's StileAndRailSlab and links it to the left/right stiles, head/sill
    ''' rails and configuration panel found among its sub-units. Returns True only if the slab
    ''' itself was created here.
    ''' </summary>
    Private Function UpdateSRSlabParametric(ByVal window As AWindow, _
                                            ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False

        Dim SRSlab As StileAndRailSlab = Nothing
        Dim NewHeadRail As StileAndRailRail
        Dim NewStileRail As StileAndRailStile
        Dim Recalculate As Boolean
        Dim NewADPCreated As Boolean
        Dim NewConfigurationPanel As SnRConfigurationPanelParametric
        Dim NewPanelCreated As Boolean
        Dim NewRightStile As StileAndRailStile
        Dim NewSillRail As StileAndRailRail

        ' An ADP of any other type is disposed and cleared so that a StileAndRailSlab can replace
        ' it below.
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is StileAndRailSlab Then
                SRSlab = TryCast(window.ADP, StileAndRailSlab)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRSlab Is Nothing Then
            SRSlab = New StileAndRailSlab
            ' The parent door link is set only when the slab is first created, and only if the
            ' parent window's ADP is a StileAndRailDoor. A reused slab keeps whatever parent it
            ' already had.
            If TypeOf window.ParentWindow.ADP Is StileAndRailDoor Then SRSlab.ParentDoor = DirectCast(window.ParentWindow.ADP, StileAndRailDoor)
            InitializeNewADP(window, SRSlab)
            IsNewADP = True
        End If

        ' Each slot starts as Nothing, so a part missing from the sub-units ends up unassigned on
        ' the slab by the comparisons below.
        NewPanelCreated = False
        NewConfigurationPanel = Nothing
        NewStileRail = Nothing
        NewRightStile = Nothing
        NewHeadRail = Nothing
        NewSillRail = Nothing


        ' Every sub-unit is recursed into first, whatever its type, so child ADPs exist before
        ' they are read back through oSubunit.ADP. Posts and rails are matched by their exact
        ' SubUnitName. If two sub-units share a name, the later one wins.
        For Each oSubunit As AWindow In window.SubUnits
            NewADPCreated = UpdateStileRailParametricRecurse(oSubunit, ADPsToRecalc)
            Select Case oSubunit.SubUnitType
                Case SubUnitTypes.VSP_Post
                    Select Case oSubunit.SubUnitName
                        Case "Left Stile"
                            NewStileRail = TryCast(oSubunit.ADP, StileAndRailStile)
                            NewPanelCreated = NewPanelCreated Or NewADPCreated
                        Case "Right Stile"
                            NewRightStile = TryCast(oSubunit.ADP, StileAndRailStile)
                            NewPanelCreated = NewPanelCreated Or NewADPCreated
                    End Select
                Case SubUnitTypes.VSP_Rail
                    Select Case oSubunit.SubUnitName
                        Case "Head Rail"
                            NewHeadRail = TryCast(oSubunit.ADP, StileAndRailRail)
                            NewPanelCreated = NewPanelCreated Or NewADPCreated
                        Case "Sill Rail"
                            NewSillRail = TryCast(oSubunit.ADP, StileAndRailRail)
                            NewPanelCreated = NewPanelCreated Or NewADPCreated
                    End Select
                Case SubUnitTypes.VSP_ConfigurationPanel
                    NewConfigurationPanel = TryCast(oSubunit.ADP, SnRConfigurationPanelParametric)
                    NewPanelCreated = NewPanelCreated Or NewADPCreated
            End Select
        Next oSubunit

        ' A newly created child alone forces the slab to be queued, even if the part references
        ' below are unchanged.
        Recalculate = NewPanelCreated

        ' Is and = share precedence and evaluate left to right, so this reads (NewHeadRail Is
        ' SRSlab.HeadRail) = False. The slot is reassigned only when the object reference differs,
        ' which includes a change to or from Nothing.
        If NewHeadRail Is SRSlab.HeadRail = False Then
            SRSlab.HeadRail = NewHeadRail
            If NewHeadRail IsNot Nothing Then NewHeadRail.ParentSlab = SRSlab
            Recalculate = True
        End If

        If NewSillRail Is SRSlab.SillRail = False Then
            SRSlab.SillRail = NewSillRail
            If NewSillRail IsNot Nothing Then NewSillRail.ParentSlab = SRSlab
            Recalculate = True
        End If


        If NewStileRail Is SRSlab.LeftStile = False Then
            SRSlab.LeftStile = NewStileRail
            If NewStileRail IsNot Nothing Then NewStileRail.ParentSlab = SRSlab
            Recalculate = True
        End If

        If NewRightStile Is SRSlab.RightStile = False Then
            SRSlab.RightStile = NewRightStile
            If NewRightStile IsNot Nothing Then NewRightStile.ParentSlab = SRSlab
            Recalculate = True
        End If

        ' Unlike the stiles and rails, the configuration panel gets no ParentSlab back-reference
        ' here.
        If NewConfigurationPanel Is SRSlab.OpeningConfiguration = False Then
            SRSlab.OpeningConfiguration = NewConfigurationPanel
            Recalculate = True
        End If


        ' VB's Or does not short-circuit, so GenerateFromWindow runs on every call even when
        ' Recalculate is already True.
        Recalculate = GenerateFromWindow(SRSlab, window) Or Recalculate

        ' New slabs are not queued, because the caller learns of them through the return value.
        ' For a reused slab, window.ADP is the same object as SRSlab.
        If Recalculate = True And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If

        Return IsNewADP

    End Function


    ''' <summary>
    ''' Refreshes a door window's StileAndRailDoor, setting its Slabs from the VSP_Panel sub-units
    ''' and one interlock between each neighbouring pair of slabs.
    ''' </summary>
    Private Function UpdateSRDoorParametric(ByVal window As AWindow, _
                                       ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim NewADPCreated As Boolean
        Dim Recalculate As Boolean

        Dim SRDoor As StileAndRailDoor = Nothing

        If window.ADP Is Nothing = False Then
            If TypeOf window.ADP Is StileAndRailDoor Then
                SRDoor = TryCast(window.ADP, StileAndRailDoor)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If


        If SRDoor Is Nothing Then
            SRDoor = New StileAndRailDoor
            InitializeNewADP(window, SRDoor)
            ' AutoCalculateShape is switched off only for a door created here. A reused door keeps
            ' its existing setting.
            SRDoor.AutoCalculateShape = False
            IsNewADP = True
        End If

        Dim NewPanels As List(Of StileAndRailSlab)
        Dim NewInterlocks As List(Of AAdvacnedDrawingParametric)

        Dim NewSubPanelCreated As Boolean = False
        ' The capacity is only a size hint taken from the panel sub-unit count. The list is filled
        ' in the loop below.
        NewPanels = New List(Of StileAndRailSlab)(window.SubUnits.GetByType(SubUnitTypes.VSP_Panel).Count)
        ' Math.Max keeps the capacity at zero when there are no panels, since a count of 0 - 1 =
        ' -1 would be an invalid List capacity.
        NewInterlocks = New List(Of AAdvacnedDrawingParametric)(Math.Max(0, window.SubUnits.GetByType(SubUnitTypes.VSP_Panel).Count - 1))

        For Each oSubunit As AWindow In window.SubUnits
            NewADPCreated = UpdateStileRailParametricRecurse(oSubunit, ADPsToRecalc)
            Select Case oSubunit.SubUnitType

                Case SubUnitTypes.VSP_Panel
                    ' TryCast adds Nothing if a panel sub-unit's ADP is not a StileAndRailSlab, so
                    ' the list can hold Nothing entries.
                    NewPanels.Add(TryCast(oSubunit.ADP, StileAndRailSlab))
                    NewSubPanelCreated = NewSubPanelCreated Or NewADPCreated
            End Select
        Next oSubunit

        ' One fresh GeneralShapeParametric per gap: 3 panels run I = 0 To 1 and give 2 interlocks.
        ' With 0 or 1 panel the upper bound is below 0 and no interlock is added.
        For I As Integer = 0 To NewPanels.Count - 2
            NewInterlocks.Add(New GeneralShapeParametric())
        Next

        Recalculate = NewSubPanelCreated Or IsNewADP

        ' With no new door or panel, only a change in slab count triggers replacement. The same
        ' number of different slab objects leaves the existing Slabs and Interlocks in place.
        If Not Recalculate Then
            Dim ExistingSubPanelCount As Integer = 0

            If Not SRDoor.Slabs Is Nothing Then
                ExistingSubPanelCount = SRDoor.Slabs.Count
            End If

            If ExistingSubPanelCount <> NewPanels.Count Then
                Recalculate = True
            End If
        End If

        ' Slabs and Interlocks are replaced together, so the interlocks are always freshly built
        ' objects whenever the slab list changes.
        If Recalculate Then
            SRDoor.Slabs = NewPanels
            SRDoor.Interlocks = NewInterlocks
        End If

        Recalculate = GenerateFromWindow(SRDoor, window) Or Recalculate

        If Recalculate And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))


        End If

        Return IsNewADP
    End Function

    ''' <summary>
    ''' Refreshes a door-system window's StileAndRailDoorSystem. Its continuous rails come from its
    ''' own sub-units, and its doors come from sibling windows in the parent window set.
    ''' </summary>
    Private Function UpdateSRDoorSystemParametric(ByVal window As AWindow, _
                                    ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim NewADPCreated As Boolean
        Dim Recalculate As Boolean

        Dim SRDoorSystem As StileAndRailDoorSystem = Nothing

        If window.ADP Is Nothing = False Then
            If TypeOf window.ADP Is StileAndRailDoorSystem Then
                SRDoorSystem = TryCast(window.ADP, StileAndRailDoorSystem)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If


        If SRDoorSystem Is Nothing Then
            SRDoorSystem = New StileAndRailDoorSystem()
            InitializeNewADP(window, SRDoorSystem)
            IsNewADP = True
        End If


        Dim NewContinuousIntermediateRails As List(Of AStileAndRailPanelParametric)
        Dim ExistingDoors As List(Of StileAndRailDoor)

        Dim NewSubPanelCreated As Boolean = False
        ExistingDoors = New List(Of StileAndRailDoor)
        NewContinuousIntermediateRails = New List(Of AStileAndRailPanelParametric)

        For Each oSubunit As AWindow In window.SubUnits
            NewADPCreated = UpdateStileRailParametricRecurse(oSubunit, ADPsToRecalc)
            Select Case oSubunit.SubUnitType

                Case SubUnitTypes.VSP_ContinuousRail
                    NewContinuousIntermediateRails.Add(TryCast(oSubunit.ADP, AStileAndRailPanelParametric))
                    NewSubPanelCreated = NewSubPanelCreated Or NewADPCreated

            End Select
        Next oSubunit

        ' Doors are gathered from every window in the parent window set whose ADP is a
        ' StileAndRailDoor. Without a parent window set, the list stays empty.
        If Not IsNothing(window.ParentWindowset) Then
            For Each oSubunit As AWindow In window.ParentWindowset.Windows
                If Not IsNothing(oSubunit.ADP) Then
                    If TypeOf oSubunit.ADP Is StileAndRailDoor Then
                        ExistingDoors.Add(DirectCast(oSubunit.ADP, StileAndRailDoor))
                    End If
                End If
            Next

        End If

        Recalculate = NewSubPanelCreated Or IsNewADP

        ' Only the continuous-rail count is compared here. A change in the number of doors alone
        ' does not cause the doors to be re-added.
        If Not Recalculate Then
            Dim ExistingSubPanelCount As Integer = 0

            If Not SRDoorSystem.ContinuousRails Is Nothing Then
                ExistingSubPanelCount = ExistingSubPanelCount + SRDoorSystem.ContinuousRails.Length
            End If

            If ExistingSubPanelCount <> NewContinuousIntermediateRails.Count Then
                Recalculate = True
            End If
        End If

        ' Both collections are cleared and rebuilt from the gathered lists, so rails or doors that
        ' are no longer present are dropped.
        If Recalculate Then
            SRDoorSystem.ClearContinuousRails()
            ' Each element of the AStileAndRailPanelParametric list is converted to
            ' SnRContinuousIntermediateRailParametric as the loop runs.
            For Each NewRail As SnRContinuousIntermediateRailParametric In NewContinuousIntermediateRails
                SRDoorSystem.AddContinuousRail(NewRail)

            Next
            SRDoorSystem.ClearDoors()
            For Each door As StileAndRailDoor In ExistingDoors
                SRDoorSystem.AddDoor(door)
            Next
        End If

        Recalculate = GenerateFromWindow(SRDoorSystem, window) Or Recalculate

        If Recalculate And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))


        End If

        Return IsNewADP
    End Function

    ''' <summary>
    ''' Refreshes a single stile window. A stile has no sub-units to recurse into, so only
    ''' GenerateFromWindow decides whether it is queued.
    ''' </summary>
    Private Function UpdateSRStileParametric(ByVal window As AWindow, _
                                        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim Recalculate As Boolean = False


        Dim SRStile As StileAndRailStile = Nothing
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is StileAndRailStile Then
                SRStile = TryCast(window.ADP, StileAndRailStile)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRStile Is Nothing Then
            SRStile = New StileAndRailStile()
            ' TryCast leaves ParentSlab as Nothing when the parent window's ADP is not a
            ' StileAndRailSlab. The parent slab is set only at creation.
            SRStile.ParentSlab = TryCast(window.ParentWindow.ADP, StileAndRailSlab)
            InitializeNewADP(window, SRStile)
            IsNewADP = True
        End If

        Recalculate = GenerateFromWindow(SRStile, window) Or Recalculate

        If Recalculate = True And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return IsNewADP
    End Function

    ''' <summary>
    ''' Refreshes an intermediate stile, which can sit inside any container parametric and not only
    ''' a slab.
    ''' </summary>
    Private Function UpdateSRIntermediateStileParametric(ByVal window As AWindow, _
                                        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim Recalculate As Boolean = False


        Dim SRStile As SnRIntermediateStileParametric = Nothing
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is SnRIntermediateStileParametric Then
                SRStile = TryCast(window.ADP, SnRIntermediateStileParametric)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRStile Is Nothing Then
            SRStile = New SnRIntermediateStileParametric()
            ' ParentParametric takes any AContainerParametric parent. ParentConfigurationPanel is
            ' set as well only when that parent is a configuration panel.
            SRStile.ParentParametric = TryCast(window.ParentWindow.ADP, AContainerParametric)
            If TypeOf window.ParentWindow.ADP Is SnRConfigurationPanelParametric Then SRStile.ParentConfigurationPanel = DirectCast(window.ParentWindow.ADP, SnRConfigurationPanelParametric)
            InitializeNewADP(window, SRStile)
            IsNewADP = True
        End If

        Recalculate = GenerateFromWindow(SRStile, window) Or Recalculate

        If Recalculate = True And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return IsNewADP
    End Function

    ''' <summary>
    ''' Same pattern as the stile function, but for a rail, whose ParentSlab also comes from the
    ''' parent window's ADP at creation.
    ''' </summary>
    Private Function UpdateSRRailParametric(ByVal window As AWindow, _
                                        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim Recalculate As Boolean = False


        Dim SRRail As StileAndRailRail = Nothing
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is StileAndRailRail Then
                SRRail = TryCast(window.ADP, StileAndRailRail)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRRail Is Nothing Then
            SRRail = New StileAndRailRail()
            SRRail.ParentSlab = TryCast(window.ParentWindow.ADP, StileAndRailSlab)
            InitializeNewADP(window, SRRail)
            IsNewADP = True
        End If

        Recalculate = GenerateFromWindow(SRRail, window) Or Recalculate

        If Recalculate = True And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return IsNewADP
    End Function

    ''' <summary>
    ''' Refreshes an intermediate rail. For the JTask layouts it also recurses into the rail's own
    ''' sub-units and records one of their ADPs under the "Bullet" key.
    ''' </summary>
    Private Function UpdateSRIntermediateRailParametric(ByVal window As AWindow, _
                                        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False


        Dim SRRail As SnRIntermediateRailParametric = Nothing
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is SnRIntermediateRailParametric Then
                SRRail = TryCast(window.ADP, SnRIntermediateRailParametric)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRRail Is Nothing Then
            SRRail = New SnRIntermediateRailParametric()
            SRRail.ParentParametric = TryCast(window.ParentWindow.ADP, AContainerParametric)
            If TypeOf window.ParentWindow.ADP Is SnRConfigurationPanelParametric Then SRRail.ParentConfigurationPanel = DirectCast(window.ParentWindow.ADP, SnRConfigurationPanelParametric)
            InitializeNewADP(window, SRRail)
            IsNewADP = True
        End If
        ' A rail inherited from a continuous rail is neither regenerated nor queued here, and only
        ' its creation flag is returned.
        If Not SRRail.IsInheritedFromContinuousRail Then
            Dim Recalculate As Boolean = False
            Recalculate = GenerateFromWindow(SRRail, window)

            Select Case SRRail.RailConfigurationType


                ' For both JTask variants, every sub-unit is recursed into. Each recursion result
                ' is ORed in, so a newly created sub-parametric queues this rail.
                Case SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.JTask, SnRIntermediateRailParametric.IntermediateRailConfigurationTypes.JTaskHorizontal
                    Dim oADP As AAdvacnedDrawingParametric = Nothing
                    For Each SubPanel As AWindow In window.SubUnits
                        Recalculate = UpdateStileRailParametricRecurse(SubPanel, ADPsToRecalc) Or Recalculate
                        ' oADP is overwritten on each pass, so only the last sub-unit's ADP is
                        ' kept. If that ADP is not an AAdvacnedDrawingParametric, it is Nothing
                        ' and "Bullet" is left unchanged.
                        oADP = TryCast(SubPanel.ADP, AAdvacnedDrawingParametric)
                    Next
                    If Not oADP Is Nothing Then
                        Dim OldADP As AAdvacnedDrawingParametric = Nothing
                        ' When the key is missing, TryGetValue leaves OldADP as Nothing, so the
                        ' first assignment always differs and marks the rail for recalculation.
                        SRRail.RailConfigurationItems.TryGetValue("Bullet", OldADP)
                        If OldADP Is oADP = False Then
                            SRRail.RailConfigurationItems("Bullet") = oADP
                            Recalculate = True
                        End If
                    End If

                ' Any other configuration type carries no items. Existing entries are cleared, and
                ' recalculation is flagged only if something was actually removed.
                Case Else
                    If SRRail.RailConfigurationItems.Count <> 0 Then
                        SRRail.RailConfigurationItems.Clear()
                        Recalculate = True
                    End If
            End Select

            If Recalculate = True And Not IsNewADP Then
                ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
            End If
        End If
        Return IsNewADP
    End Function

    ''' <summary>
    ''' Refreshes a continuous intermediate rail, linking it at creation to the door system held by
    ''' its parent window.
    ''' </summary>
    Private Function UpdateSRContinuousIntermediateRailParametric(ByVal window As AWindow, _
                                        ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim IsNewADP As Boolean = False
        Dim Recalculate As Boolean = False


        Dim SRRail As SnRContinuousIntermediateRailParametric = Nothing
        If window.ADP Is Nothing = False Then
            If TypeOf (window.ADP) Is SnRContinuousIntermediateRailParametric Then
                SRRail = TryCast(window.ADP, SnRContinuousIntermediateRailParametric)
            Else
                window.ADP.Dispose()
                window.ADP = Nothing
            End If
        End If

        If SRRail Is Nothing Then
            SRRail = New SnRContinuousIntermediateRailParametric()
            SRRail.ParentDoorSystem = TryCast(window.ParentWindow.ADP, StileAndRailDoorSystem)
            ' Newly created continuous rails are drawn as a dotted line. Reused ones keep their
            ' current drawing settings.
            SRRail.DrawingSettings.DrawingType = ADPDrawingTypes.Line
            SRRail.DrawingSettings.DashedStyle = DashStyle.Dot
            InitializeNewADP(window, SRRail)
            IsNewADP = True
        End If

        Recalculate = GenerateFromWindow(SRRail, window) Or Recalculate

        If Recalculate = True And Not IsNewADP Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        Return IsNewADP
    End Function


    ''' <summary>
    ''' Subscribes this class to one parametric's sub-parametric, recalculation and default-property
    ''' events and installs its clipper callback.
    ''' </summary>
    Public Sub AddADPEventHandler(ByVal oADP As AAdvacnedDrawingParametric)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <AddADPEventHandler> - Start")
        ' Each handler is removed before it is added, so calling this more than once on the same
        ' ADP does not produce duplicate subscriptions.
        RemoveHandler oADP.SubParametricAdded, AddressOf ADPSubParametricAddedEventHandler
        RemoveHandler oADP.Recalculated, AddressOf ADPRecalculateEventHandler
        RemoveHandler oADP.DefaultPropertyRequested, AddressOf ADPDefaultPropertiesRequested

        ' Through the SubParametricAdded handler, every child added later receives the same
        ' subscriptions, so handlers spread down the parametric tree.
        AddHandler oADP.SubParametricAdded, AddressOf ADPSubParametricAddedEventHandler
        Dim ofunc As AAdvacnedDrawingParametric.RecalculatedEventHandler = New AAdvacnedDrawingParametric.RecalculatedEventHandler(AddressOf ADPRecalculateEventHandler)
        AddHandler oADP.Recalculated, ofunc
        AddHandler oADP.DefaultPropertyRequested, AddressOf ADPDefaultPropertiesRequested
        ' This is an assignment, not a subscription, so it replaces any clipper callback set
        ' earlier.
        oADP.GetClipperInfoFunction = New AAdvacnedDrawingParametric.GetClipperInfoCallbak(AddressOf GetClipperInfo)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <AddADPEventHandler> - End")
    End Sub
    ''' <summary>
    ''' Subscribes the window-sync, sub-parametric, validation and assigned-item sync events of a
    ''' source parametric, again removing each handler first to avoid doubles.
    ''' </summary>
    Public Sub AddSyncADPEventHandlers(ByVal SourceADP As AAdvacnedDrawingParametric)

        RemoveHandler SourceADP.SyncToWindowRequested, AddressOf ADPSyncToWindowRequested
        RemoveHandler SourceADP.SubParametricAdded, AddressOf ADPSubParametricAdded
        RemoveHandler SourceADP.SubParametricRemoved, AddressOf ADPSubParametricRemoved
        RemoveHandler SourceADP.ValidationErrorOccured, AddressOf ADPValidationErrorOccured
        RemoveHandler SourceADP.SyncingFromAssignedDimension, AddressOf ADPSyncingFromAssignedDimension
        RemoveHandler SourceADP.SyncingFromAssignedQuestion, AddressOf ADPSyncingFromAssignedQuestion
        RemoveHandler SourceADP.SyncingFromAssignedOther, AddressOf ADPSyncingFromAssignedOther
        RemoveHandler SourceADP.SyncingToAssignedDimension, AddressOf ADPSyncingToAssignedDimension
        RemoveHandler SourceADP.SyncingToAssignedQuestion, AddressOf ADPSyncingToAssignedQuestion
        RemoveHandler SourceADP.SyncingToAssignedOther, AddressOf ADPSyncingToAssignedOther
        RemoveHandler SourceADP.DeterminingSyncingRequiredForDimension, AddressOf ADPDeterminingSyncingRequiredForDimension
        RemoveHandler SourceADP.DeterminingSyncingRequiredForQuestion, AddressOf ADPDeterminingSyncingRequiredForQuestion
        RemoveHandler SourceADP.DeterminingSyncingRequiredForOther, AddressOf ADPDeterminingSyncingRequiredForOther

        AddHandler SourceADP.SyncToWindowRequested, AddressOf ADPSyncToWindowRequested
        AddHandler SourceADP.SubParametricAdded, AddressOf ADPSubParametricAdded
        AddHandler SourceADP.SubParametricRemoved, AddressOf ADPSubParametricRemoved
        AddHandler SourceADP.ValidationErrorOccured, AddressOf ADPValidationErrorOccured
        AddHandler SourceADP.SyncingFromAssignedDimension, AddressOf ADPSyncingFromAssignedDimension
        AddHandler SourceADP.SyncingFromAssignedQuestion, AddressOf ADPSyncingFromAssignedQuestion
        AddHandler SourceADP.SyncingFromAssignedOther, AddressOf ADPSyncingFromAssignedOther
        AddHandler SourceADP.SyncingToAssignedDimension, AddressOf ADPSyncingToAssignedDimension
        AddHandler SourceADP.SyncingToAssignedQuestion, AddressOf ADPSyncingToAssignedQuestion
        AddHandler SourceADP.SyncingToAssignedOther, AddressOf ADPSyncingToAssignedOther
        AddHandler SourceADP.DeterminingSyncingRequiredForDimension, AddressOf ADPDeterminingSyncingRequiredForDimension
        AddHandler SourceADP.DeterminingSyncingRequiredForQuestion, AddressOf ADPDeterminingSyncingRequiredForQuestion
        AddHandler SourceADP.DeterminingSyncingRequiredForOther, AddressOf ADPDeterminingSyncingRequiredForOther

    End Sub
    ''' <summary>
    ''' Subscribes only the property-binding reset and default-property events, with the same
    ''' remove-then-add pattern.
    ''' </summary>
    Public Sub AddBaseSyncADPEventHandlers(ByVal SourceADP As AAdvacnedDrawingParametric)
        RemoveHandler SourceADP.ResettingPropertyBindings, AddressOf ADPResettingPropertyBindings
        RemoveHandler SourceADP.DefaultPropertyRequested, AddressOf ADPDefaultPropertiesRequested

        AddHandler SourceADP.ResettingPropertyBindings, AddressOf ADPResettingPropertyBindings
        AddHandler SourceADP.DefaultPropertyRequested, AddressOf ADPDefaultPropertiesRequested
    End Sub

    ''' <summary>
    ''' Hooks a newly added child parametric into the same events as its parent.
    ''' </summary>
    Public Sub ADPSubParametricAddedEventHandler(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.SubParametricAddedEventArgs)
        AddADPEventHandler(e.NewParametric)
    End Sub

    ''' <summary>
    ''' After a parametric recalculates, its assigned window is updated from it.
    ''' </summary>
    Public Sub ADPRecalculateEventHandler(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.RecalculatedEventArgs)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <ADPRecalculateEventHandler> - Start")
        Dim oADP As AAdvacnedDrawingParametric = TryCast(sender, AAdvacnedDrawingParametric)
        UpdateWindow(oADP.AssignedWindow)
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <ADPRecalculateEventHandler> - End")
    End Sub
    ''' <summary>
    ''' Adapts the event signature to the overridable one-argument overload, so derived classes
    ''' override that overload instead of the handler.
    ''' </summary>
    Private Sub ADPDefaultPropertiesRequested(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs)
        ADPDefaultPropertiesRequested(e)
    End Sub

    ''' <summary>
    ''' Fills default properties for a requesting parametric. Stile-and-rail defaults apply only to
    ''' the listed stile-and-rail product types outside the sunroom configurator. Shape-specific
    ''' defaults are requested in every case.
    ''' </summary>
    Protected Overridable Sub ADPDefaultPropertiesRequested(ByVal e As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs)
        Dim IsPMasterDoor As Boolean = True
        ' Inside the sunroom configurator the stile-and-rail defaults are skipped whatever the
        ' product type.
        If (LibraryObject IsNot Nothing) AndAlso (LibraryObject.InSunRoomConfigurator = True) Then
            IsPMasterDoor = False
        End If
        Dim ProductType As ProductTypes = Nothing
        ' The product type comes from either the assigned window or the assigned window set. For
        ' any other assigned type it keeps its default enum value.
        Select Case e.RequestingParametric.AssignedType
            Case ADPAssignedItemTypes.Window
                ProductType = e.RequestingParametric.AssignedWindow.ProductType
            Case ADPAssignedItemTypes.WindowSet
                ProductType = e.RequestingParametric.AssignedWindowset.ProductType
        End Select
        ' The five listed stile-and-rail products fall through with no action, keeping the flag.
        ' Every other product type clears it.
        Select Case ProductType
            Case ProductTypes.Stile_And_Rail_Door_System, ProductTypes.Stile_And_Rail_Door, ProductTypes.Stile_And_Rail_Door_7_0, ProductTypes.Stile_And_Rail_Slab, ProductTypes.Stile_And_Rail_Slab_7_0
            Case Else
                IsPMasterDoor = False
        End Select
        If IsPMasterDoor = True Then
            StileRailADPDefaultPropertiesRequested(e)
        End If

        ' This call runs after the stile-and-rail defaults when those apply, and on its own
        ' otherwise.
        ShapeSpecifcADPDefaultPropertiesRequested(e)
    End Sub


#End Region



End Class
