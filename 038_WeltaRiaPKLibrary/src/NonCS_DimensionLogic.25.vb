' Adjusts which window and subunit dimensions are shown, locked and shared across a window set,
' walking a window tree and applying rules per subunit type.
' StandardWindowSubUnitDimensionFiltering and the three FilterAllSubUnits overloads visit subunits
' depth-first. For each one, an ADP synced at AllDimensions first filters its assigned dimensions,
' then the code dispatches on SubUnitType to an overridable Standard...Filtering method. Most of
' those start with FilterDimensionsByShape, which resets Visible, Locked and common-logic flags
' from shape tables, and then apply type rules on top, so later writes win over earlier ones.
' Stile and rail handlers end with the shared face and rail-location rules, and the slab handler
' also depends on the window set's tip-to-tip answer and the window's dimension workflow.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Standard subunit filtering functions"

    ''' <summary>
    ''' Entry point for one subunit and everything beneath it. The window set is always passed as
    ''' Nothing here, so handlers that need window-set data, such as the slab handler, skip those
    ''' steps, and the window passed on is SourceSubUnit.ParentWindow. Subunit types with no Case
    ''' below get only the ADP step and the recursion into their children.
    ''' </summary>
    Public Sub StandardWindowSubUnitDimensionFiltering(SourceSubUnit As AWindow)

        ' When SourceSubUnit is not a subunit, this ADP step is skipped; the FilterAllSubUnits
        ' overloads apply the same step to every child without an IsSubUnit check.
        If (SourceSubUnit.IsSubUnit AndAlso IsWindowADPSynced(SourceSubUnit, ADPSyncLevels.AllDimensions)) Then
            CType(SourceSubUnit.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
        End If

        ' The same ten cases appear in each FilterAllSubUnits overload, so a type handled in only
        ' one of these lists would be filtered on some paths and not on others.
        Select Case SourceSubUnit.SubUnitType
            Case ParadigmPlus.SubUnitTypes.Glass
                StandardGlassSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.Slab
                StandardSlabSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.IntermediateRail
                StandardIntRailSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.Rail
                StandardRailSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.IntermediateStile
                StandardIntStileSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.Stile
                StandardStileSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.SRContainer
                StandardSRContainerSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.Sash
                StandardSashSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.WoodPanelInset
                StandardWoodPanelSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
            Case ParadigmPlus.SubUnitTypes.ContinuousIntermediateRail
                StandardContinuousIntRailSubUnitDimenesionFiltering(Nothing, SourceSubUnit.ParentWindow, SourceSubUnit)
        End Select

        ' Depth-first recursion: each child and its descendants are filtered after their parent
        ' using the same dispatch, and a subunit with no children ends the recursion.
        Dim lSubUnit As AWindow
        For Each lSubUnit In SourceSubUnit.SubUnits
            StandardWindowSubUnitDimensionFiltering(CType(lSubUnit, ParadigmPlus.AWindow))
        Next

    End Sub

    ''' <summary>
    ''' Filters the direct subunits of a window group against SourceWindow, then hands each one's
    ''' descendants to the three-argument overload. No window set is known at this level, so Nothing
    ''' is passed throughout and the window-set-dependent slab steps do not run.
    ''' </summary>
    Private Sub FilterAllSubUnits(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindow As AWindow)
        Dim lSubUnit As AWindow

        For Each lSubUnit In SourceWindowGroup.SubUnits
            'Call the new generalized method to filter out dimensions from DCD that are not applicable
            If (IsWindowADPSynced(lSubUnit, ADPSyncLevels.AllDimensions)) Then
                CType(lSubUnit.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
            End If

            Select Case lSubUnit.SubUnitType
                Case ParadigmPlus.SubUnitTypes.Glass
                    StandardGlassSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Slab
                    StandardSlabSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateRail
                    StandardIntRailSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Rail
                    StandardRailSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateStile
                    StandardIntStileSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Stile
                    StandardStileSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.SRContainer
                    StandardSRContainerSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Sash
                    StandardSashSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.WoodPanelInset
                    StandardWoodPanelSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.ContinuousIntermediateRail
                    StandardContinuousIntRailSubUnitDimenesionFiltering(Nothing, SourceWindow, lSubUnit)
            End Select

            ' Descends into this subunit's children with the window set still Nothing and
            ' SourceWindow unchanged.
            FilterAllSubUnits(CType(Nothing, AWindowset), SourceWindow, lSubUnit)
        Next
    End Sub

    ''' <summary>
    ''' Same walk starting from a window's own subunits, carrying the window set so handlers such as
    ''' the slab one can read window-set dimensions like Desired Width and the tip-to-tip answer.
    ''' </summary>
    Private Sub FilterAllSubUnits(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
        Dim lSubUnit As AWindow

        For Each lSubUnit In SourceWindow.SubUnits
            'Call the new generalized method to filter out dimensions from DCD that are not applicable
            If (IsWindowADPSynced(lSubUnit, ADPSyncLevels.AllDimensions)) Then
                CType(lSubUnit.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
            End If

            Select Case lSubUnit.SubUnitType
                Case ParadigmPlus.SubUnitTypes.Glass
                    StandardGlassSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Slab
                    StandardSlabSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateRail
                    StandardIntRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Rail
                    StandardRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateStile
                    StandardIntStileSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Stile
                    StandardStileSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.SRContainer
                    StandardSRContainerSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Sash
                    StandardSashSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.WoodPanelInset
                    StandardWoodPanelSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.ContinuousIntermediateRail
                    StandardContinuousIntRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
            End Select

            ' Recurses into this subunit's children; SourceWindow stays the top window passed in,
            ' not the child's immediate parent.
            FilterAllSubUnits(SourceWindowset, SourceWindow, lSubUnit)
        Next

    End Sub

    ''' <summary>
    ''' Recursive worker: filters every child of SourceSubUnit and then that child's children, with
    ''' the same window set and top window. An empty SubUnits collection ends the recursion.
    ''' </summary>
    Private Sub FilterAllSubUnits(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow)
        Dim lSubUnit As AWindow

        For Each lSubUnit In SourceSubUnit.SubUnits
            'Call the new generalized method to filter out dimensions from DCD that are not applicable
            If (IsWindowADPSynced(lSubUnit, ADPSyncLevels.AllDimensions)) Then
                CType(lSubUnit.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
            End If

            Select Case lSubUnit.SubUnitType
                Case ParadigmPlus.SubUnitTypes.Glass
                    StandardGlassSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Slab
                    StandardSlabSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateRail
                    StandardIntRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Rail
                    StandardRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.IntermediateStile
                    StandardIntStileSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Stile
                    StandardStileSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.SRContainer
                    StandardSRContainerSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.Sash
                    StandardSashSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.WoodPanelInset
                    StandardWoodPanelSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
                Case ParadigmPlus.SubUnitTypes.ContinuousIntermediateRail
                    StandardContinuousIntRailSubUnitDimenesionFiltering(SourceWindowset, SourceWindow, lSubUnit)
            End Select

            FilterAllSubUnits(SourceWindowset, SourceWindow, lSubUnit)
        Next

    End Sub

    ''' <summary>
    ''' Glass dimensions are shape-filtered with every one locked unless the ADP is synced at
    ''' AllDimensions, in which case the shape's unlocked list decides which stay editable.
    ''' </summary>
    Public Overridable Sub StandardGlassSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, Not IsWindowADPSynced(SourceSubUnit, ADPSyncLevels.AllDimensions), True)

        ' FilterAssignedDimensions comes after FilterDimensionsByShape so that whatever it sets on
        ' these dimensions is applied last rather than being overwritten by the shape pass.
        ' Reached from StandardWindowSubUnitDimensionFiltering, it therefore runs twice for a
        ' synced glass subunit.
        If (IsWindowADPSynced(SourceSubUnit, ADPSyncLevels.AllDimensions)) Then
            CType(SourceSubUnit.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
        End If
    End Sub

    ''' <summary>
    ''' Every shape-listed slab dimension is locked first; the tip-to-tip rules below can then
    ''' selectively unlock width and height, or relock them.
    ''' </summary>
    Public Overridable Sub StandardSlabSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, True, True)
        ' Settings are read for SourceWindow rather than the subunit, so the workflow check
        ' follows the window passed in by the caller.
        Dim lDimWorkflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)
        ' With no measuring workflow or no window set, nothing past shape filtering applies,
        ' including the split-door step at the end.
        If lDimWorkflowSettings.CurrentWorkFlow <> DimensionWorkflowSettingsTS.WorkflowTypes.None AndAlso SourceWindowset IsNot Nothing Then
            ' Looked up by name on the window set; a missing dimension or a missing answer skips
            ' both tip-to-tip blocks below but not the split-door call at the end.
            Dim lTipToTipTypeDimension As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")
            If lTipToTipTypeDimension IsNot Nothing _
                    AndAlso lTipToTipTypeDimension.CurrentAnswer IsNot Nothing Then

                ' Only the bottom-rail-centerline-to-top-rail tip-to-tip type opens slab width and
                ' height for entry; other types leave them locked from shape filtering.
                If SharedLibrary.GetTipToTipType(lTipToTipTypeDimension.CurrentAnswer.BackendName) = TipToTipTypes.FromTheBottomRailCenterlineToTheTopRailTopRail Then
                    Dim lSlabSubUnitDim As Dimension = Nothing
                    ' Any result below zero, including the -1 fallback, is treated as no usable
                    ' Desired Width on the window set. Example: a value of 36 is not below zero,
                    ' so the slab width stays locked whatever the window's answer is.
                    Dim lDesiredWidthDimValue As Single = SourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1.0F)
                    ' setup as -1, if the designer hasn't entered a valid Desired Width,
                    'open the Y dimension entry for the header slab
                    Dim lDesiredHeightDimValue As Single = SourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1.0F)
                    ' setup as -1, if the designer hasn't entered a valid Desired Height,
                    'open the Z dimension entry for the header slab
                    'open dimension entry for both dimensions for slab subunit - both dimension entry value boxes available and available light grey
                    'when designer enter values in the Desired Width and Desired Height level values, set up first as Grayed out
                    'cross subunit formulas:
                    'SlabSubUnit.WeldWidth = SlabSubUnit.TipToTopReveal = SlabSubUnit.TipToBottom Reveal = LiteSizeEntered *0.5
                    'SlabSubUnit.TotalHeight = SlabSubUnit.Frame(Bottom R3 Top) + Slab.WeldWidth + SlabSubUnit.Frame(Top R1 Top)
                    lSlabSubUnitDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
                    If lSlabSubUnitDim IsNot Nothing Then
                        ' Both conditions are needed to unlock: no usable window-set Desired Width
                        ' and a custom answer on the window's DesiredWidth dimension; otherwise
                        ' the lock from shape filtering stays.
                        If lDesiredWidthDimValue < 0.0F AndAlso (QnAHelpers.DimensionAnswerIsCustom(
                            SourceWindow.Dimensions.FindByType(MeasurementTypes.DesiredWidth))) Then
                            lSlabSubUnitDim.Locked = False
                        End If
                        ' Set whether or not the dimension was unlocked, so with this tip-to-tip
                        ' type the slab width always requires all units in the window set to be
                        ' selected.
                        lSlabSubUnitDim.RequireAllUnitsInWindowSetSelected = True
                    End If

                    lSlabSubUnitDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
                    If lSlabSubUnitDim IsNot Nothing Then
                        ' Mirrors the width rule using the window set's Desired Height and the
                        ' window's DesiredHeight answer.
                        If lDesiredHeightDimValue < 0.0F AndAlso (QnAHelpers.DimensionAnswerIsCustom(
                            SourceWindow.Dimensions.FindByType(MeasurementTypes.DesiredHeight))) Then
                            lSlabSubUnitDim.Locked = False
                        End If
                        lSlabSubUnitDim.RequireAllUnitsInWindowSetSelected = True
                    End If
                    'open dimension entry for both dimensions for slab subunit -
                    'both dimension entry value boxes available and available light grey  END
                End If

                ' Runs after the unlock block, so in the InsiderView workflow a blank tip-to-tip
                ' answer relocks both slab dimensions even if they were opened above.
                ' CurrentAnswer cannot be Nothing here because this block sits inside the null
                ' checks on the tip-to-tip dimension.
                If lDimWorkflowSettings.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.InsiderView Then
                    Dim lSlabSubUnitDim As Dimension = Nothing

                    ' If there is no answer for the Tip To Tip question...
                    If lTipToTipTypeDimension.CurrentAnswer.IsBlankAnswer Then

                        ' Set both X and Y dims to Locked.
                        lSlabSubUnitDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
                        If lSlabSubUnitDim IsNot Nothing Then
                            lSlabSubUnitDim.Locked = True
                        End If
                        lSlabSubUnitDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
                        If lSlabSubUnitDim IsNot Nothing Then
                            lSlabSubUnitDim.Locked = True
                        End If

                    End If
                End If
            End If

            'added also into SOQDimensionLogic
            'REX-16210 - 5.0 - TRQ dimension matrix update new dimension - Split Door SL
            DimensionWF_SplitDoorSLDimension(SourceWindowset, SourceSubUnit, MeasurementTypes.WindowWidth)
            '_____________________________________________________________________________
        End If
    End Sub

    ''' <summary>
    ''' Sash dimensions follow the shape tables only, all locked unless the ADP is synced at
    ''' AllDimensions; unlike glass, the ADP filter is not reapplied afterwards.
    ''' </summary>
    Protected Overridable Sub StandardSashSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, Not IsWindowADPSynced(SourceSubUnit, ADPSyncLevels.AllDimensions), True)
    End Sub

    ''' <summary>
    ''' No further rules follow, so every shape-listed wood panel dimension ends locked, with
    ''' visibility taken from the shape table.
    ''' </summary>
    Protected Overridable Sub StandardWoodPanelSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape - lock all even assigned non blank dimension
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, True, True)
    End Sub

    ''' <summary>
    ''' No shape filtering or locking happens here; only Visible changes, so each dimension keeps
    ''' whatever lock state it already had.
    ''' </summary>
    Protected Overridable Sub StandardSRContainerSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Hide all SR Container Dimensions as they are not needed, mainly space collection filtering
        Dim lDimension As ParadigmPlus.Dimension
        For Each lDimension In SourceSubUnit.Dimensions
            lDimension.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Every shape-listed stile dimension is locked first; StileDimensionFiltering then reopens the
    ''' face and rail position entries and hides the width.
    ''' </summary>
    Protected Overridable Sub StandardStileSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, True, True)

        StileDimensionFiltering(SourceSubUnit)
    End Sub

    ''' <summary>
    ''' Intermediate stiles start from the shape's unlocked list. Height is then always locked, and
    ''' width is locked for NotSpecified, Rectangle and Hexagon shapes. For any other shape, width
    ''' keeps the lock state the shape table gave it.
    ''' </summary>
    Protected Overridable Sub StandardIntStileSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, False, True)

        Dim lDimension As ParadigmPlus.Dimension

        'Lock Rail Width
        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
        If lDimension IsNot Nothing Then
            lDimension.Locked = True
        End If

        'Lock Rail Height if not a Horizontal Sash
        If lShape = ExtendedShapes.NotSpecified OrElse lShape = ExtendedShapes.Rectangle _
            OrElse lShape = ExtendedShapes.Hexagon Then
            lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
            If lDimension IsNot Nothing Then
                lDimension.Locked = True
            End If
        End If

        ' Runs last so that its face and location settings, and the hiding of WindowWidth,
        ' override the locks just set.
        StileDimensionFiltering(SourceSubUnit)
    End Sub

    ''' <summary>
    ''' Intermediate rails take the shape's unlocked list, then lock width always and height for the
    ''' three listed shapes. They also get an extra visibility pass when the rail shape is
    ''' unspecified and a final full lock when inherited from a continuous rail.
    ''' </summary>
    Protected Overridable Sub StandardIntRailSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, False, True)

        Dim lADP As AAdvacnedDrawingParametric
        'Get question from the sub-unit
        Dim lRailShapeQuestion As Question = SourceSubUnit.QuestionGroups.FindQuestion("Rail Shape")

        ' Applies only when the Rail Shape question exists and has an answer whose backend name is
        ' exactly NotSpecified; a missing question or answer skips the pass.
        If Not IsNothing(lRailShapeQuestion) AndAlso
                Not IsNothing(lRailShapeQuestion.CurrentAnswer) AndAlso
                lRailShapeQuestion.CurrentAnswer.BackendName = "NotSpecified" Then
            'Show the rail dimensions that have a value
            For Each lDim As Dimension In SourceSubUnit.Dimensions
                Select Case lDim.MeasurementKind
                    Case MeasurementTypes.WindowHeight, MeasurementTypes.WindowWidth,
                         MeasurementTypes.TipToBottomReveal, MeasurementTypes.TipToTipWidth,
                         MeasurementTypes.TipToTopReveal, MeasurementTypes.GlassWidth,
                         MeasurementTypes.GlassHeight, MeasurementTypes.CrossMullionHeight
                        ' Only turns dimensions on: a listed dimension with a zero or negative
                        ' value keeps whatever visibility the shape filter gave it. Example:
                        ' GlassWidth 12 becomes visible, while GlassHeight 0 is left as it was.
                        If lDim.Value > 0.0F Then
                            lDim.Visible = True
                        End If
                End Select
            Next
        End If

        Dim lDimension As ParadigmPlus.Dimension

        'Lock Rail Width
        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
        If lDimension IsNot Nothing Then
            lDimension.Locked = True
        End If

        'Lock rail height if not a Horizontal Sash
        If lShape = ExtendedShapes.NotSpecified OrElse lShape = ExtendedShapes.Rectangle _
            OrElse lShape = ExtendedShapes.Hexagon Then
            lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
            If lDimension IsNot Nothing Then
                lDimension.Locked = True
            End If
        End If

        ' Face and location rules run after the size locks and can unlock the RailPosition entry
        ' and, depending on FaceToCenter, the Face entry.
        StileRailFaceDimensionFiltering(SourceSubUnit)
        StileRailLocationDimensionFiltering(SourceSubUnit)

        ' Must stay after the face and location rules: for a rail inherited from a continuous
        ' rail, this locks every dimension, including the RailPosition entry those rules just
        ' unlocked.
        lADP = GetADP(SourceSubUnit)
        If Not IsNothing(lADP) AndAlso TypeOf lADP Is SnRIntermediateRailParametric _
            AndAlso CType(lADP, SnRIntermediateRailParametric).IsInheritedFromContinuousRail Then
            For Each lDimension In SourceSubUnit.Dimensions
                lDimension.Locked = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the rail handler without the head-rail step: width always locked, height locked for
    ''' NotSpecified, Rectangle and Hexagon shapes, then the face and location rules.
    ''' </summary>
    Protected Overridable Sub StandardContinuousIntRailSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, False, True)

        Dim lDimension As ParadigmPlus.Dimension
        'Lock Rail Width
        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
        If lDimension IsNot Nothing Then
            lDimension.Locked = True
        End If

        ' For any other shape, height keeps the lock state FilterDimensionsByShape gave it.
        If lShape = ExtendedShapes.NotSpecified OrElse lShape = ExtendedShapes.Rectangle _
            Or lShape = ExtendedShapes.Hexagon Then
            'Lock Rail Height
            lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
            If lDimension IsNot Nothing Then
                lDimension.Locked = True
            End If
        End If

        StileRailFaceDimensionFiltering(SourceSubUnit)
        StileRailLocationDimensionFiltering(SourceSubUnit)
    End Sub

    ''' <summary>
    ''' Rails: shape tables first with their unlocked list, then width always locked, height locked
    ''' for the three listed shapes, a head-rail reveal rule, and finally the shared face and
    ''' location rules.
    ''' </summary>
    Protected Overridable Sub StandardRailSubUnitDimenesionFiltering(SourceWindowset As AWindowset, SourceWindow As AWindow, SourceSubUnit As AWindow)
        'Get the shape of the ADP (or parent window)
        Dim lShape As ExtendedShapes = GetShapeFromADPOrWindow(SourceSubUnit)

        'Filter the dimension based on shape
        FilterDimensionsByShape(SourceSubUnit.Dimensions, lShape, False, True)

        Dim lDimension As ParadigmPlus.Dimension
        'Lock Rail Width
        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
        If lDimension IsNot Nothing Then
            lDimension.Locked = True
        End If

        'ROCRV-4594
        If lShape = ExtendedShapes.NotSpecified OrElse lShape = ExtendedShapes.Rectangle _
            Or lShape = ExtendedShapes.Hexagon Then
            'Lock Rail Height
            lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowHeight)
            If lDimension IsNot Nothing Then
                lDimension.Locked = True
            End If
        End If

        'ROCRV-1747
        If SourceWindow.Shape <> ParadigmPlus.WindowTypes.Glue_Bead Then
            ' The subunit is matched by its name string, so only a subunit named exactly Head
            ' Rail, on a window whose shape is not Glue_Bead, gets this rule.
            If SourceSubUnit.SubUnitName = "Head Rail" Then
                lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.TipToTopReveal)
                If lDimension IsNot Nothing Then
                    lDimension.Locked = True
                    ' The reveal stays locked and is shown only when it already holds a positive
                    ' value; a value of 0 hides it.
                    lDimension.Visible = lDimension.Value > 0.0F
                End If
            End If
        End If

        StileRailFaceDimensionFiltering(SourceSubUnit)
        StileRailLocationDimensionFiltering(SourceSubUnit)
    End Sub

    ''' <summary>
    ''' Face is always shown, and its lock depends on the FaceToCenter dimension. If FaceToCenter
    ''' holds a value of zero or more, Face is locked and takes that value. A negative value marks
    ''' Face as still to be entered, so it keeps the computed lock.
    ''' </summary>
    Protected Sub StileRailFaceDimensionFiltering(SourceSubUnit As AWindow)
        Dim lDimension As ParadigmPlus.Dimension
        Dim lEditable As Boolean

        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Face)
        If Not lDimension Is Nothing Then
            ' Despite its name, lEditable holds Face's current lock state as left by earlier
            ' filtering, and True means locked.
            lEditable = lDimension.Locked

            ' Stiles and intermediate stiles are always unlocked here, while rails keep Face's
            ' existing lock state.
            If SourceSubUnit.SubUnitType = SubUnitTypes.Stile Or _
                SourceSubUnit.SubUnitType = SubUnitTypes.IntermediateStile Then

                'put all stile dimensions in non-locked mode for this subunit.
                'This function will be called only when user explicitly reqests filtering.
                'We are doing this so that now user can change the stile dim type.
                lEditable = False
            End If

            'When dimension is Face, then show it always and allow it to ediable if value constraint fails
            lDimension.Visible = True

            Dim lIsRequired As Boolean = True
            Dim lDimWFactor As ParadigmPlus.Dimension
            lDimWFactor = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.FaceToCenter)
            If Not lDimWFactor Is Nothing Then
                QnAHelpers.ValidateCurrentAnswerShared(lDimWFactor, IsNomenclatureBrand(Me))
                ' Example: FaceToCenter -1 gives True, so Face keeps the lock from lEditable;
                ' FaceToCenter 2.5 gives False, so Face is locked and set to 2.5 below. A missing
                ' FaceToCenter leaves this True.
                lIsRequired = (lDimWFactor.Value < 0)
                ' Face was just made visible, so FaceToCenter is always shown too, and it takes
                ' the lock state held in lEditable.
                lDimWFactor.Visible = lDimension.Visible
                lDimWFactor.Locked = lEditable
                lDimWFactor.CommonLocked = CommonLock.Commonlocked
                lDimWFactor.RequireAllUnitsInWindowSetSelected = False
                lDimWFactor.CommonLogicValue = ParadigmPlus.CommonLogicValues.ShowOnlyVisibleValues
                lDimWFactor.Answers.ResetVisible()
            End If

            ' Face ends locked either when it was locked before, as for rails, or when
            ' FaceToCenter already supplies its value.
            lDimension.Locked = lEditable Or Not lIsRequired
            If lIsRequired Then
                lDimension.CommonLogicValue = ParadigmPlus.CommonLogicValues.ShowOnlyVisibleValues
            Else
                ' Reached only when FaceToCenter exists with a value of zero or more, because
                ' lIsRequired stays True when it is missing; Face copies that value as a subunit
                ' answer.
                lDimension.SetValueAndAnsweredBy(lDimWFactor.Value, AnsweredBy.SubunitAnswered)
            End If
        End If
    End Sub

    ''' <summary>
    ''' RailPosition is always shown and editable, while RailOffset is shown but locked whenever the
    ''' position answer is Standard.
    ''' </summary>
    Protected Sub StileRailLocationDimensionFiltering(SourceSubUnit As AWindow)
        '3rd and 4th rule
        Dim lDimension As ParadigmPlus.Dimension
        ' Stays False when RailPosition is missing or unanswered, which leaves RailOffset
        ' editable.
        Dim lOffsetDisabled As Boolean = False
        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.RailPosition)
        If Not lDimension Is Nothing Then
            'When Rail Position is Always Visible
            lDimension.Visible = True
            lDimension.Locked = False

            lDimension.CommonLocked = CommonLock.Commonlocked
            lDimension.RequireAllUnitsInWindowSetSelected = False
            lDimension.CommonLogicValue = ParadigmPlus.CommonLogicValues.Show3Values

            ' The backend name must be exactly Standard to disable the offset; any other answer
            ' keeps it open.
            If Not lDimension.CurrentAnswer Is Nothing AndAlso lDimension.CurrentAnswer.BackendName = "Standard" Then
                lOffsetDisabled = True
            End If

            lDimension.Answers.ResetVisible()
        End If

        lDimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.RailOffset)
        If Not lDimension Is Nothing Then
            'Partial rule that was reversed - ROC-7346
            lDimension.Visible = True
            ' Example: a position answered Standard locks the offset, while any other position
            ' answer, or none, leaves it unlocked.
            lDimension.Locked = lOffsetDisabled

            lDimension.CommonLocked = CommonLock.Commonlocked
            lDimension.RequireAllUnitsInWindowSetSelected = False
            lDimension.CommonLogicValue = ParadigmPlus.CommonLogicValues.Show3Values
        End If
    End Sub

    ''' <summary>
    ''' Resets every shape-related dimension in lDimensions from three tables: the possible types,
    ''' the types visible for SourceShape and the types unlocked for it. Dimensions whose type is
    ''' not in the possible list are not touched by the loop. LockAll swaps the unlocked list for an
    ''' empty one, so every possible dimension ends locked. Afterwards it adjusts DetailDefinition
    ''' answers and the mesh dimensions, whose rules depend on the visibility just set.
    ''' </summary>
    Protected Sub FilterDimensionsByShape(lDimensions As ParadigmPlus.DimensionList, SourceShape As ExtendedShapes, LockAll As Boolean, HideAllOnCommon As Boolean)
        Dim lPossibleDimensions() As ExtendedMeasurementTypes = GetShapeBasedDimensionTypes()
        Dim lVisibleDimensions As List(Of ExtendedMeasurementTypes) = GetVisibleDimensionsForShape(SourceShape)
        Dim lUnlockedDimensions As List(Of ExtendedMeasurementTypes)
        If LockAll Then
            lUnlockedDimensions = New List(Of ExtendedMeasurementTypes)(0)
        Else
            lUnlockedDimensions = GetUnlockedDimensionsForShape(SourceShape)
        End If

        'Hide all dimensions that are not assigned to this shape
        QnAHelpers.ValidateCurrentAnswerShared(lDimensions.FindByType(MeasurementTypes.ConfigurationGap), IsNomenclatureBrand(Me))

        Dim DetailDimension As ParadigmPlus.Dimension

        ' Each dimension present has both flags overwritten, so earlier Visible or Locked settings
        ' on these types are discarded; handlers that need other values set them after this call.
        For Each lDimension As ExtendedMeasurementTypes In lPossibleDimensions
            DetailDimension = lDimensions.FindByType(lDimension)
            If Not DetailDimension Is Nothing Then
                DetailDimension.Visible = lVisibleDimensions.Contains(lDimension)
                ' Example: a type visible for the shape but not in the unlocked list ends shown
                ' and locked, and with LockAll every type ends locked.
                DetailDimension.Locked = Not lUnlockedDimensions.Contains(lDimension)
                DetailDimension.RequireAllUnitsInWindowSetSelected = False

                If HideAllOnCommon Then
                    DetailDimension.CommonLogicValue = ParadigmPlus.CommonLogicValues.Show3Values
                Else
                    DetailDimension.CommonLogicValue = ParadigmPlus.CommonLogicValues.ShowOnlyVisibleValues
                End If

                DetailDimension.CommonLocked = CommonLock.Commonlocked
            End If
        Next

        Dim lDimension2 As ParadigmPlus.Dimension
        lDimension2 = lDimensions.FindByType(MeasurementTypes.DetailDefinition)
        If lDimension2 IsNot Nothing Then
            ' Reads Visible as just set by the loop, so this block has to stay after it. A visible
            ' DetailDefinition shows every answer except NotSupported, and a hidden one hides all
            ' of its answers.
            If (lDimension2.Visible) Then
                lDimension2.Answers.ShowAllAnswers()
                lDimension2.Answers.SetVisible(False, ExtendedDetailDefinitionTypes.NotSupported.AnswerName)
            Else
                lDimension2.Answers.HideAllAnswers()
            End If
        End If

        lDimension2 = lDimensions.FindByType(MeasurementTypes.MeshSpacing)
        If lDimension2 IsNot Nothing Then
            ' A mesh spacing of 0 or less counts as not set. Example: spacing 0 hides and locks
            ' MeshDirection and Basemesh, while spacing 4 unlocks both and shows them only if
            ' MeshSpacing itself is visible.
            Dim lMeshSpacingNotNothing As Boolean = lDimension2.Value > 0.0F
            Dim lDimension3 As ParadigmPlus.Dimension
            lDimension3 = lDimensions.FindByType(MeasurementTypes.MeshDirection)
            If lDimension3 IsNot Nothing Then
                lDimension3.Visible = lMeshSpacingNotNothing And lDimension2.Visible
                lDimension3.Locked = lMeshSpacingNotNothing = False
            End If
            lDimension3 = lDimensions.FindByType(MeasurementTypes.Basemesh)
            If lDimension3 IsNot Nothing Then
                lDimension3.Visible = lMeshSpacingNotNothing And lDimension2.Visible
                lDimension3.Locked = Not lMeshSpacingNotNothing
            End If

            Dim lDimension4 As ParadigmPlus.Dimension
            ' With mesh spacing set on the Pentagonal9C, Pentagonal13A16A or Trapezoid13A16A
            ' shapes, the pitch offset, overall frame pitch and width are all locked, and the
            ' pitch offset is looked up by name rather than by type.
            If lMeshSpacingNotNothing Then
                Select Case SourceShape
                    Case ExtendedShapes.Pentagonal9C, ExtendedShapes.Pentagonal13A16A, ExtendedShapes.Trapezoid13A16A
                        lDimensions("Overall Frame Pitch Offset").Locked = lMeshSpacingNotNothing
                        lDimension4 = lDimensions.FindByType(MeasurementTypes.OverallFramePitch)
                        If lDimension4 IsNot Nothing Then
                            lDimension4.Locked = True
                        End If
                        lDimension4 = lDimensions.FindByType(MeasurementTypes.WindowWidth)
                        If lDimension4 IsNot Nothing Then
                            lDimension4.Locked = True
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared tail for stiles: the face and location rules run first, and WindowWidth is then
    ''' hidden regardless of what shape filtering or those rules set.
    ''' </summary>
    Protected Sub StileDimensionFiltering(sourceSubUnit As AWindow)
        'Special Partial Logic filtering
        StileRailFaceDimensionFiltering(sourceSubUnit)
        StileRailLocationDimensionFiltering(sourceSubUnit)

        Dim lDimension As ParadigmPlus.Dimension = sourceSubUnit.Dimensions.FindByType(MeasurementTypes.WindowWidth)
        If lDimension IsNot Nothing Then
            lDimension.Visible = False
        End If
    End Sub

#End Region

End Class
