Imports WeltaRia

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Window Filtering"
#Region "Standard Workflow"

    ''' <summary>
    ''' Sets the visibility of dimensions based on the tip to tip entered and whether
    ''' the dimensions that drive tip to tips are custom or not
    ''' </summary>
    ''' <param name="SourceWindowset">A AWindowset</param>
    ''' <param name="SourceWindow">A AWindow</param>
    ''' <remarks></remarks>
    Protected Overridable Sub VendorWF_StandardWindowDimensionFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
        Dim dimensionFilterResults As Boolean = False

        Dim excludedFilteredDimensions As New List(Of String)

        Dim tipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(SourceWindowset.Dimensions)
        Dim showTipToTips As Boolean = tipToTipType <> TipToTipTypes.QADefined

        Dim window As AWindow
        Dim currentDimension As Dimension = Nothing
        Dim frameWidth, frameHeight As Dimension
        Dim customWindowDimensions As Dictionary(Of Dimension, Boolean)
        Dim dimensionSizeValue As Single

        'Get list of all visible dimensions.  After we do the filtering we will use this list to reset those dimensions
        'to visible
        For Each currentDimension In SourceWindow.Dimensions
            ' The list starts as every currently visible name. The steps below only remove the
            ' frame names from it or add them back for QuadA.
            If currentDimension.Visible = True Then
                excludedFilteredDimensions.Add(currentDimension.BackendName)
            End If
        Next currentDimension

        'Get visibility for Frame Widths
        dimensionFilterResults = (showTipToTips = True)
        ' Frame Width stays visible only when tip-to-tips are shown (the type is not QADefined)
        ' and the window's frame width answer is custom.
        If dimensionFilterResults Then
            dimensionFilterResults = SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindow.Dimensions.FindByType(MeasurementTypes.FrameWidth))
        End If

        If dimensionFilterResults = False Then
            excludedFilteredDimensions.Remove("Frame Width")
        End If

        dimensionFilterResults = (showTipToTips = True)
        If dimensionFilterResults Then
            dimensionFilterResults = SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindow.Dimensions.FindByType(MeasurementTypes.FrameHeight))
        End If

        If dimensionFilterResults = False Then
            excludedFilteredDimensions.Remove("Frame Height")
        End If

        'NCS-2272  QAs should see overall frame that gets imported 
        If SourceWindowset.ProductConfiguration = ProductConfigurations.QuadA Then
            ' For QuadA, Frame Width is always kept, even if it was hidden on entry. Frame Height
            ' is kept only when the windowset's frame height answer is custom, not the window's.
            If excludedFilteredDimensions.Contains("Frame Width") = False Then
                excludedFilteredDimensions.Add("Frame Width")
            End If
            If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindowset.Dimensions.FindByType(MeasurementTypes.FrameHeight)) AndAlso excludedFilteredDimensions.Contains("Frame Height") = False Then
                excludedFilteredDimensions.Add("Frame Height")
            End If
        End If

        'Set dimension visiblity
        For Each currentDimension In SourceWindow.Dimensions
            currentDimension.Visible = excludedFilteredDimensions.Contains(currentDimension.BackendName)
        Next currentDimension

        'Handle setting the LOCKED dimension status
        'If the window has 1 or more windows that are custom then we allow them to edit the overall frame
        'If the overall width has value that should be passed to each
        'individual window so they sum to this value.  If the window was originally filled to a size
        'then we keep the overall width locked.

        'NCS-2731
        'For Bypass workflow, get an error when no window is custom
        If SourceWindowset.ProductConfiguration <> ProductConfigurations.QuadA Then
            customWindowDimensions = New Dictionary(Of Dimension, Boolean)

            For Each window In SourceWindowset.Windows
                'Make sure window has a custom frame width
                If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(window.Dimensions.FindByType(MeasurementTypes.FrameWidth)) Then
                    ' Entries are the WindowWidth dimensions of windows whose FrameWidth answer is
                    ' custom. Keying by the dimension object keeps one entry per dimension.
                    frameWidth = window.Dimensions.FindByType(MeasurementTypes.WindowWidth)
                    If frameWidth IsNot Nothing Then
                        If customWindowDimensions.ContainsKey(frameWidth) = False Then
                            customWindowDimensions.Add(frameWidth, True)
                        End If
                    End If
                End If
            Next window

            dimensionSizeValue = SourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)

            'Handle WindowWidth
            For Each currentDimension In customWindowDimensions.Keys
                ' A lock needs a positive desired width and exactly one window with a custom frame
                ' width, so that one width must take the whole desired width. With two or more the
                ' split stays editable. A missing Desired Width reads as -1 and leaves the widths
                ' unlocked.
                currentDimension.Locked = dimensionSizeValue > 0 AndAlso customWindowDimensions.Count < 2
            Next currentDimension

        End If

        DimensionWF_SplitDoorSLDimension(SourceWindowset, SourceWindow, MeasurementTypes.FrameWidth)

        ' A set counts as simple when it has one window with a valid configuration. It also counts
        ' when it has a custom call height with a positive desired height and is one window high.
        Dim simpleConfiguration As Boolean = (SourceWindowset.Windows.Count = 1 AndAlso Me.VendorWF_ConfigurationValid(SourceWindowset) = True)
        If simpleConfiguration = False Then
            simpleConfiguration = (SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindow.Dimensions("Call Height")) AndAlso SourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1) > 0 AndAlso SourceWindowset.NumberHigh = 1)
        End If

        'Handle dimension locked status based on if anything can control the rough opening
        frameHeight = SourceWindow.Dimensions("Frame Height")
        If frameHeight Is Nothing Then Exit Sub

        ' This only ever locks Frame Height. A Frame Height locked earlier is not unlocked here.
        If simpleConfiguration Then
            frameHeight.Locked = simpleConfiguration
        End If

    End Sub

#End Region

#End Region

#Region "Filling Windows"

    Private Sub VendorWF_FillWindows(ByVal sourceWindowset As AWindowset, ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim DimensionList As New Dictionary(Of String, Dimension)
        Dim resetDimensions As Boolean = True
        Dim tipToTipType As TipToTipTypes
        Dim sourceDimension As Dimension = Nothing
        Dim index As Integer = 0
        Dim offsets As OffsetSettings

        'Start the code for case number 00020130
        'Check to see if user entered tip to tip information.  If yes we will run it through the dimension engine instead of just setting these values
        Dim dimensionName As String = String.Empty

        'Get the dimensions we need for setting backwards counts, if none of them is visible then we reset them since they are no longer vaild
        'If we have at least one visible we keep them all assuming the QA wants those values
        For index = 0 To 3
            dimensionName = String.Empty
            Select Case index
                Case 0
                    dimensionName = "Desired Width"
                Case 1
                    dimensionName = "Desired Height"
                Case 2
                    dimensionName = "Desired TipToTip Width"
                Case 3
                    dimensionName = "Desired TipToTip Height"
            End Select

            sourceDimension = sourceWindowset.Dimensions(dimensionName)
            If sourceDimension IsNot Nothing AndAlso DimensionList.ContainsKey(dimensionName) = False Then
                DimensionList.Add(dimensionName, sourceDimension)

                ' One visible desired or tip-to-tip dimension keeps all four values. They are
                ' reset only when none of them is visible.
                If resetDimensions AndAlso sourceDimension.Visible Then
                    resetDimensions = False
                End If
            End If
        Next index

        If resetDimensions Then
            For Each sourceDimension In DimensionList.Values
                If sourceDimension IsNot Nothing Then
                    ' -1 fails every "> 0" check further on, so a reset value is treated as not
                    ' entered.
                    sourceDimension.Value = -1
                End If
            Next sourceDimension
        End If

        tipToTipType = SharedLibrary.GetTipToTipType(sourceWindowset)
        'NCS-3150
        'apply the tip to tip dimension engine to the window and window set
        If (Not tipToTipType = TipToTipTypes.NoTipToTip) And (Not tipToTipType = TipToTipTypes.TipToTipFromInventory) Then
            ' The tip-to-tip engine runs before unit sizes are set, so the sizing below sees its
            ' results. It is skipped for NoTipToTip and TipToTipFromInventory.
            VendorWF_TipToTipUserEnteredDimensionLogic(sourceWindowset, tipToTipType)
        End If

        If sourceWindowset.Windows.Count = 1 Then
            For Each w As AWindow In sourceWindowset.Windows
                offsets = New OffsetSettings()
                ' The tip-to-tip type is read again after the engine above has run. Offsets keep
                ' their defaults unless the type is QADefined.
                If SharedLibrary.GetTipToTipType(sourceWindowset) = TipToTipTypes.QADefined Then
                    offsets = SharedLibrary.QnAHelpers.DoorVendorWF_GetQADimensionOffsets(w)
                End If
                'Note: this calls the TipToTipDimension Engine within it here
                Me.DimensionWF_SetUnitSizeFromDesiredSize(w, sourceWindowset, offsets)

            Next w
        Else
            VendorWF_FillWindowsMultiWindow(sourceWindowset)

        End If

        'Code to adjust the overall frame sizes on the windowgroup so we differentiate between overall rough opening and the 
        'overall frame opening
        VendorWF_UpdateWindowGroupDimensions(sourceWindowset.ParentWindowGroup)

    End Sub

    ''' <summary>
    ''' Determines whether or not the dimension should be set from the desired size
    ''' </summary>
    ''' <param name="sourceDimension">Dimension reference to a dimension</param>
    ''' <returns>Boolean: True or False</returns>
    ''' <remarks></remarks>
    Private Function VendorWF_SetSizeFromDesired(ByVal sourceDimension As Dimension) As Boolean
        Dim setSize As Boolean = SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(sourceDimension)
        Dim visibleCount As Integer = -1

        If setSize = False AndAlso sourceDimension IsNot Nothing Then
            'If we do not have a custom answer and no answers are visible then we set the size from the desired size
            visibleCount = sourceDimension.Answers.VisibleAnswerCount()
            ' Without a custom answer, the desired size is used only when the dimension offers no
            ' visible answer to pick.
            setSize = (visibleCount = 0)
        End If

        Return setSize

    End Function

    ''' <summary>
    ''' Takes a list of windows and checks to see if we should set a given dimension's value based on if
    ''' the custom dimension has a value
    ''' </summary>
    ''' <param name="sourceWindowset">AWindowset reference</param>
    ''' <param name="sourceDimensionName">String name of the dimension</param>
    ''' <param name="allDimensions">Booolean value if we should check all dimensions or just any</param>
    ''' <returns>Boolean: True or False</returns>
    ''' <remarks></remarks>
    Private Function VendorWF_SetSizeFromDesired(ByVal sourceWindowset As AWindowset, ByVal sourceDimensionName As String, ByVal allDimensions As Boolean) As Boolean
        If sourceWindowset Is Nothing Then Return False

        Dim setSize As Boolean = False
        Dim allSetSize As Boolean = True
        Dim custom As Boolean = False

        For Each window As AWindow In sourceWindowset.Windows
            custom = VendorWF_SetSizeFromDesired(window.Dimensions(sourceDimensionName))

            setSize = setSize OrElse custom
            allSetSize = allSetSize AndAlso custom
        Next window

        ' With no windows, the any form returns False and the all form returns True.
        If allDimensions Then
            Return allSetSize
        End If

        Return setSize

    End Function

    ''' <summary>
    ''' Sets the sizes for a windows window set given desired size and tip to tip workflow types.
    ''' </summary>
    ''' <param name="sourceWindowset">AWindowset</param>
    ''' <remarks></remarks>
    Private Sub VendorWF_FillWindowsMultiWindow(ByVal sourceWindowset As AWindowset)
        Dim desiredWidth As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)
        Dim desiredHeight As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)

        ' When the windowset call sizes are in use, the decision comes from the overall call
        ' dimension instead of each window's call dimension.
        Dim customMull As Boolean = SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(sourceWindowset)
        Dim scaleValue As Single

        Dim setSize As Boolean = False

        '----------------------------
        'Set unit widths
        If customMull = False Then
            setSize = VendorWF_SetSizeFromDesired(sourceWindowset, "Call Width", False)
        Else
            setSize = VendorWF_SetSizeFromDesired(sourceWindowset.Dimensions("Overall Call Width"))
        End If

        If setSize AndAlso desiredWidth > 0 Then
            scaleValue = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width", -1)
            ' The change is recorded only when the overall frame differs exactly from the desired
            ' size, so an equal value records no change.
            If desiredWidth <> scaleValue Then
                sourceWindowset.TrackDimensionChange(sourceWindowset.Dimensions("Overall Frame Width"), desiredWidth, AnsweredBy.DesiredSize)
            End If
        End If

        '----------------------------
        'Set unit heights
        If customMull = False Then
            setSize = VendorWF_SetSizeFromDesired(sourceWindowset, "Call Height", False)
        Else
            setSize = VendorWF_SetSizeFromDesired(sourceWindowset.Dimensions("Overall Call Height"))
        End If

        If setSize AndAlso desiredHeight > 0 Then
            scaleValue = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height", -1)
            If desiredHeight <> scaleValue Then
                sourceWindowset.TrackDimensionChange(sourceWindowset.Dimensions("Overall Frame Height"), desiredHeight, AnsweredBy.DesiredSize)
            End If
        End If

        'Handle setting mull sizes
        'Air Vent has a different layout then other window products.  It is drawn vertically whereas other product lines
        'are draw horizontally and mull controls the Y axis whereas other windows mull controls the X axis
        Dim frameRatio As Dimension
        Dim setEvenSplit As Boolean
        Dim wsFrameWidth, wsFrameSize, wsSiderailFrameSize As Single
        If sourceWindowset.ProductConfiguration = ProductConfigurations.QuadA Then
            frameRatio = sourceWindowset.Dimensions("Unit Frame Ratio")
            ' The split runs only when the ratio has a non-blank answer and a value above 0.
            If frameRatio IsNot Nothing AndAlso frameRatio.CurrentAnswer IsNot Nothing AndAlso frameRatio.CurrentAnswer.IsBlankAnswer = False AndAlso frameRatio.Value > 0 Then
                'MT-331 - VentEvenSplit
                setEvenSplit = frameRatio.CurrentAnswer.BackendName = "Even Split"
                'Get the current Overall Frame width.
                wsFrameWidth = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width", -1)

                'NCS-9213
                'Get the total size of all mulls
                Dim totalMullValue As Single = 0.0F
                If wsFrameWidth > 0 Then
                    For Each windowInWS As AWindow In sourceWindowset.Windows
                        Dim currentRightMullValue As Single = Single.MinValue
                        ' Per window, only the widest right mull that also belongs to this
                        ' windowset counts. Single.MinValue marks a window with none, which then
                        ' adds nothing. An overall width of 100 with two mulls of 1 leaves 98 to
                        ' split.
                        For Each rightMull As Mull In windowInWS.RightMulls
                            If sourceWindowset.mulls.Contains(rightMull) Then
                                currentRightMullValue = Math.Max(currentRightMullValue, rightMull.Value)
                            End If
                        Next rightMull
                        'ADD to total Size
                        If currentRightMullValue > Single.MinValue Then
                            totalMullValue += currentRightMullValue
                        End If
                    Next
                    wsFrameWidth -= totalMullValue
                    'NCS-9318
                    'If "Even Split" is selected in Frame ratio,then ignore remaining frame width 
                    If setEvenSplit Then
                        For Each window As AWindow In sourceWindowset.Windows
                            ' Even split ignores the ratio value: 98 over two windows gives 49
                            ' each.
                            window.Dimensions.SetDimensionValue("Frame Width", wsFrameWidth / sourceWindowset.Windows.Count)
                        Next
                    Else
                        ' A ratio of 0.5 or more leaves every frame width unchanged.
                        If frameRatio.CurrentAnswer.FloatValue < 0.5 Then
                            'NCS - 87
                            'Calculations for Overall Frame Split ratio change (Air Vent) 
                            'Calculate current wsSiderailFrameSize as a % of current frame width
                            wsSiderailFrameSize = wsFrameWidth * frameRatio.CurrentAnswer.FloatValue

                            'OK, calculate the current windows frame size as remaining frame width 
                            wsFrameSize = wsFrameWidth - (2 * wsSiderailFrameSize)

                            ' The count excludes the two end windows, so the remainder is divided
                            ' only when inner windows exist.
                            If sourceWindowset.Windows.Count > 2 Then wsFrameSize /= (sourceWindowset.Windows.Count - 2)

                            'Set the new frame size on all windows in the windowset: to outer windows and inner siderail widths
                            For windowIndex = 0 To sourceWindowset.Windows.Count - 1
                                Dim w As AWindow = sourceWindowset.Windows.Item(windowIndex)
                                If windowIndex = 0 OrElse windowIndex = sourceWindowset.Windows.Count - 1 Then
                                    'End windows of the windowset - set to end window frame width
                                    w.Dimensions.SetDimensionValue("Frame Width", wsSiderailFrameSize)
                                Else
                                    'Center windows of the windowset - set to inner siderail width
                                    w.Dimensions.SetDimensionValue("Frame Width", wsFrameSize)
                                End If
                            Next

                            'NCS-87
                            '=================================================================================================
                        End If
                    End If
                End If
            End If

        Else
            For Each window As AWindow In sourceWindowset.Windows
                SyncCallSizeToFrameSize(window)

                'This will get the call size dimension on the window and if the user has filled a standard answer on the Callwidth, makes sure to set it with sticky locked
                Dim curCallSizeDimension As Dimension = Nothing

                curCallSizeDimension = window.Dimensions("Call Width")
                If curCallSizeDimension IsNot Nothing AndAlso curCallSizeDimension.CurrentAnswer IsNot Nothing AndAlso curCallSizeDimension.CurrentAnswer.IsBlankAnswer = False Then
                    If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(curCallSizeDimension.CurrentAnswer) = False Then
                        ' A standard, non-blank call width answer marks the width sticky. Nothing
                        ' here clears that flag.
                        window.StickyWidth = True
                    End If
                End If

                curCallSizeDimension = window.Dimensions("Call Height")
                If desiredHeight > 0 AndAlso curCallSizeDimension IsNot Nothing AndAlso curCallSizeDimension.CurrentAnswer IsNot Nothing AndAlso curCallSizeDimension.CurrentAnswer.IsBlankAnswer = False Then
                    ' A custom call height with a positive desired height sets the frame height to
                    ' the desired height, recorded as answered by desired size.
                    If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(curCallSizeDimension.CurrentAnswer) Then
                        window.TrackDimensionChange(window.Dimensions("Frame Height"), desiredHeight, AnsweredBy.DesiredSize)

                    End If
                End If

            Next window


            '------------------------------------------------------------------------
            'NCS-7719: Am / Fr Version 17C B.02 Show current override mull size in the unit area if it had been manually changed. 
            'Add Condition to set Mull size for Door products
            If sourceWindowset.ProductType.IsDoorOrSidelite Then
                Dim totalDoorWidth As Single = 0
                Dim customizedMullSize As Boolean = False
                Dim autoCutDown As Boolean = False
                For Each window As AWindow In sourceWindowset.Windows
                    Dim CallWidthDimension As Dimension = window.Dimensions("Call Width")
                    If CallWidthDimension IsNot Nothing Then
                        ' A custom mull answer counts the size of its standard counterpart. A Cut
                        ' Down-97 answer only flags cut-down and adds nothing. Any other positive
                        ' value is added as is.
                        Dim standardCallWidthAnswer As Answer = SharedLibrary.QnAHelpers.GetStandardCallSizeAnswerForCustomMullCallSizeAnswer(CallWidthDimension)
                        'Check if callWidth is set to Custom and having Nominal size, only then set its CustomizedMullSize flag to TRUE else FALSE.
                        If standardCallWidthAnswer IsNot Nothing AndAlso SharedLibrary.QnAHelpers.CustomMullCallSizeAnswer(CallWidthDimension) Then
                            customizedMullSize = True
                            totalDoorWidth += standardCallWidthAnswer.FloatValue
                            'Include Cut Down answer to call size calculation only if other window Answers are not customised
                        ElseIf CallWidthDimension.CurrentAnswerBackendName = "Cut Down-97" Then
                            autoCutDown = True
                        ElseIf CallWidthDimension.Value > 0 Then
                            totalDoorWidth += CallWidthDimension.Value
                        End If
                    End If
                Next
                'In case of 36" Exterior door need Automatically Calculated Mullsizes,if any one 32Nom (customized Mull size)-it will applicable to all Windows.
                If customizedMullSize AndAlso desiredWidth > 0 AndAlso totalDoorWidth > 0 AndAlso totalDoorWidth <> desiredWidth Then
                    Dim newMullSize As Single = desiredWidth - totalDoorWidth
                    For Each mullToUpdate As Mull In sourceWindowset.mulls
                        mullToUpdate.Value = newMullSize / sourceWindowset.mulls.Count
                        mullToUpdate.MullValueAnsweredBy = AnsweredBy.DesiredSize
                        mullToUpdate.Locked = True
                    Next

                Else
                    If autoCutDown AndAlso desiredWidth > 0 AndAlso totalDoorWidth > 0 AndAlso totalDoorWidth <> desiredWidth Then
                        totalDoorWidth = GetConfiguredSizeForCutDownCallSize(sourceWindowset)
                        ' The total is replaced by the configured size here, and the difference is
                        ' how much must be taken off. Nothing happens unless that amount is above
                        ' 0.
                        Dim mullSizeForCutDown As Single = totalDoorWidth - desiredWidth
                        If mullSizeForCutDown > 0 Then
                            Dim SideliteList As New List(Of AWindow)
                            For Each CutDownWindow As AWindow In sourceWindowset.Windows
                                ' Sidelites are found by the product type's name containing
                                ' "Sidelite".
                                If CutDownWindow.ProductType.ToString.Contains("Sidelite") Then
                                    SideliteList.Add(CutDownWindow)
                                End If
                            Next
                            Dim totalMullSizeSetOnCutDownLites As Single = 0.0F
                            For Each cutDownLite As AWindow In SideliteList
                                ' Each sidelite takes an equal share, capped at its maximum
                                ' cut-down. With 4 to remove over two sidelites and a cap of 1.5,
                                ' each takes 1.5 and 1 is left for the other windows.
                                Dim mullSizeForThisLite As Single = mullSizeForCutDown / SideliteList.Count
                                If mullSizeForThisLite > GetMaxCutDown(cutDownLite) Then
                                    mullSizeForThisLite = GetMaxCutDown(cutDownLite)
                                End If
                                Dim StandardCallSize As Answer = GetStandardCallSizeAnswerForCutDown(sourceWindowset)
                                If StandardCallSize IsNot Nothing Then
                                    cutDownLite.Width = StandardCallSize.FloatValue - mullSizeForThisLite
                                End If
                                totalMullSizeSetOnCutDownLites += mullSizeForThisLite
                            Next
                            Dim remainingMullSize As Single = mullSizeForCutDown - totalMullSizeSetOnCutDownLites
                            If remainingMullSize > 0 Then
                                'calculate each Window Width
                                Dim mullSizeForEachWindow As Single = remainingMullSize / (sourceWindowset.Windows.Count() - SideliteList.Count)
                                For Each w As AWindow In sourceWindowset.Windows
                                    If SideliteList.Contains(w) = False Then
                                        Dim mullSizeForThisWindow As Single = mullSizeForEachWindow
                                        Dim maxCutDownForThisWindow As Single = GetMaxCutDown(w)
                                        If mullSizeForEachWindow > maxCutDownForThisWindow Then
                                            mullSizeForThisWindow = maxCutDownForThisWindow
                                        End If
                                        ' These widths start from each window's own Call Width
                                        ' rather than from a standard answer.
                                        w.Width = w.Dimensions.GetDimensionValue("Call Width") - mullSizeForThisWindow
                                    End If
                                Next
                            End If
                        End If
                    Else
                        'Manually changing windows to make it Auto mode or mullsize entered wrong also updating mullsize to Automatic mode or making original mullsize.
                        For Each mullToUpdate As Mull In sourceWindowset.mulls
                            mullToUpdate.Value = 0
                            mullToUpdate.MullValueAnsweredBy = AnsweredBy.DesiredSize
                            mullToUpdate.Locked = False
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub VendorWF_UpdateWindowGroupDimensions(sourceWindowGroup As AWindowGroup)
        'Set the windowgroup size fields correctly.  There a bunch of code to set these values once a window is moved or filled and it doesn't
        'work correctly.  So the simplest way is to get the new area and set the correct values.
        If sourceWindowGroup Is Nothing = False Then
            ' The minimum starts at Single.MaxValue and the maximum at 0. With no windows the
            ' computed width goes negative, so the update below is skipped.
            Dim minX As Single = Single.MaxValue
            Dim minY As Single = Single.MaxValue
            Dim maxX As Single = 0
            Dim maxY As Single = 0
            Dim windowSet As AWindowset

            For Each windowSet In sourceWindowGroup.WindowSets
                'Get the minimum start points
                'Get the maximum start plus dimensions
                For Each window As AWindow In windowSet.Windows
                    minX = Math.Min(minX, window.StartX)
                    minY = Math.Min(minY, window.StartY)
                    ' The group size is the bounding box of every window in every windowset:
                    ' windows at X 0 with width 36 and at X 37 with width 24 give 61.
                    maxX = Math.Max(maxX, window.StartX + window.Width)
                    maxY = Math.Max(maxY, window.StartY + window.Height)
                Next
            Next

            'Take the minimum start and subtract it from the maxmimum start plus dimensions
            maxX -= minX
            maxY -= minY
            If maxX > 0 AndAlso maxY > 0 Then
                'Update the windowgroup values and the overall window group dimensions.  Use code from here that handles the red alert rough opening
                'dimension since we want the first windowset used in determining the values here since replacement walls can offset things for the overall
                ' size but not the window set roughopening size
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindowGroup.Dimensions.FindByType(MeasurementTypes.WindowWidth), maxX)
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindowGroup.Dimensions.FindByType(MeasurementTypes.WindowHeight), maxY)

                Dim offsets As OffsetSettings
                ' Offsets come from the first windowset only. A window had to be found to get
                ' here, so that windowset exists.
                offsets = GetTipToTipOffsets(sourceWindowGroup.WindowSets(0), TipToTipTypes.Overall)
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindowGroup.Dimensions("Rough Opening Width Display Only"), maxX + CSng(offsets.WidthOffset))
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindowGroup.Dimensions("Rough Opening Height Display Only"), maxY + CSng(offsets.HeightOffset))
            End If
        End If
    End Sub

#End Region
#Region "Called Size Filtering"
    ''Ported from vsa_Shared_Operational

    Private Sub VendorWF_CallSizeFiltering(ByVal sourceWindow As AWindow, ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByVal wfSettings As DimensionWorkflowSettingsTS)
        If sourceWindow Is Nothing OrElse callSizeDimension Is Nothing OrElse sourceWindow.ParentWindowset Is Nothing Then Exit Sub

        Dim handled As Boolean = False

        'Doors work different then other window products so the multiwindow logic is handled downstream from here
        If sourceWindow.ParentWindowset.Windows.Count() > 1 Then
            If sourceWindow.ProductType.IsDoorOrSidelite Then
                If callSizeDimension.MeasurementKind = MeasurementTypes.FrameWidth Then
                    If filterSize > 0 Then
                        Call VendorWF_CallSizeFiltering_DoorWithSidelites(sourceWindow, callSizeDimension, filterSize, wfSettings)
                        handled = True
                    Else
                        'Hide the custom mull size in the dropdown as the answer when going from 1 window to n is removed
                        Dim cwDimension As Dimension = sourceWindow.Dimensions("Call Width")
                        Dim customMullSize As Answer = Nothing
                        If cwDimension IsNot Nothing Then customMullSize = cwDimension.Answers("Custom Mull-98")
                        If customMullSize IsNot Nothing Then customMullSize.Visible = False
                    End If
                End If
            Else
                If filterSize > 0 Then
                    ' A width filter applies only to sets more than one wide, and a height filter
                    ' only to sets more than one high. Any other case falls through to the simple
                    ' filter.
                    If sourceWindow.ParentWindowset.NumberWide > 1 AndAlso callSizeDimension.MeasurementKind = MeasurementTypes.FrameWidth Then
                        VendorWF_CallSizeFiltering_MultiWindowWS(sourceWindow, callSizeDimension, filterSize)
                        handled = True
                    ElseIf sourceWindow.ParentWindowset.NumberHigh > 1 AndAlso callSizeDimension.MeasurementKind = MeasurementTypes.FrameHeight Then
                        VendorWF_CallSizeFiltering_MultiWindowWS(sourceWindow, callSizeDimension, filterSize)
                        handled = True
                    End If

                End If
            End If
        End If

        If handled = False Then
            If filterSize > 0 Then
                'We have multiple answers showing so we want to keep the same answer showing that is closes to the value for the masterno question entered
                Call VendorWF_CallSizeFiltering_Simple(callSizeDimension, filterSize, wfSettings)
            End If
        End If

    End Sub

    Private Sub VendorWF_CallSizeFiltering_Simple(ByVal callSizeDimension As Dimension, ByVal filterSize As Single, ByVal wfSettings As DimensionWorkflowSettingsTS)
        If filterSize <= 0 Then Exit Sub
        Dim sortedAnswers As New SortedDictionary(Of Single, Answer)
        Dim startSizeAnswer As Single
        Dim endSizeAnswer As Single
        Dim callSizeAnswer As Answer
        Dim setAnswerValue As Single

        'Setup the list of answers that we need to move through in numerical order so we can unhide them all except for the answer we want
        For Each callSizeAnswer In callSizeDimension.Answers.GetVisibleAnswers
            ' Answers of 0 or less are never touched. For repeated values only the first visible
            ' answer goes into the dictionary, so later duplicates keep their visibility.
            If callSizeAnswer.FloatValue > 0 AndAlso sortedAnswers.ContainsKey(callSizeAnswer.FloatValue) = False Then
                sortedAnswers.Add(callSizeAnswer.FloatValue, callSizeAnswer)
            End If
        Next callSizeAnswer

        startSizeAnswer = -1
        endSizeAnswer = -1
        For Each setAnswerValue In sortedAnswers.Keys
            sortedAnswers(setAnswerValue).Visible = False
            ' Answers are walked in ascending order and every one is hidden first. startSizeAnswer
            ' ends as the largest value not above filterSize. With 30, 32 and 34 and a filter of
            ' 33, startSizeAnswer is 32 and endSizeAnswer is 34.
            If startSizeAnswer < 0 OrElse endSizeAnswer < 0 Then
                If setAnswerValue <= filterSize Then
                    startSizeAnswer = setAnswerValue
                ElseIf endSizeAnswer < 0 Then
                    endSizeAnswer = setAnswerValue
                End If
            End If
        Next setAnswerValue

        ' At most one answer is made visible again, and an answer at or below filterSize wins over
        ' one above it.
        If startSizeAnswer > 0 Then
            sortedAnswers(startSizeAnswer).Visible = True
            'NCS-46674 - 1 Wide Simple Door - Generate PK & designator with Desired Size tolerance.
            If wfSettings.ApplyDesiredSizeTolerenceTo1Wide Then
                ' With the tolerance setting on, the picked answer stays visible only when the
                ' validation returns 0, so the dimension can end with no sized answer visible.
                sortedAnswers(startSizeAnswer).Visible = (SharedLibrary.DesiredSizeToleranceValidation(filterSize, startSizeAnswer, wfSettings.DesiredSizeTolerance) = 0)
            End If
        ElseIf endSizeAnswer > 0 Then
            sortedAnswers(endSizeAnswer).Visible = True
            'NCS-46674 - 1 Wide Simple Door - Generate PK & designator with Desired Size tolerance.
            If wfSettings.ApplyDesiredSizeTolerenceTo1Wide Then
                sortedAnswers(endSizeAnswer).Visible = (SharedLibrary.DesiredSizeToleranceValidation(filterSize, endSizeAnswer, wfSettings.DesiredSizeTolerance) = 0)
            End If
        End If

    End Sub

    Private Sub VendorWF_CallSizeFiltering_MultiWindowWS(ByVal sourceWindow As AWindow, ByVal callSizeDimension As Dimension, ByVal filterSize As Single)
        If sourceWindow Is Nothing OrElse callSizeDimension Is Nothing Then Exit Sub

        Dim callSizeAnswer As Answer
        For Each callSizeAnswer In callSizeDimension.Answers.GetVisibleAnswers
            ' Blank answers and answers of 0 or less keep their current visibility.
            If callSizeAnswer.IsBlankAnswer = False AndAlso callSizeAnswer.FloatValue > 0 Then
                ' Only answers that are already visible are visited, so this can hide but never
                ' unhide. An answer equal to filterSize is hidden too: with a filter of 36, 36 is
                ' hidden and 35.5 stays.
                callSizeAnswer.Visible = callSizeAnswer.FloatValue < filterSize
            End If
        Next callSizeAnswer

    End Sub

#End Region

End Class
