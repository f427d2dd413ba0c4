' Runs the dimension hooks a windowset fires around filling its windows and around a dimension
' change, and keeps a per-instance cache of drawing offset lists. BeforeWindowSetFillWindows takes
' one of two paths. When the windowset's ADP is synced at geometry level outside the sun room
' configurator, it only refreshes mull assignment, configuration filtering and sash splits.
' Otherwise it runs the full sequence of filtering, workflow fill, geometric, parametric and
' tip-to-tip logic. AfterWindowSetFillWindows validates and filters dimensions and questions, adds
' missing grille answers and resyncs or recalculates ADPs. State carried between calls lives in
' the windowset property bag under keys built from the windowset ID.
Imports System.Xml.Serialization
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary
#Region "Cache Definition"
    '// Use this cache to temporarily store DrawingOffsetLists so they persist when windowgroups change
    '// leaving and reentering through DirectEntry. The IDPKShape.UIProperties does not persist 
    '// between these events for reasons unknown to me.

    Private m_OffsetCache As ZALDETIACacheGeneric(Of String, DrawingOffsetList) = New ZALDETIACacheGeneric(Of String, DrawingOffsetList)()

    ''' <summary>The window's named drawing offset (SharedLibrary.DrawingHelpers), its list kept in this class's cache.</summary>
    Protected Function GetDrawingOffset(ByVal window As AWindow, ByVal OffsetBackendName As String, ByVal DefaultValue As Single, ByRef lOffsets As DrawingOffsetList) As Single
        ' Delegates to the shared helper, passing this class's cache so the offset list is looked
        ' up there rather than only on the window; lOffsets is ByRef, so the caller's variable can
        ' receive the list the helper works with.
        Return SharedLibrary.DrawingHelpers.GetDrawingOffset(window, OffsetBackendName, DefaultValue, lOffsets, m_OffsetCache)
    End Function

    Protected Function GetWindowDrawingOffsets(ByVal window As AWindow) As DrawingOffsetList
        ' Returns the window's whole offset list, read through the same cache that
        ' GetDrawingOffset uses.
        Return SharedLibrary.DrawingHelpers.GetWindowDrawingOffsets(window, m_OffsetCache)
    End Function
#End Region

    ''' <summary>
    ''' The offset of a slab location: the window's drawing offset named as the location (for example
    ''' "SlabLeftStile"), 0 where the window has none.
    ''' </summary>
    Public Overridable Function GetSlabOffsetValue(ByVal window As AWindow, ByVal ProductType As ProductTypes, ByVal OffsetLocation As OffsetLocations, ByRef lOffsetList As DrawingOffsetList) As Single
        ' The enum member's name is used as the offset backend name, so a new OffsetLocations
        ' member looks up the offset of the same name with no other change; 0 is the fallback.
        Return GetDrawingOffset(window, OffsetLocation.ToString(), 0, lOffsetList)
    End Function

    ''' <summary>The frame's special slab offset (drawing offset "SpecialSlabOffset"), else the default.</summary>
    Public Overridable Function GetSpecialSlabOffsetValue(ByVal window As AWindow, ByVal DefaultValue As Single) As Single
        ' A local Nothing list satisfies the ByRef parameter; whatever list comes back through it
        ' is discarded and only the value is returned.
        Dim lOffsetList As DrawingOffsetList = Nothing
        Return GetDrawingOffset(window, "SpecialSlabOffset", DefaultValue, lOffsetList)
    End Function

    ''' <summary>Syncs the ADPs of the window group's windowsets, windows, mulls and sub-units with their units.</summary>
    Protected Sub SyncADPConfiguration(ByVal SourceWindowGroup As AWindowGroup)
        ' All the syncing is done by SyncAllADPs; AfterWindowSetFillWindows calls this for the
        ' parent group when stacking is not in progress.
        SyncAllADPs(SourceWindowGroup)
    End Sub

    ''' <summary>
    ''' Reruns the window group's dimensioning templates (its tip-to-tip and ADP dimensions) without a value change;
    ''' 097's question filtering asks for it by name.
    ''' </summary>
    Public Function UpdateTCDConfigurationDimensions(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        ' An empty DimensionList means no dimension is reported as changed, so the templates
        ' recompute from current values; the Boolean result is returned unchanged and errors
        ' collect in SourceRecalculateErrors.
        Return GetStandaloneTCDModifiedWindowGroupDimensions(SourceWindowGroup, New DimensionList, SourceRecalculateErrors)
    End Function

    ''' <summary>An eyebrow's arc is symmetric, so it takes only the ratios that read the same from either side.</summary>
    Private Function IsRatioSupportedByShape(ByVal SourceRatio As Ratio) As Boolean
        ' Compares the ratio with its reversed sequence: 1-2-1 reversed is 1-2-1 and passes, while
        ' 1-2 reversed is 2-1 and fails. An empty ratio equals its reverse and passes.
        Return SourceRatio.SequenceEqual(Enumerable.Reverse(SourceRatio))
    End Function

#Region "Before/After Window Transaction Log"

    ''' <summary>
    ''' Only the presence of the key BeforeWindowSetFillWindowsSkip_ plus the windowset ID is
    ''' checked; its stored value, even False, does not matter.
    ''' </summary>
    Public Overridable Function BeforeWindowSetFillWindowsSkip(ByVal windowset As AWindowset) As Boolean
        '//Certain functions should not happen on some Windowset fill events
        '//Skip functions based on property values set on the windowset
        If windowset.PropertyBag.ContainsKey("BeforeWindowSetFillWindowsSkip_" & windowset.ID.ToString) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Gives each window a Frame Width equal to its fraction of the windowset width minus vertical
    ''' mull widths, the fractions read from the Split Dimension answer's backend name. Example:
    ''' width 100 with one vertical mull of 4 leaves 96; an answer "1/3 - 2/3" gives 32 and 64.
    ''' Nothing changes without a vertical mull, with a hidden, unanswered or Custom answer, or when
    ''' the piece count differs from the window count.
    ''' </summary>
    Public Overridable Sub CalculateWindowsFromSplitDimension(ByVal sourceWindowset As AWindowset)
        '//Check Width is greater than zero
        '//Check there are mulls
        '//If the Split Dimension has a CurrentAnswer (other than custom) and the split dimension answer has as many values as there are windows
        '//   Calculate the width based on the value

        If sourceWindowset Is Nothing Then Exit Sub
        ' Starts from the full width and subtracts only vertical mulls, since horizontal mulls
        ' don't split the width.
        Dim mullCombinedWidth As Single = sourceWindowset.Width
        Dim foundVerticalMull As Boolean = False
        For Each currentMull As Mull In sourceWindowset.mulls
            If currentMull.MullOrientation = MullOrientations.Vertical Then
                foundVerticalMull = True
                mullCombinedWidth -= currentMull.Width
            End If
        Next
        If mullCombinedWidth > 0 Then
            If foundVerticalMull Then
                Dim splitDim = sourceWindowset.Dimensions("Split Dimension")
                If splitDim IsNot Nothing Then
                    If splitDim.Visible AndAlso splitDim.CurrentAnswer IsNot Nothing AndAlso (Not splitDim.CurrentAnswer.BackendName.Contains("Custom")) Then
                        ' Spaces are stripped before splitting on hyphens, so "1/2 - 1/2" and
                        ' "1/2-1/2" both yield the pieces "1/2" and "1/2".
                        Dim dimensionPieces() As String = Split(splitDim.CurrentAnswer.BackendName.Replace(" ", ""), "-")
                        If dimensionPieces.Length = sourceWindowset.Windows.Count Then
                            Dim windowCount As Integer = 0
                            For Each win As AWindow In sourceWindowset.Windows
                                ' Pieces are matched to windows by position; a piece converting to
                                ' 0 or less leaves that window untouched but still advances the
                                ' index, keeping later pieces aligned.
                                Dim windowWidthPercent As Single = GeneralMath.ConvertFractionToDecimal(dimensionPieces(windowCount))
                                If windowWidthPercent > 0 Then
                                    If sourceWindowset.Width > 0 Then
                                        ' The width is taken from mullCombinedWidth, so mull
                                        ' widths are excluded from every window's share.
                                        win.TrackDimensionChange(win.Dimensions("Frame Width"), mullCombinedWidth * windowWidthPercent, AnsweredBy.System)
                                    End If
                                End If
                                windowCount += 1
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Overridable Sub BeforeWindowSetFillWindows(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetFillWindows>")
        Dim look As PkLook = DirectCast(windowset.Look, PkLook)
        ' The look is regenerated before the skip test, so a windowset flagged to skip still
        ' refills its look.
        If look IsNot Nothing AndAlso look.LookAction = LookStatusFlag.ReGenRequired Then
            look.FillLookFromWindowset(windowset)
        End If
        If BeforeWindowSetFillWindowsSkip(windowset) Then Exit Sub
        ' Angled mull widths are recalculated before any windowset or window dimension setting
        ' runs.
        For Each mullie As Mull In windowset.mulls
            CalculateWidthForAngledMull(mullie)
        Next
        '// handle logic for entry of dimensions in monumental pk
        WindowsetDimensionSetting(windowset)
        '// handle logic for entry of dimensions in monumental pk
        For Each win As AWindow In windowset.Windows
            WindowDimensionSetting(win)
        Next

        ' Call size is synced to overall frame size before the split dimension sets per-window
        ' frame widths, on both the short and full paths.
        SyncCallSizeToOverallFrameSize(windowset)
        '' Turns out some windowset splitting will affect frame sizes and these operations probably shouldn't be done by user anyway
        CalculateWindowsFromSplitDimension(windowset)

        ' The facing stored on the previous fill is compared with the current one; a custom-mulled
        ' windowset whose facing changed makes its group recompute start Ys. On the first fill
        ' nothing is stored yet, so nothing is forced.
        Dim currentWSFacingPropertyObj As Object = GetPropertyBagItem(windowset, "WSFacing" & windowset.ID.ToString)
        If currentWSFacingPropertyObj IsNot Nothing Then
            Dim currentWSFacingProperty As FacingTypes = CInt(currentWSFacingPropertyObj)
            If currentWSFacingProperty <> windowset.Facing Then
                If windowset.CustomMulling Then
                    If windowset.ParentWindowGroup IsNot Nothing Then
                        windowset.ParentWindowGroup.ForceCalculateStartYs = True
                    End If
                End If
            End If
        End If
        ' Stored after the comparison so the next fill compares against this fill's facing.
        SetPropertyBagItem(windowset, "WSFacing" & windowset.ID.ToString, windowset.Facing)

        ' The sun room configurator always takes the full path below, even for an ADP-synced
        ' windowset.
        If IsWindowsetADPSynced(windowset, ADPSyncLevels.Geometry) AndAlso Not LibraryObject.InSunRoomConfigurator Then
            UpdateWindowAssignedMulls(windowset)
            If windowset.ParentWindowGroup IsNot Nothing Then StandardConfigurationDimensionFiltering(windowset.ParentWindowGroup)
            For Each awindow As AWindow In windowset.Windows
                SashSplitDimensionLogic(windowset, awindow)
            Next
        Else
            ' Reset to False on each full fill, then set True only for a non-custom-mulled
            ' windowset whose group holds more than one windowset; the per-window sync loop
            ' further down reads it.
            SetPropertyBagItem(windowset, "StackedConfiguration", False)
            If Not windowset.CustomMulling AndAlso Not IsNothing(windowset.ParentWindowGroup) AndAlso (windowset.ParentWindowGroup.WindowSets.Count > 1) Then
                '//Remember if we are in a stacked configuration
                SetPropertyBagItem(windowset, "StackedConfiguration", True)
            End If

            If windowset.ParentWindowGroup IsNot Nothing Then
                StandardWindowGroupDimensionFiltering(windowset.ParentWindowGroup)
                ' Sub-units of the parent group are filtered here, before the windows; this
                ' windowset's own sub-units are filtered after the workflow fill.
                For Each awindowSubunit As AWindow In windowset.ParentWindowGroup.SubUnits
                    FilterAllSubUnits(windowset.ParentWindowGroup, awindowSubunit)
                Next
            End If

            '// store the currently assigned mulls on the window
            UpdateWindowAssignedMulls(windowset)

            For Each w As AWindow In windowset.Windows
                StandardWindowDimensionFiltering(windowset, w)
                ' With GrowSize on, each window's call size follows its frame size before its
                ' sub-units are filtered.
                If windowset.GrowSize Then
                    SyncCallSizeToFrameSize(w)
                End If
                FilterAllSubUnits(windowset, w)
            Next

            ' At most one workflow fill runs; a workflow other than these three runs none.
            Dim workflowSettings = DimensionWorkflowSettingsTS.GetSettings(windowset)
            Select Case workflowSettings.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor
                    '' Enforces geometry on call sizes etc...
                    VendorWF_FillWindows(windowset, workflowSettings)
                Case DimensionWorkflowSettingsTS.WorkflowTypes.InHome
                    InHomeWF_FillWindows(windowset, workflowSettings)
                Case DimensionWorkflowSettingsTS.WorkflowTypes.InStore
                    InStoreWF_FillWindows(windowset, workflowSettings)
            End Select

            For Each w As AWindow In windowset.SubUnits
                FilterAllSubUnits(windowset, w)
            Next
            ' Mull shaping and the window-to-windowset sync are repeated after the tip-to-tip
            ' logic, so both run on the sizes before and after it.
            StandardGeometricMullShapingLogic(windowset)
            SyncWindowToWindowsetDimensions(windowset)
            StandardGeometricFillWindowsLogic(windowset)
            StandardProductTypeFillWindowsLogic(windowset)
            StandardParametricFillWindowsLogic(windowset)
            EnforceSymmetricalRules(windowset)
            BeginTipToTipDimensionLogic(windowset)
            ' The tip-to-tip type is read from the windowset's own dimensions.
            StandardTipToTipDimensionLogic(windowset, SharedLibrary.GetTipToTipType(windowset.Dimensions))
            StandardGeometricMullShapingLogic(windowset)
            SyncWindowToWindowsetDimensions(windowset)

            For Each win As AWindow In windowset.Windows
                ' Without GrowSize both sync flags start True and the workflow may clear them.
                ' Vendor clears a flag when that answer is custom, but doors and sidelites keep
                ' both. InStore clears a flag when the answer is not custom. Other workflows keep
                ' both.
                If Not windowset.GrowSize Then
                    SetCustomWindowProperty(win, "SyncFrameWidthToCallWidth", True)
                    SetCustomWindowProperty(win, "SyncFrameHeightToCallHeight", True)

                    Select Case workflowSettings.CurrentWorkFlow
                        Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor
                            If IsDoorOrSidelite(win.ProductType) Then Exit Select
                            '' Sync will keep call to frame except if it is a standalone and call or frame width is custom
                            If QnAHelpers.DimensionAnswerIsCustom(win.Dimensions.FindByType(MeasurementTypes.Width)) Then
                                SetCustomWindowProperty(win, "SyncFrameWidthToCallWidth", False)
                            End If
                            If QnAHelpers.DimensionAnswerIsCustom(win.Dimensions.FindByType(MeasurementTypes.Height)) Then
                                SetCustomWindowProperty(win, "SyncFrameHeightToCallHeight", False)
                            End If
                        Case DimensionWorkflowSettingsTS.WorkflowTypes.InStore
                            If Not QnAHelpers.DimensionAnswerIsCustom(win.Dimensions.FindByType(MeasurementTypes.Width)) Then
                                SetCustomWindowProperty(win, "SyncFrameWidthToCallWidth", False)
                            End If
                            If Not QnAHelpers.DimensionAnswerIsCustom(win.Dimensions.FindByType(MeasurementTypes.Height)) Then
                                SetCustomWindowProperty(win, "SyncFrameHeightToCallHeight", False)
                            End If
                    End Select
                Else
                    '// in a stacked situation, windows should sync the width of the call to the frame so that the call stacking logic works. (THIS IS A HACK FOR US)
                    If GetPropertyBagFlag(windowset, "StackedConfiguration") Then
                        SetCustomWindowProperty(win, "SyncFrameWidthToCallWidth", True)
                    End If
                End If
                ' Runs after this window's flags are set, for every window on both the GrowSize
                ' and non-GrowSize branches.
                SyncFrameSizeToCallSize(win)
                SashSplitDimensionLogic(windowset, win)
            Next

            ' Each window is drawn before its sub-unit dimensions are calculated, one window at a
            ' time.
            For Each win As AWindow In windowset.Windows
                win.DrawMe()
                CalculateAllSubUnitDimensions(windowset, win)
            Next

            For Each win As AWindow In windowset.SubUnits
                CalculateAllSubUnitDimensions(windowset, win)
            Next
            '// This function needs to occur after the original window size has been reset
            StandardWindowsetDimensionFiltering(windowset)
        End If
    End Sub

    Public Overridable Sub AfterWindowSetFillWindows(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowSetFillWindows>")
        ' The numeric ID and the class and function names are passed as they stand, with the
        ' windowset, before any validation here runs.
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterWindowsetFillWindows", windowset)

        For Each win As AWindow In windowset.Windows
            FilterAllSubUnits(windowset, win)
        Next

        'Apply Dimension Answer Filters
        QnAHelpers.ValidateAllDimensions(windowset)

        ' Windowset dimensions are filtered against the first window; an empty windowset skips
        ' this step.
        If windowset.Windows.Count > 0 Then
            QnAHelpers.ApplyStandardFilteringToAllDimensions(windowset.Dimensions, windowset.Windows(0))
        End If

        'Apply Dimension Answer Filters and validate
        For Each win As AWindow In windowset.Windows
            QnAHelpers.ValidateAllDimensions(win, True)
            QnAHelpers.ValidateAllQuestions(win, True)
            QnAHelpers.ApplyStandardFilteringToAllQuestions(win, True)
            QnAHelpers.ApplyStandardFilteringToAllDimensions(win, True)
            ' A window with a parent wrapping also has the wrapping's questions validated and
            ' filtered.
            If Not IsNothing(win.ParentWrapping) Then
                QnAHelpers.ValidateAllQuestions(win.ParentWrapping)
                QnAHelpers.ApplyStandardFilteringToAllQuestions(win.ParentWrapping)
            End If
        Next

        ' Balance grille questions.
        For Each w As AWindow In windowset.Windows
            ' Grille answer lists are grown to cover every grille app and pattern the window
            ' offers, matched by display name. Existing answers are left as they are and none are
            ' removed. A window lacking the Grilles group or either question is skipped.
            Dim grilleGroup As QuestionGroup = w.QuestionGroups("Grilles")
            Dim typeQuestion As Question = Nothing, patternQuestion As Question = Nothing
            If (grilleGroup IsNot Nothing) Then
                typeQuestion = grilleGroup.Questions("Grille Type")
                patternQuestion = grilleGroup.Questions("Grille Pattern")
            End If
            If (typeQuestion IsNot Nothing) AndAlso (patternQuestion IsNot Nothing) Then
                For Each grilleApp As AGrilleApp In w.AllGrilleApps
                    ' If the answer doesn't exist create it.
                    If typeQuestion.Answers(grilleApp.DisplayName) Is Nothing Then
                        ' The new answer uses the display name for both names, so the lookup above
                        ' finds it next time and no duplicate is added.
                        Dim newAnswer As Answer = New Answer
                        newAnswer.BackendName = grilleApp.DisplayName
                        newAnswer.DisplayName = grilleApp.DisplayName
                        newAnswer.Visible = grilleApp.Visible
                        newAnswer.Order = grilleApp.Order
                        typeQuestion.Answers.Add(newAnswer)
                    End If
                Next
                For Each grillePattern As AGrillePattern In w.AllGrillePatterns
                    ' If the answer doesn't exist create it.
                    If patternQuestion.Answers(grillePattern.DisplayName) Is Nothing Then
                        Dim newAnswer As Answer = New Answer
                        newAnswer.BackendName = grillePattern.DisplayName
                        newAnswer.DisplayName = grillePattern.DisplayName
                        newAnswer.Visible = grillePattern.Visible
                        newAnswer.Order = grillePattern.Order
                        patternQuestion.Answers.Add(newAnswer)
                    End If
                Next
            End If
        Next

        ' ADP handling runs only for windowsets that belong to a group and only outside the sun
        ' room configurator.
        If Not windowset.ParentWindowGroup Is Nothing AndAlso Not LibraryObject.InSunRoomConfigurator Then
            HandleChildADPs(windowset.ParentWindowGroup)

            ' While the group is stacking, the group-wide steps are skipped and only this
            ' windowset's ADPs are synced and recalculated.
            If Not windowset.ParentWindowGroup.StackingInProgress Then
                ' The stacked flag is read twice, first to check it exists and then as a Boolean.
                ' When it is set on a geometry-synced group, Manage Sizing is answered Yes by the
                ' system and the flag is cleared, so this runs only again once the flag is set
                ' again.
                If IsWindowGroupADPSynced(windowset.ParentWindowGroup, ADPSyncLevels.Geometry) AndAlso GetCustomProperty(windowset.ParentWindowGroup, "ManagedSizingGroupStacked") IsNot Nothing AndAlso GetCustomProperty(windowset.ParentWindowGroup, "ManagedSizingGroupStacked") Then
                    Dim manageSizingdim = windowset.ParentWindowGroup.Dimensions("Manage Sizing")
                    If Not manageSizingdim Is Nothing Then
                        manageSizingdim.SetCurrentAnswerAndAnsweredBy(manageSizingdim.Answers("Yes"), AnsweredBy.System)
                    End If
                    SetCustomProperty(windowset.ParentWindowGroup, "ManagedSizingGroupStacked", False)
                End If
                ' Only a group synced at the All level reruns its dimensioning templates before
                ' the ADPs are synced.
                If IsWindowGroupADPSynced(windowset.ParentWindowGroup, ADPSyncLevels.All) Then
                    Dim recalcList As New DimensioningTemplateRecalculateErrorList()
                    UpdateTCDConfigurationDimensions(windowset.ParentWindowGroup, recalcList)
                End If
                SyncADPConfiguration(windowset.ParentWindowGroup)
            ElseIf IsWindowsetADPSynced(windowset, ADPSyncLevels.All) Then
                Dim allADPs As List(Of AAdvacnedDrawingParametric) = SyncAllADPsForWindowset(windowset, False)
                ' Iterates backward so RemoveAt never shifts an entry not yet checked; ADPs that
                ' aren't valid to recalculate are dropped before the bottom-up recalculation.
                For s As Integer = allADPs.Count - 1 To 0 Step -1
                    If Not allADPs(s).IsValidToRecalculate() Then
                        allADPs.RemoveAt(s)
                    End If
                Next
                AAdvacnedDrawingParametric.RecalculateBottomUp(allADPs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs the change, lets the workflow intercept it, rolls back invalid free numeric input, and
    ''' then takes one of two routes. The change goes through the ADP, or the standard logic runs
    ''' and spreads overall width or height to each window's frame.
    ''' </summary>
    Public Overridable Sub BeforeWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetDimensionChangeLogic>", StatusReportingHelpers.GenerateDimensionChangeReport(NewDimension, OldDimension))
        FenmeroTrace.WriteLineIf(FenmeroTrace.DimensionChange.TraceInfo, "'{0}' changing: {1} -> {2}", New Object() {NewDimension.BackendName, OldDimension.Value, NewDimension.Value}, "BeforeWindowSetDimensionChangeLogic")
        Dim workflowSettings = DimensionWorkflowSettingsTS.GetSettings(windowset)
        Select Case workflowSettings.CurrentWorkFlow
            ' The early return for desired-size dimensions also skips the Enter By Overall Size
            ' step at the end of this method.
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InHome, DimensionWorkflowSettingsTS.WorkflowTypes.Vendor
                'dimension change is handled before tracking event fires
                If QnAHelpers.GetDesiredSizeDimNames.Contains(NewDimension.BackendName) Then
                    Exit Sub
                End If
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InStore
                InStoreWF_BeforeWindowsetDimensionChangeLogic(NewDimension, OldDimension, windowset)
        End Select

        ' Validate free numeric dimensions.
        If NewDimension.QuestionType = QuestionTypes.FreeNumeric AndAlso Not ValidFreeNumericDimensionInput(NewDimension.Value) Then
            ' An invalid free numeric entry is restored to the old value and AnsweredBy before any
            ' later logic in this method reads it.
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, OldDimension.AnsweredBy)
        End If
        If IsWindowsetADPSynced(windowset, ADPSyncLevels.Geometry) Then
            ' While the parent group is stacking, no ADP sync or recalculation happens here.
            Dim inStackingInProgress As Boolean = If(windowset.ParentWindowGroup IsNot Nothing AndAlso windowset.ParentWindowGroup.StackingInProgress, 1, 0)
            If Not inStackingInProgress Then
                Dim adp = TryCast(windowset.ADP, AAdvacnedDrawingParametric)
                Dim errList As New DimensioningTemplateRecalculateErrorList()
                Dim changedDimensions As New DimensionList()
                ' Only dimensions the templates report as changed are offered to the ADP. It
                ' recalculates once after the loop, and only if at least one sync was applied and
                ' it is valid to recalculate.
                If GetTCDModifiedWindowsetDimensions(windowset, NewDimension, OldDimension, changedDimensions, errList) Then
                    Dim changeApplied As Boolean = False
                    For Each dim1 As Dimension In changedDimensions
                        If adp.AttemptSyncFromAssignedOnDimensionChanged(dim1) Then
                            changeApplied = True
                        End If
                    Next
                    If changeApplied AndAlso adp.IsValidToRecalculate Then
                        adp.Recalculate()
                    End If
                End If
            End If
        Else

            '// Handle standard logic in BEFORE
            '// Moved from fill windows
            '//("Issue" in the middle of fill windows is if something lower in fill 
            '//  windows told it to go back (this bug would not be helped, if
            '//  we put Standard logic in the middle of window set fill windows the
            '//  same errors would occur, since items lower in the tree have been
            '//  recalculated without the updates in the middle.)
            StandardGeometricDimensionChangeLogic(NewDimension, OldDimension, windowset)
            StandardProductTypeDimensionChangeLogic(NewDimension, OldDimension, windowset)
            StandardParametricDimensionChangeLogic(NewDimension, OldDimension, windowset)

            ' An ADP stored as the ParametricObject custom property is rebuilt from the windowset,
            ' recalculated and written back, in that order.
            Dim myADPobj As Object = GetCustomProperty(windowset, "ParametricObject")
            If Not IsNothing(myADPobj) Then
                Dim myADP As AAdvacnedDrawingParametric = DirectCast(myADPobj, AAdvacnedDrawingParametric)
                myADP.GenerateFromWindowset(windowset)
                myADP.Recalculate()
                myADP.UpdateWindowset(windowset)
            End If

            LookBeforeWindowsetDimensionChangeLogic(NewDimension, OldDimension, windowset)

            ' Garden and SkyWall configurations compute their own dimensions and apply them; every
            ' other configuration falls to the width and height spreading below.
            Select Case windowset.ProductConfiguration
                Case ProductConfigurations.GardenWin
                    CalculateGardenWindowDimensions(windowset, NewDimension, OldDimension).ApplyPropertiesToWindowset(windowset)
                Case ProductConfigurations.SkyWall
                    CalculateSkyWallDimensions(windowset, NewDimension, OldDimension).ApplyPropertiesToWindowset(windowset)
                Case Else
                    If ((windowset.ProductConfiguration = ProductConfigurations.Door AndAlso NewDimension.BackendName.Contains("Width"))) Then
                        '//Doors are weird. All doors should do their own filtering for now
                        '//Otherwise Replacement doors will get changed
                        Exit Sub
                    End If

                    ' InStr with CompareMethod.Binary is case sensitive, so only names containing
                    ' "Width" in that casing spread widths; a name containing both Width and
                    ' Height is treated as a width.
                    If (InStr(NewDimension.BackendName, "Width", CompareMethod.Binary) > 0) Then
                        '// If you change the overall width of the window, and the coniguration is not CM,
                        '// then you are saying that the entire overall width is dived by all of the individual windows in the set       
                        If NewDimension.Value > 0 Then

                            '//No looping because OldDimension can be a dummy dimension (has empty backend name)
                            If NewDimension Is OldDimension Then
                                Exit Sub
                            End If
                            Select Case windowset.ProductConfiguration
                                Case ProductConfigurations.CustomNoMull
                                    Exit Sub
                            End Select
                            Dim ws_frame_width_change As Boolean = False
                            Dim total_mull_widths As Single = 0
                            ' NumberWide columns have NumberWide - 1 mulls between them, hence the
                            ' bound NumberWide - 2; with one column the loop runs zero times.
                            For i As Integer = 0 To windowset.NumberWide - 2
                                total_mull_widths += windowset.GetVerticaMullWidth(i)
                            Next
                            ws_frame_width_change = True
                            If ws_frame_width_change Then
                                ' The width minus the mulls is divided equally: overall 100, three
                                ' wide with two mulls of 2 gives (100 - 4) / 3 = 32 per frame.
                                Dim newFramewidth As Single = ((NewDimension.Value - total_mull_widths) / windowset.NumberWide)
                                For Each win As AWindow In windowset.Windows
                                    Dim framewidth As Dimension = win.Dimensions("Frame Width")
                                    framewidth.SetValueAndAnsweredBy(newFramewidth, AnsweredBy.System)
                                    ' The value is already set, so the same dimension is passed as
                                    ' both old and new while the window's before, main and after
                                    ' hooks run in order.
                                    BeforeWindowDimensionChangeLogic(framewidth, framewidth, win)
                                    win.DimensionChangeLogic(framewidth, framewidth)
                                    AfterWindowDimensionChangeLogic(framewidth, framewidth, win)
                                Next

                            End If
                        End If

                    ElseIf (InStr(NewDimension.BackendName, "Height", CompareMethod.Binary) > 0 _
                   AndAlso NewDimension.Value > 0) Then
                        ' Height is spread only for a CustomNoMull windowset without GrowSize,
                        ' dividing by NumberHigh the way widths are divided by NumberWide; hooks
                        ' run only for windows whose height actually changes.
                        Select Case windowset.ProductConfiguration
                            Case ProductConfigurations.CustomNoMull
                                If NewDimension IsNot OldDimension Then
                                    If Not windowset.GrowSize Then
                                        Dim total_mull_widths As Single = 0
                                        Dim newFrameHeight As Single
                                        For i As Integer = 0 To windowset.NumberHigh - 2
                                            total_mull_widths += windowset.GetVerticaMullWidth(i)
                                        Next
                                        newFrameHeight = ((NewDimension.Value - total_mull_widths) / windowset.NumberHigh)

                                        For Each win As AWindow In windowset.Windows
                                            Dim frameHeight As Dimension = win.Dimensions.Item("Frame Height")
                                            If Not frameHeight.Value = newFrameHeight Then
                                                frameHeight.SetValueAndAnsweredBy(newFrameHeight, AnsweredBy.System)
                                                BeforeWindowDimensionChangeLogic(frameHeight, frameHeight, win)
                                                win.DimensionChangeLogic(frameHeight, frameHeight)
                                                AfterWindowDimensionChangeLogic(frameHeight, frameHeight, win)
                                            End If
                                        Next
                                    End If
                                End If
                            Case Else
                                ' Other configurations copy the full new height to every window
                                ' unless the look workflow is enabled for the windowset.
                                If Not PkLook.LookWorkflowEnabled(windowset) Then
                                    For Each win As AWindow In windowset.Windows
                                        ' Sync window height to window height.
                                        Dim frameHeight As Dimension = win.Dimensions.Item("Frame Height")
                                        frameHeight.SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.System)
                                        BeforeWindowDimensionChangeLogic(frameHeight, frameHeight, win)
                                        win.DimensionChangeLogic(frameHeight, frameHeight)
                                        AfterWindowDimensionChangeLogic(frameHeight, frameHeight, win)
                                    Next
                                End If
                        End Select
                    End If
            End Select
        End If

        ' When Enter By Overall Size moves away from Yes, its target dimension is set to Call
        ' Width.
        Select Case NewDimension.BackendName
            Case "Enter By Overall Size"
                If OldDimension.CurrentAnswerBackendName = "Yes" Then
                    If NewDimension.CurrentAnswerBackendName <> "Yes" Then 'CurrentAnswer should be blank in this situation. (most likely coming from a linked template)
                        NewDimension.TargetDimension = "Call Width"
                    End If
                End If
        End Select
    End Sub

    Public Overridable Sub AfterWindowSetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowSetDimensionChangeLogic>")
        ' A type change resets both tip-to-tip dimensions to -1 and resyncs frame size from
        ' overall call size; an overall call dimension change resyncs call size from overall frame
        ' size.
        Select Case NewDimension.BackendName
            Case "TipToTip Measurement Type"
                windowset.Dimensions.SetDimensionValue("TipToTip Width", -1)
                windowset.Dimensions.SetDimensionValue("TipToTip Height", -1)
                SyncFrameSizeToOverallCallSize(windowset)
            Case "Overall Call Height", "Overall Call Width"
                SyncCallSizeToOverallFrameSize(windowset)
        End Select

        ' ResetValues runs only when the changed dimension itself is TipToTip Width, not when the
        ' type change above sets that width to -1.
        If NewDimension.BackendName = "TipToTip Width" Then windowset.ResetValues()
    End Sub

#End Region
End Class
