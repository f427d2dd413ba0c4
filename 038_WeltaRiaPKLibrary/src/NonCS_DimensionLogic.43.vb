' Sets up dimension workflows for windowsets in two modes, in-home and in-store. The in-home path
' decides GrowSize, renames the desired-size dimensions, fills window sizes from the desired or
' call sizes, and hides call-size answers that are too far from the desired size. The in-store
' path locks frame dimensions that were not custom-entered, spreads leftover width over custom
' mulls, syncs slab sizes for slab tip-to-tip doors, and limits sidelite call widths to what fits
' beside the door. Both fill paths finish by calling VendorWF_UpdateWindowGroupDimensions on the
' parent window group. The shared helpers lock dimensions and collect the sidelite call widths
' that fit.
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary


    ''' <summary>
    ''' Sets GrowSize, renames the desired width and height dimensions for display, and turns off
    ''' KeepGrowVisible. A single-window windowset always grows. A multi-window one that does not
    ''' use windowset call sizes grows unless a positive Desired Width is set and the Call Width
    ''' answer is custom. When windowset call sizes are in use, GrowSize is left unchanged.
    ''' </summary>
    Private Sub InHomeWF_StandardWindowsetDimensionFiltering(ByVal sourceWindowset As AWindowset)

        Dim dimDesiredHeight As Dimension = Nothing
        Dim dimDesiredWidth As Dimension = Nothing
        Dim ttType As TipToTipTypes

        If sourceWindowset.Windows.Count = 1 Then
            ' The property is written only when its value would change, so an unchanged state
            ' stays untouched.
            If sourceWindowset.GrowSize = False Then
                sourceWindowset.GrowSize = True
            End If
        ElseIf QnAHelpers.UsingWindowsetCallSizes(sourceWindowset) = False Then
            Dim newGrowSize As Boolean = True
            If sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1) > 0 Then
                ' A positive desired width paired with a custom call width stops growing. A
                ' standard call width keeps growing on.
                newGrowSize = Not QnAHelpers.DimensionAnswerIsCustom(sourceWindowset, "Call Width", False)
            End If

            If sourceWindowset.GrowSize <> newGrowSize Then
                sourceWindowset.GrowSize = newGrowSize
            End If
        End If

        ' The tip-to-tip type picks which pair of dimensions is renamed and whether a prefix goes
        ' before the display name.
        ttType = SharedLibrary.GetTipToTipType(sourceWindowset.Dimensions)
        ' Using this way of doing things instead of another select case structure just to make it more
        '	clear what we're doing - it avoids two different switch structures driven by the same enum.
        Dim DimNameTemplate As String = "{0}{1} {2}"
        Dim ttPrefix As String = String.Empty
        Dim DesiredWidthName As String
        Dim DesiredHeightName As String
        Select Case ttType
            Case TipToTipTypes.None, TipToTipTypes.Unknown
                DesiredWidthName = "Desired Width"
                DesiredHeightName = "Desired Height"
            Case Else
                DesiredWidthName = "Desired TipToTip Width"
                DesiredHeightName = "Desired TipToTip Height"
                ' The trailing space is added only to a non-empty prefix. With no prefix the
                ' template yields "Assessment Width"; with prefix P it yields "P Assessment
                ' Width", with no stray leading space.
                ttPrefix = QnAHelpers.GetTipToTipIdentifierString(ttType)
                If ttPrefix.Length > 0 Then
                    ttPrefix &= " "
                End If
        End Select
        ' Either lookup may return Nothing when the windowset lacks that dimension, so each one is
        ' handled on its own below.
        dimDesiredWidth = sourceWindowset.Dimensions(DesiredWidthName)
        dimDesiredHeight = sourceWindowset.Dimensions(DesiredHeightName)

        If dimDesiredWidth IsNot Nothing Then
            QnAHelpers.Filter(dimDesiredWidth, True, False)
            Dim WidthDimName As String = "Width"
            dimDesiredWidth.DisplayName = String.Format(DimNameTemplate, ttPrefix, "Assessment", WidthDimName)
        End If

        If dimDesiredHeight IsNot Nothing Then
            QnAHelpers.Filter(dimDesiredHeight, True, False)
            Dim HeightDimName As String = "Height"
            dimDesiredHeight.DisplayName = String.Format(DimNameTemplate, ttPrefix, "Assessment", HeightDimName)
        End If
        sourceWindowset.KeepGrowVisible = False
    End Sub

    ''' <summary>
    ''' Fills window sizes from the windowset's desired or call sizes, then refreshes the parent
    ''' window group. Tip-to-tip entries are handled first, so the user-entered tip-to-tip values
    ''' feed into the rest. A single window takes its unit size straight from the desired size.
    ''' Multiple windows resolve width and height from the call sizes and then adjust each window.
    ''' </summary>
    Private Sub InHomeWF_FillWindows(ByVal sourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
        'backend name 'Overall Call Width' and 'Overall Call Height' are hidden dimensions.
        Dim ttType As TipToTipTypes = SharedLibrary.GetTipToTipType(sourceWindowset)
        ' Only a real tip-to-tip type, anything other than None or Unknown, triggers the
        ' user-entered tip-to-tip logic.
        Dim ValidTTType As Boolean = Not (ttType = TipToTipTypes.None Or ttType = TipToTipTypes.Unknown)
        'AR - 1339 - A non-CS tip-to-tip door is shown on the overview screen with the call width
        '	showing the desired width. The desired width has been adjusted for scratch pad
        '	effect, which should not have been done for a tip-to-tip entry.
        If ValidTTType Then
            VendorWF_TipToTipUserEnteredDimensionLogic(sourceWindowset, ttType)
        End If
        Dim hasMultipleWindows As Boolean = sourceWindowset.Windows.Count > 1
        If Not hasMultipleWindows Then
            ' Windows(0) is safe here only because this branch runs when the count is not above
            ' one. An empty Windows list would fail at this point.
            DimensionWF_SetUnitSizeFromDesiredSize(sourceWindowset.Windows(0), sourceWindowset, New OffsetSettings)
        Else
            ' -1 is the fallback when a desired size is missing. The "> 0" checks below treat a
            ' missing size and a non-positive size alike.
            Dim customWidth As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
            Dim customHeight As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
            Dim usingOverallCallSizes As Boolean = QnAHelpers.UsingWindowsetCallSizes(sourceWindowset)
            Dim foundCallSize As Boolean = False
            ' Exactly one branch can succeed. Without windowset call sizes, the Call Width answer
            ' is used; with them, the hidden Overall Call Width dimension is used. OrElse skips
            ' the second call once the first succeeds.
            foundCallSize = (Not usingOverallCallSizes AndAlso VendorWF_SetSizeFromDesired(sourceWindowset, "Call Width", False)) OrElse (usingOverallCallSizes AndAlso VendorWF_SetSizeFromDesired(sourceWindowset.Dimensions("Overall Call Width")))

            If foundCallSize AndAlso customWidth > 0 Then
                ' When a call size was resolved and a desired width exists, Overall Frame Width is
                ' forced to the desired width. The change goes through TrackDimensionChange,
                ' attributed to DimPak, and only when the value differs.
                If customWidth <> sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width", -1) Then
                    sourceWindowset.TrackDimensionChange(sourceWindowset.Dimensions("Overall Frame Width"), customWidth, AnsweredBy.DimPak)
                End If
            End If

            ' Same resolution as for width, applied to the call height.
            foundCallSize = (Not usingOverallCallSizes AndAlso VendorWF_SetSizeFromDesired(sourceWindowset, "Call Height", False)) OrElse (usingOverallCallSizes AndAlso VendorWF_SetSizeFromDesired(sourceWindowset.Dimensions("Overall Call Height")))

            If foundCallSize AndAlso customHeight > 0 Then
                If customHeight <> sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height", -1) Then
                    sourceWindowset.TrackDimensionChange(sourceWindowset.Dimensions("Overall Frame Height"), customHeight, AnsweredBy.DimPak)
                End If
            End If

            'Loop through and set the VO style 'Window W/H' sizes so that they will be changed
            ' when there are manually entered 'Call' sizes. There is an issue with scratch pad
            ' resizing the windows back to the 'Frame' size when the user modifies a window
            ' group in Overview
            For Each window As AWindow In sourceWindowset.Windows
                ' Runs before reading the call dimensions, so each check below sees the synced
                ' values.
                SyncCallSizeToFrameSize(window)
                Dim dimCallSize As Dimension = Nothing
                dimCallSize = window.Dimensions("Call Width")
                If dimCallSize IsNot Nothing Then
                    ' A chosen standard call width, one that is neither blank nor custom, pins the
                    ' window's width through StickyWidth.
                    If dimCallSize.CurrentAnswer IsNot Nothing AndAlso dimCallSize.CurrentAnswer.IsBlankAnswer = False AndAlso QnAHelpers.DimensionAnswerIsCustom(dimCallSize.CurrentAnswer) = False Then
                        window.StickyWidth = True
                    End If
                End If

                dimCallSize = window.Dimensions("Call Height")
                ' For height the rule is reversed. Only a custom call height, with a positive
                ' desired height, forces the window's Frame Height to the desired height, and only
                ' when window.Height differs.
                If customHeight > 0 AndAlso dimCallSize IsNot Nothing Then
                    If dimCallSize.CurrentAnswer IsNot Nothing AndAlso dimCallSize.CurrentAnswer.IsBlankAnswer = False AndAlso QnAHelpers.DimensionAnswerIsCustom(dimCallSize.CurrentAnswer) Then
                        If customHeight <> window.Height Then
                            window.TrackDimensionChange(window.Dimensions("Frame Height"), customHeight, AnsweredBy.DimPak)
                        End If
                    End If
                End If
            Next
        End If

        ' Runs after every window is adjusted, in both the single-window and multi-window
        ' branches.
        VendorWF_UpdateWindowGroupDimensions(sourceWindowset.ParentWindowGroup)
    End Sub

    ''' <summary>
    ''' Per-window call-size filtering. The windowset's desired size is used as the filter only
    ''' along an axis that holds one unit. With several units across, no single window's call width
    ''' matches the whole desired width, so that axis is skipped.
    ''' </summary>
    Private Sub InHomeWF_CallSizeFiltering(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim customFrameWidth As Single
        Dim customFrameHeight As Single
        'If this tip-to-tip we can just filter the current windows call dimension to the windowset size.
        If sourceWindowset.NumberWide = 1 Then
            customFrameWidth = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
            InHomeWF_CallSizeFiltering(sourceWindow.Dimensions("Call Width"), customFrameWidth, wfSettings)

        End If

        If sourceWindowset.NumberHigh = 1 Then
            customFrameHeight = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
            InHomeWF_CallSizeFiltering(sourceWindow.Dimensions("Call Height"), customFrameHeight, wfSettings)
        End If

    End Sub

    ''' <summary>
    ''' Windowset-level filtering. It applies the desired width and height to the hidden Overall
    ''' Call Width and Overall Call Height dimensions.
    ''' </summary>
    Private Sub InHomeWF_CallSizeFiltering(ByVal sourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim customFrameWidth As Single
        Dim customFrameHeight As Single

        customFrameWidth = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
        InHomeWF_CallSizeFiltering(sourceWindowset.Dimensions("Overall Call Width"), customFrameWidth, wfSettings)
        customFrameHeight = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)
        InHomeWF_CallSizeFiltering(sourceWindowset.Dimensions("Overall Call Height"), customFrameHeight, wfSettings)

    End Sub

    'AR - changed this to InHomeWF_CallSizeFiltering to make sure this also gets called by PK function that is expected not to be overriden
    'Deprecated, or user defined entries will never be hidden - only sizes that are too different from the desired size.
    Private Sub InHomeWF_CallSizeFiltering(ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByVal wfSettings As DimensionWorkflowSettingsTS)
        ' A dimension the window or windowset lacks is skipped quietly.
        If callSizeDimension Is Nothing Then Exit Sub
        ' Written as Not (> 0), so a zero, a negative, or the -1 missing default all skip
        ' filtering.
        If Not (filterSize > 0) Then Exit Sub

        Dim customFound As Boolean = False
        Dim blankAnswerFound As Answer = Nothing
        ' The dictionary is keyed by answer ID and holds only visible answers with a positive
        ' size. Each entry records whether that answer lies within DesiredSizeTolerance of
        ' filterSize. Dictionary.Add throws if two answers share an ID.
        Dim visibleSetting As New Dictionary(Of Guid, Boolean)

        For Each answer As Answer In callSizeDimension.Answers
            If answer.Visible Then
                If answer.FloatValue > 0 Then
                    ' Worked example: filterSize 36 and tolerance 2 give answers 34 and 36 the
                    ' value True, and 40 the value False.
                    visibleSetting.Add(answer.ID, (Math.Abs(filterSize - answer.FloatValue) <= wfSettings.DesiredSizeTolerance))
                ElseIf answer.IsBlankAnswer Then
                    blankAnswerFound = answer
                ElseIf QnAHelpers.DimensionAnswerIsCustom(answer) Then
                    customFound = True
                End If
            End If
        Next

        'if there are any custom call entries then don't filter the call sizes
        If customFound = False Then
            ' The visibility is applied only if at least one sized answer is close enough. If none
            ' is, every answer keeps its state, so the user is never left with no sized choice.
            For Each isCloseToDesiredSize As Boolean In visibleSetting.Values
                ' This loop runs only when no custom answer exists, and it leaves customFound True
                ' on the first close answer.
                customFound = isCloseToDesiredSize
                'at least one will be visible, so bail out on the first visible true call entry
                If customFound Then Exit For
            Next
        End If

        'it its safe, then execute the visiblity settings. 
        If customFound Then
            ' Answers are looked up again by ID and set to their recorded visibility. A missing ID
            ' is skipped.
            For Each AnswerId As Guid In visibleSetting.Keys
                Dim answerToSet As Answer = callSizeDimension.Answers(AnswerId)
                If answerToSet IsNot Nothing Then answerToSet.Visible = visibleSetting(AnswerId)
            Next


            ' The blank answer is re-shown only when filtering was applied, so the user can still
            ' clear the selection.
            If blankAnswerFound IsNot Nothing Then blankAnswerFound.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Locks a window's Frame Width when any of these holds: a custom opening option is active, the
    ''' overall frame width is negative, the windowset is one unit wide, or the tip-to-tip
    ''' measurement type answer is blank. The checks run in that order and stop at the first match.
    ''' Either way, the door/sidelite split then runs for both call width and width.
    ''' </summary>
    Private Sub InStoreWF_StandardWindowDimensionFiltering(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow)
        Dim lockFrameWidth As Boolean
        Dim customOpening As InStoreWF_CustomOpeningTypes
        Dim overallFrameWidth As Single
        Dim dimToCheck As Dimension = Nothing
        customOpening = InStoreWF_GetCustomOpeningOption(sourceWindowset)
        ' With no default argument, this lookup's missing value comes from GetDimensionValue
        ' itself, and that value feeds the "< 0" test below.
        overallFrameWidth = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        lockFrameWidth = customOpening <> InStoreWF_CustomOpeningTypes.Disabled
        If Not lockFrameWidth Then
            lockFrameWidth = overallFrameWidth < 0
        End If
        If Not lockFrameWidth Then
            lockFrameWidth = sourceWindowset.NumberWide = 1
        End If
        If Not lockFrameWidth Then
            dimToCheck = sourceWindowset.Dimensions("TipToTip Measurement Type")
            If dimToCheck IsNot Nothing AndAlso dimToCheck.CurrentAnswer IsNot Nothing Then
                ' A missing dimension or missing answer leaves the width unlocked. Only a present
                ' but blank answer locks it.
                lockFrameWidth = dimToCheck.CurrentAnswer.IsBlankAnswer
            End If
        End If
        If lockFrameWidth Then
            dimToCheck = sourceWindow.Dimensions("Frame Width")
            If dimToCheck IsNot Nothing Then
                dimToCheck.Locked = True
            End If
        End If
        DimensionWF_SplitDoorSLDimension(sourceWindowset, sourceWindow, MeasurementTypes.CallWidth)
        DimensionWF_SplitDoorSLDimension(sourceWindowset, sourceWindow, MeasurementTypes.Width)
    End Sub

    ''' <summary>
    ''' In-store windowset filtering. It shows the tip-to-tip type only when a custom width or
    ''' height was entered, and locks the frame and tip-to-tip dimensions on each axis that was not
    ''' custom-entered. It also sets GrowSize, and shows the Custom Opening Option only for
    ''' door-with-sidelite configurations.
    ''' </summary>
    Private Sub InStoreWF_StandardWindowsetDimensionFiltering(ByVal sourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim customWidth As Boolean = InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width)
        Dim customHeight As Boolean = InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height)
        Dim customSize As Boolean = customWidth Or customHeight
        Dim customOpeningDimension As Dimension
        Dim tipToTipTypeDimension As Dimension = sourceWindowset.Dimensions("TipToTip Measurement Type")
        If tipToTipTypeDimension IsNot Nothing Then
            tipToTipTypeDimension.Visible = customSize
        End If
        If Not customWidth Then
            LockDimension(sourceWindowset, "Overall Frame Width", True)
            LockDimension(sourceWindowset, "TipToTip Width", True)
        End If
        If Not customHeight Then
            LockDimension(sourceWindowset, "Overall Frame Height", True)
            LockDimension(sourceWindowset, "TipToTip Height", True)
        End If
        If QnAHelpers.UsingWindowsetCallSizes(sourceWindowset) Then
            ' Windowset call sizes always turn growing off.
            If sourceWindowset.GrowSize Then
                sourceWindowset.GrowSize = False
            End If
        ElseIf sourceWindowset.GrowSize = customSize Then
            sourceWindowset.GrowSize = Not customSize
        End If
        sourceWindowset.KeepGrowVisible = False
        customOpeningDimension = sourceWindowset.Dimensions("Custom Opening Option")
        Select Case sourceWindowset.ProductConfiguration
            Case ProductConfigurations.DoorWithSidelite, ProductConfigurations.DoorWithSidelites
                If customOpeningDimension IsNot Nothing AndAlso customOpeningDimension.CurrentAnswer IsNot Nothing Then
                    Dim customOpening As InStoreWF_CustomOpeningTypes = InStoreWF_GetCustomOpeningOption(sourceWindowset)
                    ' The option dimension is shown only while a custom opening is active. The
                    ' check runs only when the dimension exists and has a current answer.
                    customOpeningDimension.Visible = customOpening <> InStoreWF_CustomOpeningTypes.Disabled
                    Dim sideliteCallWidths As AnswerList = Nothing
                    Dim customMullAnswer As Answer
                    For Each window As AWindow In sourceWindowset.Windows
                        If SharedLibraryExtensions.IsSidelite(window.ProductType) Then
                            ' Only the first sidelite is checked, against the overall frame width.
                            ' The New Answer fills the ByRef blank-answer slot, and whatever is
                            ' written back to it is not used.
                            sideliteCallWidths = Me.InStoreWF_GetStandardSideliteCallWidthsForCustomMull(window, window.Dimensions("Call Width"), sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width"), New Answer, wfSettings)
                            Exit For
                        End If
                    Next
                    ' The answer returned by FindByFloatValue(1, 0) is shown only when at least
                    ' one standard sidelite call width fits. It is left alone when no sidelite was
                    ' found.
                    customMullAnswer = customOpeningDimension.Answers.FindByFloatValue(1, 0)
                    If customMullAnswer IsNot Nothing AndAlso sideliteCallWidths IsNot Nothing Then
                        customMullAnswer.Visible = sideliteCallWidths.Count > 0
                    End If
                End If
            ' Other configurations never show the custom opening option.
            Case Else
                If customOpeningDimension IsNot Nothing Then
                    customOpeningDimension.Visible = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Both LockDimension overloads ignore Nothing, so callers can pass names of dimensions that
    ''' may not exist.
    ''' </summary>
    Private Sub LockDimension(ByVal dimensionToLock As Dimension, ByVal locked As Boolean)
        If dimensionToLock IsNot Nothing Then
            dimensionToLock.Locked = locked
        End If
    End Sub

    Private Sub LockDimension(ByVal sourceWindowset As AWindowset, ByVal dimensionName As String, ByVal locked As Boolean)
        If sourceWindowset IsNot Nothing Then
            LockDimension(sourceWindowset.Dimensions(dimensionName), locked)
        End If
    End Sub

    ''' <summary>
    ''' In-store fill. It pins standard call widths, divides leftover width among custom mulls,
    ''' syncs slab or tip-to-tip sizes by tip-to-tip type, and finally updates the parent window
    ''' group.
    ''' </summary>
    Private Sub InStoreWF_FillWindows(ByVal sourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim dimCallSize As Dimension
        Dim allCallWidthsSet As Boolean
        Dim totalCallWidth As Single
        Dim overallWidth As Single
        Dim callWidthDimension As Dimension
        Dim remainingWidth As Single
        Dim customHeight As Boolean
        Dim customWidth As Boolean
        Dim slabs As WindowList
        Dim slabHeight As Single
        Dim slabWidthTotal As Single
        Dim doorOffsets As OffsetSettings
        Dim slabOffsets As OffsetSettings
        Dim door As AWindow
        Dim slabWidth As Single
        Dim specialSlabOffset As Single
        Dim widthOffset As Single
        Dim doorWidthOffsets As Single

        For Each window As AWindow In sourceWindowset.Windows
            SyncCallSizeToFrameSize(window)
            dimCallSize = window.Dimensions("Call Width")
            ' Same sticky rule as in-home: a chosen non-blank, non-custom call width pins the
            ' width.
            If dimCallSize IsNot Nothing AndAlso dimCallSize.CurrentAnswer IsNot Nothing AndAlso dimCallSize.CurrentAnswer.IsBlankAnswer = False AndAlso QnAHelpers.DimensionAnswerIsCustom(dimCallSize.CurrentAnswer) = False Then
                window.StickyWidth = True
            End If
        Next

        ' Only the CustomMull opening option moves width into the mulls.
        If InStoreWF_GetCustomOpeningOption(sourceWindowset) = InStoreWF_CustomOpeningTypes.CustomMull Then
            overallWidth = sourceWindowset.Width
            totalCallWidth = 0
            allCallWidthsSet = True
            For Each unitWindow As AWindow In sourceWindowset.Windows
                callWidthDimension = unitWindow.Dimensions("Call Width")
                If callWidthDimension IsNot Nothing Then
                    If callWidthDimension.Value > 0 Then
                        totalCallWidth += callWidthDimension.Value
                    Else
                        ' One window with a Call Width dimension but no positive value blocks the
                        ' mull split. Windows without the dimension are ignored.
                        allCallWidthsSet = False
                    End If
                End If
            Next
            ' Worked example: overall width 72, call widths 36 + 14 + 14 = 64, and two mulls give
            ' remaining width 8. Each mull gets 4, is attributed to DimPak, and is locked.
            If allCallWidthsSet AndAlso totalCallWidth > 0 AndAlso totalCallWidth <> overallWidth Then
                remainingWidth = overallWidth - totalCallWidth
                For Each customMull As Mull In sourceWindowset.mulls
                    customMull.Value = remainingWidth / sourceWindowset.mulls.Count
                    customMull.MullValueAnsweredBy = AnsweredBy.DimPak
                    customMull.Locked = True
                Next
            Else
                ' When call widths are incomplete or already total the overall width, every mull
                ' is reset to 0 and unlocked. A later fill can then recompute them.
                For Each clearedMull As Mull In sourceWindowset.mulls
                    clearedMull.Value = 0
                    clearedMull.MullValueAnsweredBy = AnsweredBy.DimPak
                    clearedMull.Locked = False
                Next
            End If
        End If

        Select Case SharedLibrary.GetTipToTipType(sourceWindowset)
            Case TipToTipTypes.Slab
                ' The slab sync runs only for a single-door windowset with a custom width or
                ' height.
                If sourceWindowset.Windows.Count = 1 Then
                    customWidth = InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width)
                    customHeight = InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height)
                    If customWidth OrElse customHeight Then
                        door = sourceWindowset.Windows(0)
                        ' Tip-to-tip width and height are set to -1, the same value this code's
                        ' lookups use as a missing default, before the slab sizes take over.
                        sourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", -1)
                        sourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", -1)
                        doorOffsets = QnAHelpers.DoorVendorWF_GetQADimensionOffsets(door)
                        slabOffsets = Nothing
                        slabWidthTotal = 0
                        slabHeight = 0
                        slabs = door.SubUnits.GetByType(SubUnitTypes.Slab)
                        For Each slab As AWindow In slabs
                            If customWidth Then
                                slabWidth = slab.Dimensions.GetDimensionValue("Slab Width")
                                If slabWidth > 0 Then
                                    slabWidthTotal += slabWidth
                                End If
                            End If
                            ' Widths are summed over all slabs, but the height is taken from the
                            ' first slab that reports a positive Slab Height.
                            If customHeight AndAlso slabHeight <= 0 Then
                                slabHeight = slab.Dimensions.GetDimensionValue("Slab Height")
                            End If
                            If slabOffsets Is Nothing Then
                                ' The offset settings come from the first slab only, and later
                                ' slabs reuse them.
                                slabOffsets = GetSubUnitOffsetSettings(door, slab)
                            End If
                        Next
                        If customWidth Then
                            specialSlabOffset = GetSpecialSlabOffsetValue(door, 0)
                            ' The door's width offset counts once per slab. Example: two slabs, a
                            ' door offset of 0.5, a slab offset of 2 and a special offset of 0
                            ' give widthOffset 3, passed along with the summed slab widths.
                            doorWidthOffsets = CSng(doorOffsets.WidthOffset * slabs.Count)
                            widthOffset = CSng(slabOffsets.WidthOffset) + specialSlabOffset + doorWidthOffsets
                            InStoreWF_SyncCustomSlabSize(sourceWindowset, sourceWindowset.Dimensions("Overall Frame Width"), slabWidthTotal, widthOffset)
                        End If
                        If customHeight Then
                            InStoreWF_SyncCustomSlabSize(sourceWindowset, sourceWindowset.Dimensions("Overall Frame Height"), slabHeight, CSng(slabOffsets.HeightOffset + doorOffsets.HeightOffset))
                        End If
                    End If
                End If
            ' No tip-to-tip type means nothing to sync.
            Case TipToTipTypes.None, TipToTipTypes.Unknown
            Case Else
                ' For the other tip-to-tip types, an axis without a custom entry has its
                ' tip-to-tip value set to -1.
                If Not InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width) Then
                    sourceWindowset.Dimensions.SetDimensionValue("TipToTip Width", -1)
                End If
                If Not InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height) Then
                    sourceWindowset.Dimensions.SetDimensionValue("TipToTip Height", -1)
                End If
        End Select
        VendorWF_UpdateWindowGroupDimensions(sourceWindowset.ParentWindowGroup)
    End Sub

    Private Sub InStoreWF_CallSizeFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal wfSettings As DimensionWorkflowSettingsTS)
        ' Only sidelites in a CustomMull opening get call-width filtering in-store. Every other
        ' window is left unchanged.
        If SharedLibraryExtensions.IsSidelite(SourceWindow.ProductType) AndAlso InStoreWF_GetCustomOpeningOption(SourceWindowset) = InStoreWF_CustomOpeningTypes.CustomMull Then
            Dim overallFrameWidth As Single = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width", -1)
            InStoreWF_CallSizeFiltering_CustomMullDoorWithSL(SourceWindow, SourceWindow.Dimensions("Call Width"), overallFrameWidth, wfSettings)
        End If
    End Sub

    ''' <summary>
    ''' Hides every call-width answer, then shows the sidelite widths that fit beside the door. The
    ''' blank answer is hidden only when exactly one width fits, because that width is then the only
    ''' valid choice. With zero fits, or two or more, the blank answer stays visible.
    ''' </summary>
    Private Sub InStoreWF_CallSizeFiltering_CustomMullDoorWithSL(ByVal sourceWindow As AWindow, ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByVal wfSettings As DimensionWorkflowSettingsTS)
        ' Both guards matter because the helper reads ParentWindowset.
        If sourceWindow Is Nothing Then Exit Sub
        If sourceWindow.ParentWindowset Is Nothing Then Exit Sub

        Dim sideliteCallWidths As AnswerList
        Dim blankAnswer As Answer = Nothing
        sideliteCallWidths = InStoreWF_GetStandardSideliteCallWidthsForCustomMull(sourceWindow, callSizeDimension, filterSize, blankAnswer, wfSettings)
        callSizeDimension.Answers.HideAllAnswers()
        For Each callWidthAnswer As Answer In sideliteCallWidths
            callWidthAnswer.Visible = True
        Next
        If blankAnswer IsNot Nothing Then
            blankAnswer.Visible = Not (sideliteCallWidths.Count <= 1 AndAlso sideliteCallWidths.Count <> 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the visible, positive call-width answers that fit in the room left beside the door,
    ''' and reports a visible blank answer through blankAnswer. The list is empty when an input is
    ''' missing, filterSize is negative, no door call width is set, or no room is left.
    ''' </summary>
    Private Function InStoreWF_GetStandardSideliteCallWidthsForCustomMull(ByVal sourceWindow As AWindow, ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByRef blankAnswer As Answer, ByVal wfSettings As DimensionWorkflowSettingsTS) As AnswerList
        Dim sideliteCount As Integer
        Dim callWidths As New AnswerList
        If sourceWindow Is Nothing Then Return callWidths
        If callSizeDimension Is Nothing Then Return callWidths
        If filterSize < 0 Then Return callWidths

        sideliteCount = SharedLibrary.GetSideliteCount(sourceWindow.ParentWindowset.ProductConfiguration)
        Dim doorCallWidth As Answer = Nothing
        Dim doorWidthDimension As Dimension
        Dim maxSideliteWidth As Single
        Dim minSideliteWidth As Single
        For Each unitWindow As AWindow In sourceWindow.ParentWindowset.Windows
            If SharedLibraryExtensions.IsDoor(unitWindow.ProductType) Then
                ' When several doors are present, the last one found supplies the call width.
                doorWidthDimension = unitWindow.Dimensions.FindByType(MeasurementTypes.CallWidth)
                If doorWidthDimension IsNot Nothing Then
                    doorCallWidth = doorWidthDimension.CurrentAnswer
                End If
            End If
        Next
        If doorCallWidth IsNot Nothing AndAlso doorCallWidth.FloatValue > 0 Then
            ' Worked example: overall frame 72, door call width 36 and two sidelites give a max
            ' width of 18. With MaxCustomMullSize 2 the min is 16, so answers 14, 16 and 18 yield
            ' 16 and 18.
            maxSideliteWidth = filterSize - doorCallWidth.FloatValue
            maxSideliteWidth /= sideliteCount
            minSideliteWidth = maxSideliteWidth - wfSettings.MaxCustomMullSize
            If maxSideliteWidth > 0 Then
                For Each callWidthAnswer As Answer In callSizeDimension.Answers
                    If callWidthAnswer.Visible Then
                        If callWidthAnswer.FloatValue > 0 Then
                            If callWidthAnswer.FloatValue >= minSideliteWidth AndAlso callWidthAnswer.FloatValue <= maxSideliteWidth Then
                                callWidths.Add(callWidthAnswer)
                            End If
                        ElseIf callWidthAnswer.IsBlankAnswer Then
                            ' blankAnswer is assigned only here, so otherwise the caller's value
                            ' is left as it was.
                            blankAnswer = callWidthAnswer
                        End If
                    End If
                Next
            End If
        End If
        Return callWidths
    End Function

    ''' <summary>
    ''' When the tip-to-tip measurement type changes, sets the dimension's TargetDimension. Width
    ''' takes priority over height. The target is the overall frame, slab or tip-to-tip dimension,
    ''' matching the new type. When neither axis was custom-entered, the target is String.Empty.
    ''' </summary>
    Private Sub InStoreWF_BeforeWindowsetDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal sourceWindowset As AWindowset)
        If NewDimension.BackendName = "TipToTip Measurement Type" Then
            ' The type is read from the new answer's backend name, so the dimension must have a
            ' current answer here.
            Dim ttType As TipToTipTypes = SharedLibrary.GetTipToTipType(NewDimension.CurrentAnswer.BackendName)
            Dim targetDimensionName As String = String.Empty
            Select Case ttType
                Case TipToTipTypes.None, TipToTipTypes.Unknown
                    If InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width) Then
                        targetDimensionName = "Overall Frame Width"
                    ElseIf InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height) Then
                        targetDimensionName = "Overall Frame Height"
                    End If
                Case TipToTipTypes.Slab
                    If InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width) Then
                        targetDimensionName = "Slab Width"
                    ElseIf InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height) Then
                        targetDimensionName = "Slab Height"
                    End If
                Case Else
                    If InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Width) Then
                        targetDimensionName = "TipToTip Width"
                    ElseIf InStoreWF_CustomEntry(sourceWindowset, MeasurementTypes.Height) Then
                        targetDimensionName = "TipToTip Height"
                    End If
            End Select
            NewDimension.TargetDimension = targetDimensionName
        End If
    End Sub

End Class
