' Sets the availability of a window's dimensions (visibility, locks and the all-units-selected
' flag) and copies call sizes into frame sizes. StandardWindowDimensionFiltering runs one fixed
' sequence: call size filtering, frame resets and locks by product configuration and grow size,
' workflow hiding of call dimensions, shape dimensions by window type, sash split, cove corner
' panel sharing, hold dimensions, renaming, split dimension sync, workflow hooks, the unit frame
' ratio lock and then corner unit and component filtering. Later steps can override locks set by
' earlier ones, so the order matters. The protected SyncCallSizeToFrameSize builds workflow
' offsets and calls the private overload once for width and once for height or short side. The
' overload writes call value plus offset into the frame dimension and then runs the dimension
' change logic.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports ZALDETIA.Utilities


Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    'Code for the 3.540 New Dimensions starts here

    ''' <summary>
    ''' Sets (and resets) availability logic based on number units selected and whether or not grow size is on.
    ''' This is a virtual method so that each partner can use their own.
    ''' </summary>
    ''' <param name="SourceWindowset">The windowset of the window.</param>
    ''' <param name="SourceWindow">The window.</param>
    Public Overridable Sub StandardWindowDimensionFiltering(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal SourceWindow As WeltaRia.AWindow)
        'MAKE SURE SELECTING THE UNITS ANSWER VALUE OF 1 DOES NOT MAKE THE UNITS ANSWER HOLDER NUMBER HIGH! 
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> StandardWindowDimensionFiltering>  Began Standard Window Dimension Filtering for WID " & SourceWindow.WID)

        ' Each dimension is looked up by name. The code treats a name the window lacks as Nothing,
        ' which is why most uses below are guarded.
        Dim framewidth As WeltaRia.Dimension = Nothing
        Dim framehight As WeltaRia.Dimension = Nothing
        Dim callheight As WeltaRia.Dimension = Nothing
        Dim callwidth As WeltaRia.Dimension = Nothing
        Dim sashSplit As Dimension = Nothing
        Dim dHoldDimension As Dimension = Nothing
        Dim customSashSplit As Dimension = Nothing

        ' The workflow settings are read once here. They drive both the call dimension hiding in
        ' the non-grow-size branch and the workflow-specific filtering near the end.
        Dim wfSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)

        framewidth = SourceWindow.Dimensions("Frame Width")
        framehight = SourceWindow.Dimensions("Frame Height")
        callwidth = SourceWindow.Dimensions("Call Width")
        callheight = SourceWindow.Dimensions("Call Height")
        ' Frame width and height are required. Most of the steps below use them without a null
        ' check, so a missing one raises the standard error before any dimension is changed.
        If framewidth Is Nothing Or framehight Is Nothing Then
            Throw SharedLibrary.GenerateStandardPKError("The frame width or frame height dimension is missing for this window.")
        End If

        ' Call size filtering runs only when both call dimensions exist. Bow windowsets then get a
        ' second, bow-specific pass.
        If (Not callwidth Is Nothing) _
                    AndAlso (Not callheight Is Nothing) Then
            CallSizeFiltering(SourceWindowset, SourceWindow)

            If SourceWindowset.ProductConfiguration = WeltaRia.ProductConfigurations.Bow Then
                BowCallSizeFiltering(SourceWindowset, SourceWindow)
            End If
        End If

        ' This runs whether or not the call dimensions exist.
        SetCallSizeMeasurementKind(SourceWindow)

        '************************************************
        ' Reset the availability for each dimension.
        ' when the windowset is created
        ResetDimensionAvailability(framewidth, True)
        ' The frame dimensions are reset before the flags and locks below are set, so those
        ' assignments are not undone by the reset.
        ResetDimensionAvailability(framehight, True)


        ' PCMP-7684
        ' need to lock frame dim and call dim 
        ' units are mull count
        Select Case SourceWindow.ProductConfiguration
            ' A Multiple window flags its width dimensions and every other configuration flags its
            ' heights. For example, a Multiple window flags Frame Width and Call Width, while a
            ' single window flags Frame Height and Call Height.
            Case ProductConfigurations.Multiple
                framewidth.RequireAllUnitsInWindowSetSelected = True
                If Not callwidth Is Nothing Then
                    callwidth.RequireAllUnitsInWindowSetSelected = True
                End If
            Case Else
                framehight.RequireAllUnitsInWindowSetSelected = True
                If Not callheight Is Nothing Then
                    callheight.RequireAllUnitsInWindowSetSelected = True
                End If
        End Select


        ' Bowed products dimensions
        If SourceWindowset.ProductConfiguration = ProductConfigurations.Bow Then
            ' This tests the windowset's configuration, while the Select above tests the window's
            ' own configuration. A bow windowset whose window is not Multiple ends with both width
            ' and height flagged.
            framewidth.RequireAllUnitsInWindowSetSelected = True

            If Not callwidth Is Nothing Then
                callwidth.RequireAllUnitsInWindowSetSelected = True
            End If
        End If


        ' Under grow size a frame axis is locked only when its call dimension is visible and
        ' positive, so the frame follows the call size. For example, call width visible at 36
        ' locks Frame Width, while call height 0 leaves Frame Height as it was reset.
        If SourceWindowset.GrowSize = True Then
            ' need to lock call size if value is > 0
            If Not callwidth Is Nothing Then
                If callwidth.Visible AndAlso callwidth.Value > 0 Then ' PCMP-6847
                    framewidth.Locked = True
                End If
            End If
            If Not callheight Is Nothing Then
                If callheight.Visible AndAlso callheight.Value > 0 Then ' PCMP-6847
                    framehight.Locked = True
                End If
            End If
        Else
            ' Without grow size, a Multiple windowset with NumberHigh of 1 (or 0) locks Frame
            ' Height, and one with 2 or more locks Frame Width. Every other configuration locks
            ' Frame Height.
            If SourceWindowset.ProductConfiguration = ProductConfigurations.Multiple Then
                If SourceWindowset.NumberHigh < 2 Then
                    framehight.Locked = True
                Else
                    framewidth.Locked = True
                End If
            Else
                framehight.Locked = True ' PCMP-6930
            End If

            ' Hiding is the default. Only the three workflows listed keep the call dimensions as
            ' they are. Any other workflow, None included, locks and hides them, and only when
            ' grow size is off.
            Dim wfHideDims As Boolean = True
            Dim wfLockDims As Boolean = False

            Select Case wfSettings.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.NewCustomer, _
                    DimensionWorkflowSettingsTS.WorkflowTypes.ExpressSale, _
                    DimensionWorkflowSettingsTS.WorkflowTypes.InHome
                    wfHideDims = False
            End Select

            If wfHideDims Then

                If Not callwidth Is Nothing Then
                    callwidth.Locked = True
                    callwidth.Visible = False
                End If

                If Not callheight Is Nothing Then
                    callheight.Locked = True
                    callheight.Visible = False
                End If
            End If

            If wfLockDims Then
                If Not framewidth Is Nothing Then
                    framewidth.Locked = True
                End If

                If Not framehight Is Nothing Then
                    framehight.Locked = True
                End If
            End If

        End If


        '********************************************************************
        'Dimension Filtering by window type
        '********************************************************************
        If IsAssignedDimensionsValid(SourceWindow) Then
            ' Every standard dimension the window has is reset with False, except frame width and
            ' height. Those two were already reset with True above and keep the locks set since
            ' then.
            For Each strDimName As String In SharedLibrary.StandardWindowDimensionNames
                If strDimName <> "Frame Width" And strDimName <> "Frame Height" _
                    AndAlso SourceWindow.Dimensions.DimensionExists(strDimName) Then
                    ResetDimensionAvailability(SourceWindow.Dimensions(strDimName), False)
                End If
            Next

            'Bowed products should have the Opening Width and height dimension always locked
            Select Case SourceWindowset.ProductConfiguration
                ' This comes after the reset loop, so for Bow and Slider windowsets the opening
                ' width and height are reset with True and then locked, whatever the loop did to
                ' them.
                Case Is = ProductConfigurations.Bow, ProductConfigurations.Slider

                    Dim dOpeningWidth As WeltaRia.Dimension = SourceWindow.Dimensions("Opening Width")

                    If Not dOpeningWidth Is Nothing Then
                        ResetDimensionAvailability(dOpeningWidth, True)
                        dOpeningWidth.Locked = True
                    End If

                    Dim dOpeningHeight As WeltaRia.Dimension = SourceWindow.Dimensions("Opening Height")

                    If Not dOpeningHeight Is Nothing Then
                        ResetDimensionAvailability(dOpeningHeight, True)
                        dOpeningHeight.Locked = True
                    End If
            End Select

            ' Each window type passes only its shape-specific dimensions, along with the grow size
            ' flag. Item is used here without a null check, so the earlier validity test is what
            ' guarantees these names exist.
            Select Case SourceWindow.WindowType
                Case WindowTypes.TwoSidesThreeSidedBayBow, WindowTypes.TwoSidesWallBowRectangularBowRectangularBow
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                Case WindowTypes.TwoSidesHalfCircleTwoDoubleArchTransom
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Head Length"), True)
                Case WindowTypes.TwoSidesThreeSidedArchTransom
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Head Length"), True)
                Case WindowTypes.Half_Pentagon
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Head Length"), True)
                Case WindowTypes.HalfCircle
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.Pentagon
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.ThreeSidedArchTransom
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.RectAngle
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.Quarter
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.TriangleWithFlatHead
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.ThreeSidedRadiusCornersFlatHead
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.SquareWithRadiusCorners
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.OneEyebrow
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Minor Radius"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Major Radius"), True)
                Case WindowTypes.Pentagon2_MinorRadius
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Minor Radius"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Major Radius"), True)
                Case WindowTypes.ThreeSidedEyebrowCorners
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Minor Radius"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Major Radius"), True)
                Case WindowTypes.TwoEyebrowCornersFlatHead
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Minor Radius"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Major Radius"), True)
                Case WindowTypes.SemicircularArchAustralianDesign
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.SpecialPentagonAustralianDesign
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Short Side"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.SemicircularArchLowerEyebrowCornersFlatHead
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Minor Radius"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Major Radius"), True)
                Case WindowTypes.BlubInvert
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Radius"), True)
                Case WindowTypes.ArchWithShoulders 'PCMP-8815
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Head Length"), True)
                ' These Case branches are empty and do nothing. Visual Basic does not fall
                ' through, so these types never reach the Triangle branch below.
                Case WindowTypes.ViewAllSingleFrame
                Case WindowTypes.InnerViewPaneOfDoor
                Case WindowTypes.StorageUnit
                Case WindowTypes.Circle
                Case WindowTypes.Ellipse
                Case WindowTypes.IsoscelesSquareWithRotation
                Case WindowTypes.OctagonSquareWithRotation
                Case WindowTypes.RectangleWithArcs
                Case WindowTypes.TwoSidesHalfCircleHalfermalHead
                Case WindowTypes.HalfermalHead
                Case WindowTypes.HouseCircleHeadUp
                Case WindowTypes.HouseArchHeadUp
                Case WindowTypes.HouseCircleAndArchHeadup
                Case WindowTypes.CircleAndArchHeadLeft
                Case WindowTypes.ArcheAndCircleHeadRight
                Case WindowTypes.ArcheAndCircleBottom
                Case WindowTypes.CircleAndArchBottom
                Case WindowTypes.HouseArcheAndCircleHeadDown
                Case WindowTypes.HouseCircleHeadDown
                Case WindowTypes.Triangle ' PCMP-7316
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Left Head Length"), True)
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, SourceWindow.Dimensions.Item("Frame Right Head Length"), True)
            End Select
        Else
            ' When this is thrown, the frame and call dimension changes made above have already
            ' been applied to the window.
            Throw SharedLibrary.GenerateStandardPKError("This window is missing one or more required dimensions based on its shape.")
        End If

        'SASH SPLIT DIM FILTERING
        sashSplit = SourceWindow.Dimensions("Sash Split")
        ' Sash split filtering runs only when both the standard and the custom sash split exist.
        ' Otherwise neither one is touched.
        customSashSplit = SourceWindow.Dimensions("Custom Sash Split")
        If Not sashSplit Is Nothing _
        AndAlso Not customSashSplit Is Nothing Then

            ' The scope stays AllWindows unless the product is one of the four custom-sash-split
            ' product types, in which case it becomes CustomWindows.
            Dim scope As SashSplitApplicationScopes = SashSplitApplicationScopes.AllWindows

            Select Case SourceWindow.ProductType

                Case ProductTypes.CasementWithCustomSashSplit, _
                     ProductTypes.SlidingPatioDoorWithCustomSashSplit, _
                     ProductTypes.SingleHungWindowWithCustomSashSplit, _
                     ProductTypes.DoubleHungWindowWithCustomSashSplit
                    scope = SashSplitApplicationScopes.CustomWindows

            End Select


            ''Set Value and Visibility for the Custom Sash Split
            sashSplit.CommonLogicValue = CommonLogicValues.Normal
            ' Both sash split dimensions are set back to normal, hidden and unlocked first.
            ' Visibility is then rebuilt from DetermineSashSplitVisibility, so nothing carries
            ' over from an earlier pass.
            sashSplit.Visible = False
            sashSplit.CommonLocked = CommonLock.FullyUnlocked ' PCMP-3133
            sashSplit.Locked = False

            'Standard Sash Split Dimension
            customSashSplit.CommonLogicValue = CommonLogicValues.Normal
            customSashSplit.Visible = False
            customSashSplit.CommonLocked = CommonLock.FullyUnlocked ' PCMP-3133
            customSashSplit.Locked = False

            'Custom Sash Split Actually filters both visibilities
            SetGeneralVisibility(sashSplit, scope, DetermineSashSplitVisibility(SourceWindow))
            ' The custom dimension is shown only when the standard one is visible overall and
            ' holds a negative value. For example, a visible Sash Split of -1 shows Custom Sash
            ' Split, while 0 or any positive value keeps it hidden.
            If sashSplit.OverallVisibility _
            AndAlso sashSplit.Value < 0 Then 'using UseStandardAndCustomSashSplitDimensions sets this to the customSash
                'when it is < 0
                SetGeneralVisibility(customSashSplit, scope, True)
            End If
        End If

        ''Filter frames
        If Not SourceWindow Is Nothing _
        AndAlso SourceWindow.ProductType = ProductTypes.CoveCorner _
        AndAlso Not SourceWindowset Is Nothing Then
            ' Cove corner windows stacked in one column share panel widths. The window with the
            ' smallest StartY becomes the source, and the others copy from it.
            Dim dLeftPanelWidth As Dimension
            Dim dRightPanelWidth As Dimension
            Dim dFrameWidth As Dimension
            Dim dCurrentLeftPanelWidth As Dimension
            Dim dCurrentRightPanelWidth As Dimension
            Dim dCurrentFrameWidth As Dimension
            Dim lowestMostWindow As AWindow
            Dim coveCornerWindows As WindowList

            lowestMostWindow = SourceWindow
            coveCornerWindows = New WindowList
            coveCornerWindows.Add(SourceWindow)

            If Not SourceWindowset.ParentWindowGroup Is Nothing Then
                Dim winList As WindowList = SourceWindowset.ParentWindowGroup.GetAllWindows
                If Not winList Is Nothing AndAlso winList.Count > 1 Then
                    For Each win As AWindow In winList
                        ' A window joins the column only if it is a different cove corner window
                        ' with the same StartX, a windowset with the same grow size setting, and a
                        ' smaller StartY. For example, with the source at StartY 60 and matches at
                        ' 0 and 30, the window at 0 becomes lowestMostWindow. With no matches the
                        ' source itself stays lowestMostWindow.
                        If win IsNot SourceWindow AndAlso win.ProductType = ProductTypes.CoveCorner AndAlso win.StartX = SourceWindow.StartX AndAlso Not win.ParentWindowset Is Nothing AndAlso win.ParentWindowset.GrowSize = SourceWindowset.GrowSize AndAlso win.StartY < SourceWindow.StartY Then 'StartY
                            coveCornerWindows.Add(win)
                            If lowestMostWindow Is Nothing OrElse win.StartY < lowestMostWindow.StartY Then
                                lowestMostWindow = win
                            End If
                        End If
                    Next
                End If
            End If

            If Not lowestMostWindow Is Nothing Then
                dLeftPanelWidth = lowestMostWindow.Dimensions("Left Panel Width")
                dRightPanelWidth = lowestMostWindow.Dimensions("Right Panel Width")
                dFrameWidth = lowestMostWindow.Dimensions("Frame Width")

                ' Panel logic runs only when the source window has all three dimensions. The left
                ' panel is always shown and unlocked, and the right panel is shown.
                If Not dLeftPanelWidth Is Nothing AndAlso Not dRightPanelWidth Is Nothing AndAlso Not dFrameWidth Is Nothing Then
                    dLeftPanelWidth.Visible = True
                    dLeftPanelWidth.Locked = False
                    dRightPanelWidth.Visible = True

                    ' With grow size on, the frame width is locked and derived from the panels
                    ' when both are positive, for example left 20 and right 16 give frame 36. With
                    ' it off, the right panel is locked and derived from the frame instead.
                    Select Case SourceWindowset.GrowSize
                        Case True
                            dFrameWidth.Locked = True
                            If dLeftPanelWidth.Value > 0 AndAlso _
                            dRightPanelWidth.Value > 0 Then
                                dFrameWidth.SetValueAndAnsweredBy(dLeftPanelWidth.Value + dRightPanelWidth.Value, WeltaRia.AnsweredBy.System)
                            End If

                        Case False
                            dRightPanelWidth.Locked = True
                            If dFrameWidth.Value > 0 Then
                                ' An unanswered left panel defaults to half the frame, and the
                                ' right panel takes the remainder. For example, frame 40 with left
                                ' 0 gives left 20 and right 20, and left 15 gives right 25.
                                If dLeftPanelWidth.Value <= 0 Then
                                    dLeftPanelWidth.SetValueAndAnsweredBy(dFrameWidth.Value / 2, WeltaRia.AnsweredBy.System)
                                End If
                                dRightPanelWidth.SetValueAndAnsweredBy(dFrameWidth.Value - dLeftPanelWidth.Value, WeltaRia.AnsweredBy.System)
                            End If
                    End Select

                    ' Every other window in the column gets the source's panel widths through
                    ' TrackDimensionChange, but only where the values differ, and those dimensions
                    ' are locked. Frame width is copied only under grow size. When SourceWindow is
                    ' not the lowest window, it is one of these followers.
                    For Each win As AWindow In coveCornerWindows
                        If Not win Is lowestMostWindow Then
                            dCurrentLeftPanelWidth = win.Dimensions("Left Panel Width")
                            dCurrentRightPanelWidth = win.Dimensions("Right Panel Width")
                            dCurrentFrameWidth = win.Dimensions("Frame Width")

                            If Not dCurrentLeftPanelWidth Is Nothing AndAlso Not dCurrentRightPanelWidth Is Nothing Then
                                dCurrentLeftPanelWidth.Locked = True
                                If dCurrentLeftPanelWidth.Value <> dLeftPanelWidth.Value Then
                                    win.TrackDimensionChange(dCurrentLeftPanelWidth, dLeftPanelWidth.Value, WeltaRia.AnsweredBy.System)
                                End If

                                dCurrentRightPanelWidth.Locked = True
                                If dCurrentRightPanelWidth.Value <> dRightPanelWidth.Value Then
                                    win.TrackDimensionChange(dCurrentRightPanelWidth, dRightPanelWidth.Value, WeltaRia.AnsweredBy.System)
                                End If

                                dCurrentFrameWidth.Locked = True
                                If SourceWindowset.GrowSize AndAlso dCurrentFrameWidth.Value <> dFrameWidth.Value Then
                                    win.TrackDimensionChange(dCurrentFrameWidth, dFrameWidth.Value, WeltaRia.AnsweredBy.System)
                                End If
                            End If
                        End If

                    Next
                End If
            End If
        End If

        ' ''Hold Dimension Filtering for windows
        dHoldDimension = Nothing
        ' Hold width and height, when present, are always left visible and editable.
        dHoldDimension = SourceWindow.Dimensions("Hold Width")
        If Not dHoldDimension Is Nothing Then
            dHoldDimension.Visible = True
            dHoldDimension.Locked = False
        End If

        dHoldDimension = SourceWindow.Dimensions("Hold Height")
        If Not dHoldDimension Is Nothing Then
            dHoldDimension.Visible = True
            dHoldDimension.Locked = False
        End If

        'Sliding Patio Doors and garage doors should not show frame and mull dims
        'Rename the frame height and width to Sash height/Width if Sliding patio door / Replace Mull with Stacked
        Select Case SourceWindow.ProductType
            ' Any display name containing "Frame" has every occurrence replaced with "Sash". On a
            ' later run no "Frame" remains, so the rename happens only once.
            Case ProductTypes.SlidingPatioDoor, ProductTypes.GarageDoor ' Available before and within worksheet

                For Each framedimension As WeltaRia.Dimension In SourceWindow.Dimensions
                    If framedimension.DisplayName.Contains("Frame") Then
                        framedimension.DisplayName = framedimension.DisplayName.Replace("Frame", "Sash")
                    End If
                Next

        End Select

        ' Weather seal garage doors get their own filtering in addition to everything above.
        If SourceWindow.ProductType = ProductTypes.WeatherSealGarageDoor Then
            GarageDoorDimensionFiltering(SourceWindowset, SourceWindow)
        End If

        'This filtering is done only for triangle, Trapizoid and Hexagon
        If SharedLibrary.IsWindowADPSynced(SourceWindow, SharedLibrary.ADPSyncLevels.ADPSelected) Then
            ' Only windows synced at the ADPSelected level have their ADP filter its assigned
            ' dimensions, and for those the ADP is cast to AAdvacnedDrawingParametric.
            CType(SourceWindow.ADP, AAdvacnedDrawingParametric).FilterAssignedDimensions()
        End If

        If Not SourceWindow Is Nothing _
        AndAlso Not SourceWindowset Is Nothing Then
            ''Filtering IG Grid/Shape and Frame Width based on Sync Supported Split Dimension
            ''Pcmp-3576
            Dim dSplitDimension As Dimension
            Dim dFrameWidth As Dimension
            Dim dSplitCallWidth As Dimension

            ' Split Dimension is read from the windowset, not from the window. It acts only when
            ' it is visible and has a current answer.
            dSplitDimension = SourceWindowset.Dimensions("Split Dimension")
            dFrameWidth = SourceWindow.Dimensions("Frame Width")
            dSplitCallWidth = SourceWindow.Dimensions("Call Width")

            If Not dSplitDimension Is Nothing AndAlso dSplitDimension.Visible AndAlso Not dSplitDimension.CurrentAnswer Is Nothing Then
                ' A split answer whose backend name lacks "Custom" locks Frame Width and moves
                ' Call Width to its custom answer. A split answer containing "Custom" unlocks
                ' Frame Width.
                If Not dSplitDimension.CurrentAnswer.BackendName.Contains("Custom") AndAlso Not dFrameWidth Is Nothing Then 'Custom means Custom Sync Value
                    dFrameWidth.Locked = True
                    If Not dSplitCallWidth Is Nothing Then

                        ' Only the first visible Call Width answer whose backend name contains
                        ' "Custom" is used. The change is tracked before that answer is set, and
                        ' Call Width is locked even if no such answer is found.
                        For Each cMullionWidth As Answer In dSplitCallWidth.Answers
                            If cMullionWidth.Visible AndAlso cMullionWidth.BackendName.Contains("Custom") Then
                                SourceWindow.TrackDimensionChange(dSplitCallWidth, cMullionWidth, WeltaRia.AnsweredBy.System)
                                dSplitCallWidth.SetCurrentAnswerAndAnsweredBy(cMullionWidth, WeltaRia.AnsweredBy.System)
                                Exit For
                            End If
                        Next
                        dSplitCallWidth.Locked = True
                    End If
                Else
                    dFrameWidth.Locked = False

                End If
            End If
        End If

        'API 5.0 - SkyWall Unit availability of windows
        'PCMP-11107:
        Select Case SourceWindow.ProductConfiguration
            ' SkyWall unit windows get extra filtering from SkywallUnit after the general rules.
            Case ProductConfigurations.SkyWallUnit
                SkywallUnit.FilterWindowDimensions(SourceWindow, SourceWindowset)
        End Select

        ' VendorWF, InStore, InHome
        Select Case wfSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.NewCustomer
                VendorWF_StandardWindowDimensionFiltering(SourceWindowset, SourceWindow)
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InHome
                InHomeWF_StandardWindowDimensionFiltering(SourceWindowset, SourceWindow)
            Case DimensionWorkflowSettingsTS.WorkflowTypes.ExpressSale
                InStoreWF_StandardWindowDimensionFiltering(SourceWindowset, SourceWindow)
        End Select

        '/*
        'Pcmp-1399
        'To lock width and don't let it change value when user change the UnitFrameRatio.
        '*/
        Dim dUnitFrameRatio As Dimension = SourceWindowset.Dimensions("Unit Frame Ratio")
        ' When both this frame width and the windowset's Unit Frame Ratio are visible and the
        ' ratio is answered, Frame Width stays unlocked only for an answer FloatValue of -99. For
        ' example, a ratio answer of 1.5 locks it.
        Dim dFrameWidthTrap As Dimension = SourceWindow.Dimensions("Frame Width")

        If Not dFrameWidthTrap Is Nothing Then
            If Not dUnitFrameRatio Is Nothing AndAlso dUnitFrameRatio.Visible AndAlso Not dUnitFrameRatio.CurrentAnswer Is Nothing _
            AndAlso dFrameWidthTrap.Visible = True Then
                dFrameWidthTrap.Locked = Not (dUnitFrameRatio.CurrentAnswer.FloatValue = -99)
            End If
        End If

        ' Corner unit filtering and component unit filtering run last, so they see every lock and
        ' visibility set above.
        FilterCornerUnitWindowDimensions(SourceWindow)

        WindowDimensionFiltering(SourceWindow) 'Component Unit Filtering for the sliders/None sliders
    End Sub

    ''' <summary>
    ''' Offsets start at default settings. In any workflow other than None they are replaced by the
    ''' offsets from the last answered questions, and then adjusted by CallSizeToFrameSizeOffsets.
    ''' Width is synced only when the windowset is not a stacked configuration. Height or short side
    ''' is synced whenever Call Height exists.
    ''' </summary>
    Protected Overridable Sub SyncCallSizeToFrameSize(ByVal SourceWindow As AWindow)
        'SyncCallSizeToFrameSize handles sync amounts.

        ' Sync Call Size to Frame Size
        ' This is to copy the call size Value to Frame sized
        ' for grow size
        ' This is done when the Frame size dimension is not dependent on the call size

        'This section should factor in the depth of the door threshold.

        'Changes:
        'Added offset to Call width
        'Added functionality for Call Height -> Height sync

        Dim stackedConfig As Boolean = False

        'Get the stacked config flag
        If SourceWindow.ParentWindowset IsNot Nothing AndAlso Not IsNothing(SharedLibrary.GetPropertyBagItem(SourceWindow.ParentWindowset, "StackedConfiguration")) Then
            ' A missing StackedConfiguration property bag item leaves stackedConfig False. A
            ' present item is converted with CBool.
            stackedConfig = CBool(SharedLibrary.GetPropertyBagItem(SourceWindow.ParentWindowset, "StackedConfiguration"))
        End If

        Dim callheight As WeltaRia.Dimension
        Dim frameOffsets As New OffsetSettings
        Dim wfSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)

        Dim cm As MeasurementTypes


        Select Case wfSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.None
                'Do nothing
            Case Else
                'First call size gets the offsets from what was last answered. (workaround for circular over-writing of dims)
                frameOffsets = SharedLibrary.QnAHelpers.DoorVendorWF_GetQADimensionOffsets(SourceWindow)
        End Select

        'Then we find out what the call size, after it was synced (if necessary), should be framesize
        frameOffsets = CallSizeToFrameSizeOffsets(SourceWindow, frameOffsets)
        'Finally Sync the call size dimension to frame size.
        If stackedConfig Then
            'For stacked configs, there is no need to sync back into frame as frames are not exposed.
        Else
            SyncCallSizeToFrameSize(SourceWindow, MeasurementTypes.Width, frameOffsets, wfSettings)
        End If

        ' This runs between the width and height syncs, whether or not the configuration is
        ' stacked.
        SyncFrameSizeToExtraDimensionCallSize(SourceWindow)

        callheight = SourceWindow.Dimensions("Call Height")

        If Not callheight Is Nothing Then
            cm = MeasurementTypes.Height
            ' Call Height drives Frame Short Side instead of Frame Height when its measurement
            ' kind is Shortside. Any other kind keeps Height.
            Select Case callheight.CallSizeMeasurementKind
                Case MeasurementTypes.Shortside
                    cm = MeasurementTypes.Shortside
                Case Else
                    'Do nothing, the default value was set above.
            End Select
            SyncCallSizeToFrameSize(SourceWindow, cm, frameOffsets, wfSettings)
        End If

    End Sub


    ''' <summary>
    ''' Chooses the frame and call dimension pair and the offset from dimensionType. Short side
    ''' always uses an offset of 0. It then writes call size plus offset into the frame dimension
    ''' only when the result is positive and differs from the current frame value.
    ''' </summary>
    Private Sub SyncCallSizeToFrameSize(ByVal sourceWindow As AWindow, ByVal dimensionType As MeasurementTypes, ByVal frameOffsets As OffsetSettings, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim frameOffset As Single
        Dim currentframeValue As Single
        Dim frameDim As Dimension = Nothing
        Dim callSizeDim As Dimension = Nothing

        'Capture the Dimensions and set the call size offset.
        Select Case dimensionType
            Case MeasurementTypes.Width
                frameDim = sourceWindow.Dimensions("Frame Width")
                callSizeDim = sourceWindow.Dimensions("Call Width")
                frameOffset = frameOffsets.WidthOffset
            Case MeasurementTypes.Height
                frameDim = sourceWindow.Dimensions("Frame Height")
                callSizeDim = sourceWindow.Dimensions("Call Height")
                frameOffset = frameOffsets.HeightOffset
            Case MeasurementTypes.Shortside
                frameDim = sourceWindow.Dimensions("Frame Short Side")
                callSizeDim = sourceWindow.Dimensions("Call Height")
                frameOffset = 0
        End Select

        'Do not add the door threshold offset for B2M for now
        Select Case wfSettings.CurrentWorkFlow
            ' In ExpressSale, a custom entry for this measurement drops the offset to 0, so the
            ' frame takes the call value unchanged.
            Case DimensionWorkflowSettingsTS.WorkflowTypes.ExpressSale
                If InStoreWF_CustomEntry(sourceWindow.ParentWindowset, dimensionType) Then
                    frameOffset = 0
                End If
        End Select

        'Sync the Call Size with frame size.
        If Not callSizeDim Is Nothing Then
            ' A custom mull call size answer is not used directly. The frame is synced from the
            ' FloatValue of the matching standard call size answer instead.
            If SharedLibrary.QnAHelpers.CustomMullCallSizeAnswer(callSizeDim) Then
                'In Custom Mull Cases we need to sync the Frame Dimension with the standard Call Size Answer ,otherwise incorrect frame Sizes are reported.
                Dim MullionRoundedValue As Single = -1
                Dim MullionCallSizeAnswer As Answer = SharedLibrary.QnAHelpers.GetStandardCallSizeAnswerForCustomMullCallSizeAnswer(callSizeDim)
                If Not MullionCallSizeAnswer Is Nothing Then
                    MullionRoundedValue = MullionCallSizeAnswer.FloatValue
                End If

                ' For example, a standard answer of 36 with offset 0.5 gives a frame of 36.5. A
                ' frame already at 36.5 is left alone, so repeated calls do not rerun the change
                ' logic.
                If MullionRoundedValue > 0 AndAlso frameDim.Value <> MullionRoundedValue + frameOffset Then
                    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncCallSizeToFrameSize>  Frame " & dimensionType.ToString() & " Dimension """ & frameDim.BackendName & """ Syncronized with Call " & dimensionType.ToString() & " Dimension """ & callSizeDim.BackendName & """")
                    currentframeValue = MullionRoundedValue + frameOffset
                    If currentframeValue > 0 Then
                        frameDim.Value = currentframeValue
                        frameDim.AnsweredBy = WeltaRia.AnsweredBy.System
                        ' After the value is set and marked as system answered, the before, window
                        ' and after change logic run in that order, with frameDim passed as both
                        ' arguments, so dependent dimensions react to the new frame size.
                        BeforeWindowDimensionChangeLogic(frameDim, frameDim, sourceWindow)
                        sourceWindow.DimensionChangeLogic(frameDim, frameDim)
                        AfterWindowDimensionChangeLogic(frameDim, frameDim, sourceWindow)
                    End If
                End If
            Else
                'End Syncing stuff.   
                If (callSizeDim.Visible OrElse callSizeDim.CommonLogicValue = CommonLogicValues.Greyed) And _
                    (callSizeDim.Value + frameOffset > 0) AndAlso (frameDim.Value <> callSizeDim.Value + frameOffset) Then
                    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows -> SyncCallSizeToFrameSize>  Frame " & dimensionType.ToString() & " Dimension """ & frameDim.BackendName & """ Syncronized with Call " & dimensionType.ToString() & " Dimension """ & callSizeDim.BackendName & """")
                    currentframeValue = callSizeDim.Value + frameOffset
                    If currentframeValue > 0 Then
                        ' This mirrors the custom mull branch: set the value, mark it as system
                        ' answered, then run the three change logic steps in the same order.
                        frameDim.Value = currentframeValue
                        frameDim.AnsweredBy = WeltaRia.AnsweredBy.System
                        BeforeWindowDimensionChangeLogic(frameDim, frameDim, sourceWindow)
                        sourceWindow.DimensionChangeLogic(frameDim, frameDim)
                        AfterWindowDimensionChangeLogic(frameDim, frameDim, sourceWindow)
                    End If
                End If
            End If
        End If
    End Sub

    'END 3.540 New Dimension Code



End Class
