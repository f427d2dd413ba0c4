#If VBC_LICENSE_ABC_ENCOMPASS Then
Imports ZALDETIA.CommonLibrary
Imports System.Windows.Forms
Imports WeltaRia
Imports System.Math
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.Windowdata
Imports System.Collections.Generic
Imports System.Drawing
Imports ZALDETIA.RenderControl
Imports ZALDETIA.PK1.PK1_VSAPKLibrary
Imports ZALDETIA.PK1.PK1_AWindowParametric
Imports ZALDETIA.PK1.PK1_AWindowsetParametric
Imports ZALDETIA.PK1.PK1_AWindowGroupParametric
Imports ZALDETIA.PK1.PK1_AFixedMullParametric
Imports ZALDETIA.PK1.PK1_AAWIDPCustomSpacerDimensions
Imports ZALDETIA.PK1.PK1_AWindowCustomGridParametric
Imports ZALDETIA.PK1.PK1_PV2DExtensions
#Else
Imports ZALDETIA.CommonLibrary
Imports System.Windows.Forms
Imports WeltaRia
Imports System.Math
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.Windowdata
Imports System.Collections.Generic
Imports System.Drawing
Imports ZALDETIA.RenderControl
Imports ZALDETIA.PK3.PK3_VSAPKLibrary
Imports ZALDETIA.PK3.PK3_AWindowParametric
Imports ZALDETIA.PK3.PK3_AWindowsetParametric
Imports ZALDETIA.PK3.PK3_AWindowGroupParametric
Imports ZALDETIA.PK3.PK3_AFixedMullParametric
Imports ZALDETIA.PK3.PK3_AAWIDPCustomSpacerDimensions
Imports ZALDETIA.PK3.PK3_AWindowCustomGridParametric
Imports ZALDETIA.PK3.PK3_PV2DExtensions
#End If

Partial Public Class NonCS_DimensionLogic : Inherits VSAPKLibrary

#Region "Window Logic"

#Region "Dimension Change"
    Public Overridable Sub BeforeWindowDimensionChangeLogic(ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal window As WeltaRia.AWindow)
        'Log Status change report.
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowDimensionChangeLogic>", SharedLibrary.StatusReportingHelpers.GenerateDimensionChangeReport(NewDimension, OldDimension))

        FenmeroTrace.WriteLineIf(FenmeroTrace.DimensionChange.TraceInfo, "'{0}' changing: {1} -> {2}", New Object() {NewDimension.BackendName, OldDimension.Value, NewDimension.Value}, "BeforeWindowDimensionChangeLogic")

        Dim wfSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(window)

        'OK, before we mess with this dimension, check to see if it's a free numeric that was prompted and/or validate it
        If (NewDimension.QuestionType = QuestionTypes.FreeNumericQuestion) AndAlso Not ValidFreeNumericDimensionInput(NewDimension.Value) Then
            ' An invalid free numeric entry is put back to the old value before any later step
            ' reads NewDimension.Value. It is marked as a default answer rather than a user
            ' answer.
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.DefaultValue)
        End If

        If SharedLibrary.IsWindowADPSynced(window, SharedLibrary.ADPSyncLevels.Measurements) Then
            ' Stacking is only in progress when the window has a parent windowset, that windowset
            ' has a group, and the group reports StackingInProgress. While stacking, ADP
            ' measurement sync is skipped for this change.
            Dim isStacking As Boolean = If(window.ParentWindowset Is Nothing OrElse window.ParentWindowset.ParentWindowGroup Is Nothing OrElse Not window.ParentWindowset.ParentWindowGroup.StackingInProgress, False, True)
            If Not isStacking Then
                Dim sourceADP As AAdvacnedDrawingParametric = TryCast(window.ADP, AAdvacnedDrawingParametric)
                Dim dimErrorList As New DimensioningTemplateRecalculateErrorList
                Dim dimensionSyncList As New DimensionList
                ' Nothing is synced unless GetTCDModifiedWindowDimensions returns True. Every
                ' dimension it collects is synced first, so the drawing is recalculated at most
                ' once per change rather than once per dimension.
                If GetTCDModifiedWindowDimensions(window, NewDimension, OldDimension, dimensionSyncList, dimErrorList) Then
                    Dim seatHintRecalcRequired As Boolean = False
                    For Each adpSyncDim As Dimension In dimensionSyncList
                        If sourceADP.AttemptSyncFromAssignedOnDimensionChanged(adpSyncDim) Then
                            seatHintRecalcRequired = True
                        End If
                    Next
                    ' Recalculate only when at least one sync asked for it and the ADP reports it
                    ' is valid to recalculate.
                    If seatHintRecalcRequired AndAlso sourceADP.IsValidToRecalculate Then
                        sourceADP.Recalculate()
                    End If
                End If
            End If
        Else
            Dim adp As AAdvacnedDrawingParametric = GetADP(window)
            Select Case NewDimension.MeasurementKind
                Case MeasurementTypes.SlabWidth
                    'Update Total Slab width
                    If NewDimension.Value >= 0 Then
                        Dim totalSlabWidthD As Dimension = window.Dimensions.FindByType(MeasurementTypes.SlabTotalWidth)
                        If totalSlabWidthD IsNot Nothing Then
                            totalSlabWidthD.SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.DefaultValue)
                        End If
                    End If
                Case MeasurementTypes.FixedMullLocationType 'MeasurementTypes = 30
                    ' Fixed mull location changes apply only to child windows. Sub-unit types
                    ' other than the three listed ignore the change.
                    If window.ParentWindow IsNot Nothing Then
                        Select Case window.SubUnitType
                            Case SubUnitTypes.FixedIntegratedRail
                                IntRailLocationChangeLogic(window, NewDimension, OldDimension) 'fixed mull location type
                            Case SubUnitTypes.FixedIntegratedStile
                                IntStileLocationChangeLogic(window, NewDimension, OldDimension)
                            Case SubUnitTypes.FixedIntegratedContinuousRail
                                ContinuousIntRailLocationChangeLogic(window, NewDimension, OldDimension)	'HWK-470174
                        End Select

                    End If
                Case MeasurementTypes.FacingType 'MeasurementTypes = 12
                    ' Any answer other than "Left" or "Right", or no answer at all, leaves the
                    ' facing as the wildcard.
                    Dim facing As FacingTypes = FacingTypes.FacingWildCard
                    If NewDimension.CurrentAnswer IsNot Nothing Then
                        Select Case (NewDimension.CurrentAnswer.BackendName)
                            Case "Left"
                                facing = FacingTypes.FacingLeft
                            Case "Right"
                                facing = FacingTypes.FacingRight
                        End Select
                    End If
                    window.Facing = facing
                Case MeasurementTypes.TotalCallHeight, MeasurementTypes.FrameWidth
                    If NewDimension IsNot Nothing AndAlso OldDimension IsNot Nothing Then
                        'If the user is changing the value of the frame width/height dimension, make sure all of the call-size dimensions conform to it
                        'The exception to this is the "Call Height" for a single-slab unit with multipane slabs; in this scenario, the call height should indeed go down
                        If (NewDimension.Value < OldDimension.Value) OrElse (OldDimension.Value < 0 AndAlso NewDimension.Value > 0) Then
                            Select Case window.WindowType
                                Case WindowTypes.FixedIntegratedRail
                                    'Do nothing.
                                Case Else
                                    Dim callHeight As Dimension = window.Dimensions("Call Height")
                                    Dim Height As Single
                                    ' Mull shaping is only needed when the parent windowset has at
                                    ' least one mull.
                                    If (window.ParentWindowset IsNot Nothing) AndAlso (window.ParentWindowset.mulls IsNot Nothing) AndAlso (window.ParentWindowset.mulls.Count > 0) Then
                                        If Not window.ParentWindowset Is Nothing Then
                                            If Not NewDimension.Value = OldDimension.Value Then
                                                'Call_Size dimension handling for overall window change events
                                                SyncCallSizeToFrameSize(window)
                                                ' The windowset height is swapped to the new value
                                                ' only for the duration of the mull shaping call. It
                                                ' is then put back, so the windowset keeps its own
                                                ' height after this step.
                                                Height = window.ParentWindowset.Height

                                                window.ParentWindowset.Height = NewDimension.Value
                                                StandardGeometricMullShapingLogic(window.ParentWindowset)

                                                window.ParentWindowset.Height = Height
                                            End If
                                        End If
                                    End If
                            End Select
                        End If

                        ' Unlike the block above, this runs on any change of value, increases
                        ' included.
                        If NewDimension.Value <> OldDimension.Value Then
                            Select Case window.WindowType
                                Case WindowTypes.FixedIntegratedRail
                                    'Do nothing
                                Case Else
                                    'If the last window of the windowset changed then sync the dimension change up to the windowset
                                    If window.ParentWindowset IsNot Nothing AndAlso window Is window.ParentWindowset.Windows(window.ParentWindowset.Windows.Count - 1) Then
                                        SyncWindowToWindowsetDimensions(window.ParentWindowset)
                                    End If
                            End Select

                        End If
                    End If
                Case MeasurementTypes.SubUnitMeasurementType
                    'If the old answer was the "Custom" answer, then reset all of the custom mull locations to 0 if they have been locked (i.e. if there is an established value for them)
                    If SharedLibrary.QnAHelpers.CustomMullCallSizeAnswer(OldDimension) AndAlso Not SharedLibrary.QnAHelpers.CustomMullCallSizeAnswer(NewDimension) Then
                        'set mull locations to 0 if the new answer is not "Custom"
                        If window.ParentWindowset IsNot Nothing Then
                            For Each mull As Mull In window.ParentWindowset.mulls
                                If mull.MullOrientation = MullOrientations.Horizontal Then
                                    mull.Value = 0
                                End If
                            Next
                        End If
                    End If
            End Select
            ' Frame sizes follow slab sizes only outside the free-form workflow, and only for
            ' integrated slab sub-units.
            If wfSettings.CurrentWorkFlow <> DimensionWorkflowSettingsTS.WorkflowTypes.FreeFormWorkFlow _
                                    AndAlso window.SubUnitType = SubUnitTypes.IntegratedSlab Then
                Select Case NewDimension.MeasurementKind
                    Case MeasurementTypes.TotalCallHeight, MeasurementTypes.TotalCallWidth
                        DimensionWF_SyncFrameFromSlab(window, NewDimension.MeasurementKind)
                    Case Else
                        'do nothing
                End Select
            End If

            'Update components
            If Not IsNothing(adp) Then
                GenerateFromWindow(window)
                Dim TopWin As AWindow = window
                ' Walk up to the topmost window. The drawing is recalculated only when that window
                ' has a positive width and height, or when it is not a standard window.
                Do While Not TopWin.ParentWindow Is Nothing
                    TopWin = TopWin.ParentWindow
                Loop
                If ((TopWin.Width > 0) And (TopWin.Height > 0)) Or (TopWin.SubUnitType <> SubUnitTypes.StandardWindow) Then
                    adp.Recalculate()
                End If
            End If
        End If

        'We are done with the changes to the FF leaf windows
        'Lets move on to the fixed mulled configurations
        If window.ParentWindowset IsNot Nothing Then
            Select Case window.ParentWindowset.ProductConfiguration
                Case ProductConfigurations.Garden
                    ' Garden and SkyWall configurations recompute their windowset properties after
                    ' the leaf window logic above has run, so they see the final leaf values.
                    CalculateGardenWindowDimensions(window.ParentWindowset, window, NewDimension, OldDimension).ApplyPropertiesToWindowset(window.ParentWindowset)
                Case ProductConfigurations.SkyWall
                    CalculateSkyWallDimensions(window.ParentWindowset, window, NewDimension, OldDimension).ApplyPropertiesToWindowset(window.ParentWindowset)
            End Select

            'Check if we are using windowset call sizes, if so make sure the window call sizes aren't larger than the overall windowset call sizes
            If SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(window.ParentWindowset) Then
                Dim overallCallSize As Single = 0
                Select Case NewDimension.BackendName
                    Case "Frame Width"
                        overallCallSize = window.ParentWindowset.Dimensions.GetDimensionValue("Overall Call Width")
                        ' A frame width equal to the overall call width is also rejected. For
                        ' example, with an overall call width of 48, entering 48 reverts to the
                        ' old value. An overall value of -99 exempts the window from this check.
                        If NewDimension.Value >= overallCallSize Then
                            If overallCallSize <> -99 Then
                                'Reset the value of the window so it's not larger than the windowset call size
                                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.DefaultValue)
                            End If
                        End If
                    Case "Frame Height"
                        overallCallSize = window.ParentWindowset.Dimensions.GetDimensionValue("Overall Call Height")
                        ' Same rule as for width. A height equal to the overall call height is
                        ' rejected, and -99 exempts the check.
                        If NewDimension.Value >= overallCallSize Then
                            If overallCallSize <> -99 Then
                                'Reset the value of the window so it's not larger than the windowset call size
                                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.DefaultValue)
                            End If
                        End If
                End Select
            End If
        End If

    End Sub

    Public Overridable Sub AfterWindowDimensionChangeLogic(ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal window As WeltaRia.AWindow)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowDimensionChangeLogic>")


    End Sub
#End Region

#Region "GrowSize"

    Public Overridable Sub BeforeWindowSetGrowSizeChanged(ByVal windowset As WeltaRia.AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetGrowSizeChanged>")

        'If the growsize change is due to user interaction, track it
        Dim growSizeDim As WeltaRia.Dimension = windowset.Dimensions("Sizing Method")
        If Not growSizeDim Is Nothing Then
            Dim newGrowsizeAnswer As Answer = Nothing
            If windowset.GrowSize Then
                newGrowsizeAnswer = growSizeDim.Answers("Grow As Needed")
            Else
                newGrowsizeAnswer = growSizeDim.Answers("Keep Size")
            End If
            ' A change is recorded only when the mapped answer exists and differs from the current
            ' one. Repeated calls with the same grow size state record nothing.
            If Not newGrowsizeAnswer Is Nothing AndAlso Not newGrowsizeAnswer Is growSizeDim.CurrentAnswer Then
                windowset.TrackDimensionChange(growSizeDim, newGrowsizeAnswer, AnsweredBy.DefaultValue)
            End If
        End If

        Dim SynchronizationSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(windowset)
        If Not SharedLibrary.IsWindowsetADPSynced(windowset, SharedLibrary.ADPSyncLevels.Measurements) Then
            If SynchronizationSettings.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.FreeFormWorkFlow Then
                Dim ofw As Dimension = windowset.Dimensions("Overall Call Width")
                Dim ofh As Dimension = windowset.Dimensions("Overall Call Height")
                Dim ow As Dimension = windowset.Dimensions("Overall Frame Width")
                Dim oh As Dimension = windowset.Dimensions("Overall Frame Height")

                'Show Overall call width and call heights dimensions if growsize and hide it if not growsize
                If Not ofw Is Nothing Then
                    ' Grow size hides the overall call sizes and locks the overall frame sizes.
                    ' Keep size shows the call sizes and unlocks the frame sizes.
                    ofw.Visible = Not (windowset.GrowSize)
                End If
                If Not ofh Is Nothing Then
                    ofh.Visible = Not (windowset.GrowSize)
                End If
                If Not ow Is Nothing Then
                    ow.Locked = (windowset.GrowSize)
                End If
                If Not oh Is Nothing Then
                    oh.Locked = (windowset.GrowSize)
                End If

                'quick hack to let us use some new code for height for grow size
                Dim SupportedNewGrowSizeTypes As New List(Of MeasurementTypes)
                SupportedNewGrowSizeTypes.Add(MeasurementTypes.TotalCallWidth)
                SupportedNewGrowSizeTypes.Add(MeasurementTypes.TotalCallHeight)

                For Each measurement As MeasurementTypes In SupportedNewGrowSizeTypes
                    ' callmeasurement is declared outside the window loop. When a window's Frame
                    ' Short Side is missing or not positive, the value left by the previous window
                    ' is used for matching.
                    Dim callmeasurement As Single
                    If windowset.GrowSize Then
                        For Each window As AWindow In windowset.Windows
                            Dim callMeasDim As Dimension = Nothing
                            Dim CallSizeFrameDim As Dimension = Nothing
                            Select Case measurement
                                Case MeasurementTypes.TotalCallWidth
                                    callMeasDim = window.Dimensions("Call Width")
                                    CallSizeFrameDim = window.Dimensions("Frame Width")
                                    callmeasurement = window.Width
                                Case MeasurementTypes.TotalCallHeight
                                    callMeasDim = window.Dimensions("Call Height")
                                    ' For the rough opening short side, the short side frame
                                    ' dimension is locked and matched instead of the frame height,
                                    ' and its value is used instead of the window height.
                                    If Not callMeasDim Is Nothing AndAlso callMeasDim.CallSizeMeasurementKind = MeasurementTypes.RoughOpeningShortSide Then
                                        ' if using ROUGH OPENING SHORT SIDE where the call height == the short size Lock the FrameShortSide dimension, else lock the FrameHeight dimension
                                        CallSizeFrameDim = window.Dimensions("Frame Short Side")
                                        If Not CallSizeFrameDim Is Nothing Then
                                            If CallSizeFrameDim.Value > 0 Then
                                                callmeasurement = CallSizeFrameDim.Value
                                            End If
                                        End If
                                    Else
                                        CallSizeFrameDim = window.Dimensions("Frame Height")
                                        callmeasurement = window.Height
                                    End If
                                    CallSizeFrameDim.Locked = True
                            End Select

                            If Not callMeasDim Is Nothing Then
                                callMeasDim.Visible = True
                                If measurement <> MeasurementTypes.TotalCallHeight Then
                                    'Set the Custom callsize measurement in windows to the call size measurement in windowset
                                End If

                                'set the call height or call width to the answer matching the call measurement.
                                For Each window_answer As Answer In callMeasDim.Answers
                                    ' The first visible answer whose FloatValue exactly equals the
                                    ' measurement wins. If the measurement is 0 or less, or no
                                    ' answer matches, the current answer is left as it was.
                                    If callmeasurement > 0 AndAlso window_answer.FloatValue = callmeasurement AndAlso window_answer.Visible Then
                                        callMeasDim.SetCurrentAnswerAndAnsweredBy(window_answer, AnsweredBy.DefaultValue)
                                        Exit For
                                    End If
                                Next

                                Select Case measurement
                                    Case MeasurementTypes.TotalCallWidth
                                        If Not callMeasDim.CurrentAnswer Is Nothing Then
                                            ' Frame width stays editable only while the call width
                                            ' answer is "Custom".
                                            CallSizeFrameDim.Locked = Not callMeasDim.CurrentAnswer.BackendName.Equals("Custom")
                                        Else
                                            'default to locked so we don't encounter weirdness.
                                            CallSizeFrameDim.Locked = True
                                        End If
                                        CallSizeFrameDim.CommonLocked = CommonLock.Multiple
                                    Case MeasurementTypes.TotalCallHeight
                                End Select
                            Else
                                Select Case measurement
                                    Case MeasurementTypes.TotalCallWidth
                                        ' A window without a Call Width dimension keeps its frame
                                        ' width unlocked.
                                        CallSizeFrameDim.Locked = False
                                        CallSizeFrameDim.CommonLocked = CommonLock.Multiple
                                    Case MeasurementTypes.TotalCallHeight
                                End Select
                            End If
                        Next
                    ElseIf windowset.ParentWindowGroup Is Nothing OrElse Not windowset.ParentWindowGroup.StackingInProgress Then
                        'resets all call sizes measurements to custom (TFS3221815), exception: grouped windowsets
                        'Set the Custom callsize measurement in windows to the call size measurement in windowset
                        For Each window As AWindow In windowset.Windows
                            Dim callMeasDim As Dimension = window.Dimensions("Call Width")
                            Dim CallSizeFrameDim As Dimension = window.Dimensions("Frame Width")
                            'set call width to custom answer
                            If Not callMeasDim Is Nothing Then
                                Dim windowAnswer As Answer = callMeasDim.Answers("Custom")
                                If Not windowAnswer Is Nothing Then
                                    callMeasDim.SetCurrentAnswerAndAnsweredBy(windowAnswer, AnsweredBy.DefaultValue)
                                    callMeasDim.Visible = False
                                End If
                            End If
                            'unlock any locked height or width window dimensions
                            CallSizeFrameDim.Locked = False
                        Next
                    End If
                Next
            End If
        End If

    End Sub

    Public Overridable Sub AfterWindowSetGrowSizeChanged(ByVal windowset As WeltaRia.AWindowset)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowSetGrowSizeChanged>")

    End Sub

    'Return the value for the Window TipToTip Measurement Type ordering
    Public Overridable Function GetSizingDimensionOrderWindowSet(ByVal windowset As WeltaRia.AWindowset) As Integer
        ' With False passed, this always returns Int32.MaxValue.
        Return GetSizingDimensionOrderShared(windowset.Dimensions, False)
    End Function

    ''' <summary>
    ''' Int32.MaxValue means no specific order. The caller passes only the dimension list and a
    ''' flag.
    ''' </summary>
    Private Function GetSizingDimensionOrderShared(ByVal Dimensions As DimensionList, ByVal TipToTipMeasurementsAvailable As Boolean) As Integer
        'Default to highest possible number
        Dim PossibleNextOrder As Integer = Int32.MaxValue

        If TipToTipMeasurementsAvailable Then
            'If the TipToTip Measurements are the only available for the window set
            PossibleNextOrder = Dimensions("TipToTip Measurement Type").Order
            ' Incrementing is skipped at Int32.MaxValue, so the order never overflows.
            If PossibleNextOrder <> Int32.MaxValue Then
                PossibleNextOrder += 1
            End If
        End If
        Return PossibleNextOrder
    End Function

#End Region

#Region "WindowGroup"
    Public Overridable Sub BeforeWindowGroupDimensionChangeLogic(ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal SourceWindowGroup As WeltaRia.AWindowGroup)
        'OK, before we mess with this dimension, check to see if it's a free numeric that was prompted and/or validate it
        If (NewDimension.QuestionType = QuestionTypes.FreeNumericQuestion) AndAlso Not ValidFreeNumericDimensionInput(NewDimension.Value) Then
            ' An invalid free numeric entry is reverted before the group sync reads it.
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.DefaultValue)
        End If

        'Sync dimension change throughout the windowgroup but don't recalc each time
        If SharedLibrary.IsWindowGroupADPSynced(SourceWindowGroup, SharedLibrary.ADPSyncLevels.Measurements) Then
            Dim sourceADP As AAdvacnedDrawingParametric = TryCast(SourceWindowGroup.ADP, AAdvacnedDrawingParametric)
            Dim dimErrorList As New DimensioningTemplateRecalculateErrorList
            Dim dimensionSyncList As New DimensionList
            ' As with windows, all collected dimensions are synced first, then the group drawing
            ' is recalculated at most once.
            If GetTCDModifiedWindowGroupDimensions(SourceWindowGroup, NewDimension, OldDimension, dimensionSyncList, dimErrorList) Then

                Dim seatHintRecalcRequired As Boolean = False
                For Each adpSyncDim As Dimension In dimensionSyncList
                    If sourceADP.AttemptSyncFromAssignedOnDimensionChanged(adpSyncDim) Then
                        seatHintRecalcRequired = True
                    End If
                Next
                If seatHintRecalcRequired AndAlso sourceADP.IsValidToRecalculate Then
                    sourceADP.Recalculate()
                End If

            End If

        End If

        ' Filtering runs whether or not the group is synced. The order is the group first, then
        ' each windowset, then each of its windows.
        StandardWindowGroupDimensionFiltering(SourceWindowGroup)
        For Each windowSet As AWindowset In SourceWindowGroup.WindowSets
            StandardWindowsetDimensionFiltering(windowSet)
            For Each window As AWindow In windowSet.Windows
                StandardWindowDimensionFiltering(windowSet, window)
            Next
        Next

    End Sub

    Public Overridable Sub AfterWindowGroupDimensionChangeLogic(ByVal NewDimension As WeltaRia.Dimension, ByVal OldDimension As WeltaRia.Dimension, ByVal SourceWindowGroup As WeltaRia.AWindowGroup)
        'This is executed after the dimension value has already been set.

        StandardWindowGroupDimensionFiltering(SourceWindowGroup)

        'This block happens during normal operation only.
        If SharedLibrary.IsWindowGroupADPSynced(SourceWindowGroup, SharedLibrary.ADPSyncLevels.Measurements) Then

            'Check to see if it's manage sizing and if we are stacking or grouping
            If (SharedLibrary.GetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked") IsNot Nothing AndAlso CType(SharedLibrary.GetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked"), Boolean)) Then
                'Force a recalculation of the window group to do the final stacking logic
                If CType(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).ADPManagerType = ADPManagerTypes.ADPGroupManager Then
                    ' ManageSizing must be set before Recalculate so that the recalculation
                    ' performs the final stacking.
                    CType(SourceWindowGroup.ADP, AADPGroupManager).ManageSizing = True
                    CType(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).Recalculate()
                End If
                ' The flag is cleared even when the ADP is not a group manager, so the forced
                ' recalculation happens at most once per stacking.
                SharedLibrary.SetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked", False)
            End If


            'Lets also update the TCD values
            'This functionality may be moved into the SetRequiredTemplateDimensions but that is not called from Recalc,
            'This should be the central place for  TCD updates for both triggers
            Dim dimchangeErrorList As New DimensioningTemplateRecalculateErrorList
            ' TCD values are refreshed only on the synced path, after any stacking recalculation
            ' above.
            UpdateTCDConfigurationDimensions(SourceWindowGroup, dimchangeErrorList)
        End If

        'If the windowgroup has the new clothdoor configuration, then all the windowgroups in it should be synced
        SyncADPConfiguration(SourceWindowGroup)
    End Sub

    Public Overridable Sub BeforeWindowGroupGrowSizeChanged(ByVal SourceWindowGroup As WeltaRia.AWindowGroup)
        'If the growsize change is due to user interaction, track it
        Dim growSizeDim As WeltaRia.Dimension = SourceWindowGroup.Dimensions("Sizing Method")
        If Not growSizeDim Is Nothing Then
            Dim newGrowsizeAnswer As Answer = Nothing
            If SourceWindowGroup.GrowSize Then
                newGrowsizeAnswer = growSizeDim.Answers("Grow As Needed")
            Else
                newGrowsizeAnswer = growSizeDim.Answers("Keep Size")
            End If
            ' Only a changed answer is tracked, matching the windowset grow size handling.
            If Not newGrowsizeAnswer Is Nothing AndAlso Not newGrowsizeAnswer Is growSizeDim.CurrentAnswer Then
                SourceWindowGroup.TrackDimensionChange(growSizeDim, newGrowsizeAnswer, AnsweredBy.DefaultValue)
            End If
        End If

    End Sub

    Public Overridable Sub AfterWindowGroupGrowSizeChanged(ByVal SourceWindowGroup As WeltaRia.AWindowGroup)
        'This new interface has been established for NCS apps that may wish to override and react to the grow size change by adding dimensions, etc. 

        'Nothing in this function anymore, ADP is rebuilt through the WindowgroupActions CsADPRebuildAction call.

    End Sub

    'Return the value for the WindowGroup TipToTip Measurement Type ordering
    Public Overridable Function GetSizingDimensionOrderWindowGroup(ByVal WindowGroup As WeltaRia.AWindowGroup) As Integer
        ' With False passed, this always returns Int32.MaxValue.
        Return GetSizingDimensionOrderShared(WindowGroup.Dimensions, False)
    End Function


    Public Overridable Sub AfterCalculateStartYs(ByVal SourceWindowGroup As WeltaRia.AWindowGroup)
        Dim GroupManagerADP As AADPGroupManager = TryCast(SourceWindowGroup.ADP, AADPGroupManager)

        'HWK 92275
        'With one width of glass, for grown/mulled units, stacked mulls are flush to the left instead of centered underneath joined window above.  As a result, the large width of rail nonsense gets trigger on the joined window (because there is a joined mull that is wider then the joined window).  So we are going to center the joined mulls underneath the joined window above.
        If GroupManagerADP IsNot Nothing AndAlso GroupManagerADP.ManageSizing = False AndAlso SourceWindowGroup.MullingWorkflow = MullingWorkflows.BasicMulledWorkflow Then
            ' Each vertical mull is set to the overlap of the horizontal span of its top windows
            ' and the span of its bottom windows. For example, top windows spanning 0 to 60 and
            ' bottom windows spanning 10 to 50 give StartX 10 and Width 40.
            For Each Mull As Mull In SourceWindowGroup.mulls
                If Mull.MullOrientation() = MullOrientations.Vertical Then
                    Dim TopYMax As Single = System.Single.MaxValue
                    Dim TopYMin As Single = System.Single.MinValue
                    Dim BottomYMax As Single = System.Single.MaxValue
                    Dim BottomYMin As Single = System.Single.MinValue

                    'Determine the Top and the Bottom of the Mull
                    For Each Window As AWindow In Mull.TopWindows
                        ' TopYMax ends as the smallest StartX and TopYMin as the largest EndX of
                        ' the top windows. The bottom loop does the same for BottomYMax and
                        ' BottomYMin.
                        If Window.StartX < TopYMax Then
                            TopYMax = Window.StartX
                        End If
                        If Window.EndX > TopYMin Then
                            TopYMin = Window.EndX
                        End If
                    Next  'Window
                    For Each Window As AWindow In Mull.BottomWindows
                        If Window.StartX < BottomYMax Then
                            BottomYMax = Window.StartX
                        End If
                        If Window.EndX > BottomYMin Then
                            BottomYMin = Window.EndX
                        End If
                    Next  'Window

                    'Center the Mulls under the Windows
                    'Make sure all the windows are there first
                    If (Not TopYMin = System.Single.MinValue And Not TopYMax = System.Single.MaxValue) AndAlso (Not BottomYMin = System.Single.MinValue And Not BottomYMax = System.Single.MaxValue) Then
                        If TopYMax < BottomYMax Then
                            TopYMax = BottomYMax
                        End If

                        If TopYMin > BottomYMin Then
                            TopYMin = BottomYMin
                        End If

                        'Set the Mull's location and size
                        Mull.StartX = TopYMax
                        ' If the two spans do not overlap, the width is clamped to 0 instead of
                        ' going negative.
                        Mull.Width = Max(0, TopYMin - TopYMax)

                    End If ' TopYMin = System.Single.MinValue And Not TopYMax = System.Single.MaxValue And Not BottomYMin = System.Single.MinValue And Not BottomYMax = System.Single.MaxValue
                End If
            Next  'Mull
        End If

        'TFS- 283087 Fix (Risk Level: Low) - This code updates the window when default size is remove from a group
        'Since we clear the custom property in RecalculateFromTemplate,  we need to set the Manage Sizing Dimension back since are no longer stacking the group
        If GroupManagerADP IsNot Nothing AndAlso Not SourceWindowGroup.StackingInProgress Then
            'Check to see if it's manage sizing and if we are stacking or grouping
            If (SharedLibrary.GetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked") IsNot Nothing AndAlso CType(SharedLibrary.GetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked"), Boolean)) Then
                Dim dimManageSizing As Dimension = SourceWindowGroup.Dimensions("Manage Sizing")
                If dimManageSizing IsNot Nothing Then
                    dimManageSizing.SetCurrentAnswerAndAnsweredBy(dimManageSizing.Answers("Yes"), AnsweredBy.DefaultValue)
                End If
            End If
            ' The flag is cleared whenever a group manager exists and no stacking is in progress,
            ' whether or not it was set.
            SharedLibrary.SetCustomProperty(SourceWindowGroup, "ManagedSizingGroupStacked", False)
        End If

        'Sync up the WindowGroup ADP configurations here
        SyncADPConfiguration(SourceWindowGroup)

    End Sub
#End Region


#End Region


End Class
