Imports WeltaRia
Imports System.Drawing.Drawing2D

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Standard Mull Sizes "
    ''' <summary>
    ''' Recursive search for one standard mull size that every mull in the windowset can share. It
    ''' tries a value first, then an option, then a type. The used lists carry state across the
    ''' recursive calls. ws.mulls must not be empty, because the first mull is read without a check.
    ''' Returns True once a shared value has been applied to all mulls.
    ''' </summary>
    Public Overridable Function ApplyNextStandardMull(ByVal ws As WeltaRia.AWindowset, _
                                                        ByVal usedMullTypes As List(Of WeltaRia.MullTypes), _
                                                        ByVal usedMullOptions As List(Of Integer), _
                                                        ByVal usedAnswers As List(Of Guid), _
                                                        ByRef typeAllowingCustom As WeltaRia.MullTypes, _
                                                        ByRef optionAllowingCustom As Integer, _
                                                        ByVal maxTotalMullWidth As Single) As Boolean

        Dim firstMull As WeltaRia.Mull = ws.mulls(0)
        Dim currentMull As New MullHelper(firstMull, ws.ParentWindowGroup)
        ' The upper bound is Count - 2, so this holds every mull except the first. With a single
        ' mull the array is empty, and every candidate then passes the shared checks below.
        Dim otherMulls(ws.mulls.Count - 2) As MullHelper

        For idx As Integer = 1 To ws.mulls.Count - 1
            otherMulls(idx - 1) = New MullHelper(ws.mulls(idx), ws.ParentWindowGroup)
        Next

        'Determine what values to allow mulls to have when looking for a standard size to apply.  
        'We don't want to look for values or options that we jump down from.

        If usedMullTypes.Count = 0 Then
            'We start at the first mull in the windowset, so assume that the first mull is registered as having used its type, value, and option.
            If Not firstMull.CurrentAnswer Is Nothing Then usedAnswers.Add(firstMull.CurrentAnswer.ID)
            If Not firstMull.SelectedMullOption Is Nothing Then usedMullOptions.Add(firstMull.SelectedMullOption.MullID)
            usedMullTypes.Add(firstMull.MullType)
        End If

        '... and track whether any mull has had its custom mull width used.
        If typeAllowingCustom = 0 AndAlso firstMull.AllowsCustomValue AndAlso firstMull.MullType <> 0 Then
            typeAllowingCustom = firstMull.MullType
            If Not firstMull.SelectedMullOption Is Nothing Then optionAllowingCustom = firstMull.SelectedMullOption.MullID
        End If

        'Look for a standard mull width that is next largest whose corresponding mull size option is present in all mulls.  If
        'not, look for the next largest standard mull width whose corresponding mull size option is present in only this mull.

        Dim exactFitValue As WeltaRia.MullAnswer = Nothing
        ' The first answer that passes is taken, so the order of GetAllowedValueAnswers decides
        ' which size counts as next.
        For Each ma As WeltaRia.MullAnswer In currentMull.GetAllowedValueAnswers()
            If Not usedAnswers.Contains(ma.ID) Then
                ' Marked as used before the width and sharing checks, so a rejected value is not
                ' tried again by the recursive calls.
                usedAnswers.Add(ma.ID)
                ' The candidate is rejected unless all mulls at that width fit the limit. For
                ' example, 3 mulls at 1.5 need a maxTotalMullWidth of at least 4.5.
                If maxTotalMullWidth >= ma.FloatValue * ws.mulls.Count Then

                    Dim allMullsShowValue As Boolean = True
                    For Each otherMull As MullHelper In otherMulls
                        Dim thisMullHasValue As Boolean = False
                        ' Only the first answer with a matching ID counts. If that match is
                        ' hidden, the search stops and the mull is treated as lacking the value.
                        For Each answer As WeltaRia.MullAnswer In otherMull.Mull.Answers
                            If answer.ID = ma.ID Then
                                If answer.Visible Then
                                    thisMullHasValue = True
                                    Exit For
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                        If Not thisMullHasValue Then
                            allMullsShowValue = False
                            Exit For
                        End If
                    Next

                    If allMullsShowValue Then
                        exactFitValue = ma
                        Exit For
                    End If

                End If
            End If
        Next

        If exactFitValue IsNot Nothing Then
            'All mulls can use this value and, therefore, this value can replace the current values.
            ApplyMullStandardWidth(ws, exactFitValue)
            Return True
        End If

        'Try to find the next larger size value that all mulls can use.

        'Look for a standard mull option that is next largest and that is present in all mulls.  If
        'not, look for the next largest standard mull option that is available in only this mull.

        Dim exactFitOption As WeltaRia.MullOption = Nothing
        ' Options are only searched when the extended mull database structure is on; otherwise the
        ' search goes straight to types.
        If ws.ParadigmPlusAppConfig.UseExtendedMullDatabaseStructure Then
            'Get the current mulls' options.

            For Each curMullOption As WeltaRia.MullOption In currentMull.GetAllowedMullOptions()
                If Not usedMullOptions.Contains(curMullOption.MullID) Then
                    usedMullOptions.Add(curMullOption.MullID)

                    Dim allMullsShowOption As Boolean = True
                    For Each otherMull As MullHelper In otherMulls
                        Dim thisMullHasOption As Boolean = False
                        For Each mullOption As WeltaRia.MullOption In otherMull.Mull.MullOptions
                            If mullOption.MullID = curMullOption.MullID Then
                                If mullOption.IsViewable() Then
                                    thisMullHasOption = True
                                    Exit For
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                        If Not thisMullHasOption Then
                            allMullsShowOption = False
                            Exit For
                        End If
                    Next

                    If allMullsShowOption Then
                        exactFitOption = curMullOption
                        Exit For
                    End If

                End If
            Next

        End If

        'Determine whether the exactFitOption or exactFitStandardSize needs to be applied.
        If exactFitOption IsNot Nothing Then
            ApplyMullOption(ws, exactFitOption.MullID)
            ' Cleared so that values rejected under the previous option can be tried again under
            ' the new one.
            usedAnswers.Clear()
            ' This ends because usedMullOptions only grows until a type change, and usedMullTypes
            ' never shrinks.
            Return ApplyNextStandardMull(ws, usedMullTypes, usedMullOptions, usedAnswers, typeAllowingCustom, optionAllowingCustom, maxTotalMullWidth)
        End If

        'Try to find a new mull type that all mulls can use.

        '1.Use the mull types lists to find a type common to all mulls.

        Dim exactFitType As WeltaRia.MullTypes = 0
        Dim exactTypeFound As Boolean = False
        For Each type As WeltaRia.MullTypes In currentMull.GetAllowedMullTypes()
            ' Type 0 is never applied, and each type is tried at most once over the whole
            ' recursion.
            If type <> 0 AndAlso Not usedMullTypes.Contains(type) Then
                usedMullTypes.Add(type)

                Dim allMullsHaveType As Boolean = True
                For Each otherMull As MullHelper In otherMulls
                    Dim thisMullHasType As Boolean = False
                    For Each mullType As WeltaRia.MullTypes In otherMull.GetAllowedMullTypes()
                        If mullType = type Then
                            thisMullHasType = True
                            Exit For
                        End If
                    Next
                    If Not thisMullHasType Then
                        allMullsHaveType = False
                        Exit For
                    End If
                Next

                If allMullsHaveType Then
                    exactFitType = type
                    exactTypeFound = True
                    Exit For
                End If

            End If
        Next

        If exactTypeFound Then
            'Apply the mull type.
            ApplyMullType(ws, exactFitType)
            ' After a type change, options start over. The option still selected on the first mull
            ' is marked as used so it is not reapplied as a new option.
            usedMullOptions.Clear()
            usedAnswers.Clear()
            If currentMull.Mull.SelectedMullOption IsNot Nothing Then
                usedMullOptions.Add(currentMull.Mull.SelectedMullOption.MullID)
            End If
            Return ApplyNextStandardMull(ws, usedMullTypes, usedMullOptions, usedAnswers, typeAllowingCustom, optionAllowingCustom, maxTotalMullWidth)
        End If

        ' No value, option or type is shared by all mulls. Option or type changes applied by
        ' earlier calls in the recursion are not undone.
        Return False

    End Function
#End Region

#Region " Get Offsets "
    ''' <summary>
    ''' An empty measurement type falls back to the windowset's "TipToTip Measurement Type" answer.
    ''' If that is also missing or empty, the default OffsetSettings is returned.
    ''' </summary>
    Public Overridable Function GetWindowsetOffsets(ByVal SourceWindowset As WeltaRia.AWindowset, Optional ByVal MeasurementType As String = "") As OffsetSettings
        Dim Offsets As New OffsetSettings()

        If MeasurementType = "" Then
            Dim tipToTipTypeDimension As Dimension
            tipToTipTypeDimension = SourceWindowset.Dimensions.Item("TipToTip Measurement Type")
            If tipToTipTypeDimension IsNot Nothing Then
                MeasurementType = tipToTipTypeDimension.CurrentAnswerBackendName
            End If
        End If

        If MeasurementType <> "" Then
            Offsets = GetTipToTipOffsets(SourceWindowset, SharedLibrary.GetTipToTipType(MeasurementType))
        End If

        Return Offsets
    End Function
#End Region

#Region " Apply Mull Settings "
    ''' <summary>
    ''' Only mulls that differ are changed, and the windows are refilled once at the end instead of
    ''' once per mull.
    ''' </summary>
    Private Sub ApplyMullType(ByVal ws As WeltaRia.AWindowset, ByVal value As WeltaRia.MullTypes)
        Dim changeMade As Boolean = False
        For Each m As WeltaRia.Mull In ws.mulls
            If m.MullType <> value Then
                'Set the value.
                Dim mull As New MullHelper(m, ws.ParentWindowGroup)
                mull.TrackMullTypeChange(value, False, True, WeltaRia.AnsweredBy.Logic)
                changeMade = True
            End If
        Next
        If changeMade Then
            ws.FillWindowsWrap()
            changeMade = False
        End If
    End Sub
    Private Sub ApplyMullOption(ByVal ws As WeltaRia.AWindowset, ByVal value As Integer)
        Dim changeMade As Boolean = False
        For Each m As WeltaRia.Mull In ws.mulls
            If m.SelectedMullOption Is Nothing OrElse m.SelectedMullOption.MullID <> value Then
                'Set the value.
                Dim mull As New MullHelper(m, ws.ParentWindowGroup)
                mull.TrackMullOptionChange(value, False, True, WeltaRia.AnsweredBy.Logic)
                changeMade = True
            End If
        Next
        If changeMade Then
            ws.FillWindowsWrap()
            changeMade = False
        End If
    End Sub
    Private Sub ApplyMullStandardWidth(ByVal ws As WeltaRia.AWindowset, ByVal value As WeltaRia.MullAnswer)
        Dim changeMade As Boolean = False
        For Each m As WeltaRia.Mull In ws.mulls
            If m.CurrentAnswer Is Nothing OrElse m.CurrentAnswer.ID <> value.ID Then
                'Set the value.
                Dim mull As New MullHelper(m, ws.ParentWindowGroup)
                mull.TrackMullValueChange(value, False, True, AnsweredBy.Logic)
                changeMade = True
            End If
        Next
        If changeMade Then
            ws.FillWindowsWrap()
            changeMade = False
        End If
    End Sub
    Private Sub ApplyMullCustomWidth(ByVal ws As WeltaRia.AWindowset, ByVal value As Single)
        Dim changeMade As Boolean = False

        For Each m As WeltaRia.Mull In ws.mulls
            ' A mull that is not custom is updated even when its width already equals the value.
            If Not m.IsCustom OrElse m.Width <> value Then
                'Set the value.
                Dim mull As New MullHelper(m, ws.ParentWindowGroup)
                mull.TrackMullValueChange(value, False, True, WeltaRia.AnsweredBy.Logic)
                changeMade = True
            End If
        Next
        If changeMade Then
            ws.FillWindowsWrap()
            changeMade = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds the edge offsets to a frame size and writes the result to the overall dimension. For
    ''' example, a frame width of 36 with left and right offsets of 0.5 each gives 37. Any DimType
    ''' other than "Height" is treated as width. Returns True only when a value was written.
    ''' </summary>
    Public Overridable Function SetOverallDimension(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal FrameValue As Single, ByVal TipToTipType As String, ByVal DimType As String) As Boolean
        Dim Changed As Boolean = False
        Dim TipToTipValue As Single = FrameValue

        Dim offsets As New OffsetSettings
        ' "Frame Size" takes no offsets, so the overall value equals the frame value.
        If TipToTipType <> "Frame Size" Then
            offsets = GetWindowsetOffsets(SourceWindowset, TipToTipType)
        End If

        Dim OverallDimension As Dimension = Nothing
        If DimType = "Height" Then
            OverallDimension = GetOverallHeightDimension(SourceWindowset, SharedLibrary.GetTipToTipType(TipToTipType))
            TipToTipValue += CSng(offsets.BottomOffset) + CSng(offsets.TopOffset)
        Else
            OverallDimension = GetOverallWidthDimension(SourceWindowset, SharedLibrary.GetTipToTipType(TipToTipType))
            TipToTipValue += CSng(offsets.LeftSideOffset) + CSng(offsets.RightSideOffset)
        End If

        ' Nothing is written when the dimension is missing or when the offsets bring the total to
        ' zero or below.
        If OverallDimension IsNot Nothing AndAlso TipToTipValue > 0 Then
            SourceWindowset.TrackDimensionChange(OverallDimension, TipToTipValue, AnsweredBy.Logic)
            SourceWindowset.FillWindowsWrap()
            Changed = True
        End If

        Return Changed
    End Function

#Region " Dimension Workflow Standard Functions "

    ''' <summary>
    ''' Copies the windowset's desired sizes onto the window's frame sizes. -1 stands for a missing
    ''' desired size, and zero or negative values are never written.
    ''' </summary>
    Private Sub DimensionWF_SetUnitSizeFromDesiredSize(ByVal sourceWindow As WeltaRia.AWindow, ByVal sourceWindowset As WeltaRia.AWindowset, ByVal offsets As OffsetSettings)
        Dim parentDimension As Dimension

        parentDimension = sourceWindow.Dimensions.FindByType(MeasurementTypes.Width)
        If VendorWF_SetSizeFromDesired(parentDimension) Then
            Dim desiredWidth As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1)

            ' The offset is added only when the window's answer is custom. For example, a desired
            ' width of 48 with a WidthOffset of 0.25 gives a frame width of 48.25.
            If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(sourceWindow.Dimensions.FindByType(MeasurementTypes.Width)) Then
                If desiredWidth > 0 Then
                    desiredWidth += CSng(offsets.WidthOffset)
                End If
            End If

            If desiredWidth > 0 Then
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindow, "Frame Width", desiredWidth)
            End If
        End If

        parentDimension = sourceWindow.Dimensions.FindByType(MeasurementTypes.Height)
        If VendorWF_SetSizeFromDesired(parentDimension) Then
            Dim desiredHeight As Single = sourceWindowset.Dimensions.GetDimensionValue("Desired Height", -1)

            If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(sourceWindow.Dimensions.FindByType(MeasurementTypes.Height)) Then
                If desiredHeight > 0 Then
                    desiredHeight += CSng(offsets.HeightOffset)
                End If
            End If

            If desiredHeight > 0 Then
                SharedLibrary.QnAHelpers.SetDimensionValue(sourceWindow, "Frame Height", desiredHeight)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides only these two answers of the window's Call Width. Other answers are left as
    ''' they are.
    ''' </summary>
    Private Sub DimensionWF_SpecialCallSizeAnswersVisiblity(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal SourceWindow As WeltaRia.AWindow, ByVal visible As Boolean)
        Dim parentDimension As Dimension = SourceWindow.Dimensions("Call Width")
        If parentDimension IsNot Nothing Then
            Dim callSizesToAddSLCutdown() As String = New String() {"Cut Down-97", "Custom Mull-98"}
            Dim answer As Answer = Nothing
            For Each ans As String In callSizesToAddSLCutdown
                answer = parentDimension.Answers(ans)
                If answer IsNot Nothing Then
                    answer.Visible = visible
                End If
            Next
        End If
    End Sub

    Private Sub DimensionWF_SplitDoorSLDimension(ByVal sourceWindowset As WeltaRia.AWindowset, ByVal sourceWindow As WeltaRia.AWindow, ByVal dimensionType As MeasurementTypes)
        SharedLibrary.QnAHelpers.SplitDimensionByProductType(sourceWindowset, sourceWindow, dimensionType)
    End Sub

    ''' <summary>
    ''' RollBack hides the TipToTip width and height. Other types are left unchanged here.
    ''' </summary>
    Private Sub DimensionWF_StandardWindowsetDimensionFiltering(ByVal sourceWindowset As WeltaRia.AWindowset)
        Dim wsType As WeltaRia.TipToTipTypes = SharedLibrary.GetTipToTipType(sourceWindowset)
        Dim parentDimension As Dimension

        Select Case wsType
            Case TipToTipTypes.RollBack
                parentDimension = sourceWindowset.Dimensions("TipToTip Width")
                If parentDimension IsNot Nothing Then
                    parentDimension.Visible = False
                End If
                parentDimension = sourceWindowset.Dimensions("TipToTip Height")
                If parentDimension IsNot Nothing Then
                    parentDimension.Visible = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Every group dimension is hidden first. Measurement types are filtered and the overall frame
    ''' sizes passed to Filter only when the group has more than one windowset.
    ''' </summary>
    Protected Overridable Sub VendorWF_StandardWindowGroupDimensionFiltering(ByVal sourceWindowGroup As WeltaRia.AWindowGroup)
        Dim parentDimension As Dimension

        For Each parentDimension In sourceWindowGroup.Dimensions
            parentDimension.Visible = False
        Next

        If sourceWindowGroup.WindowSets.Count > 1 Then
            'Only do these above dimension lockouts if there is more than one windowset
            Dim wsType As WeltaRia.TipToTipTypes
            wsType = SharedLibrary.GetTipToTipType(sourceWindowGroup.Dimensions)
            FilterMeasurementTypeQuestionAnswers(sourceWindowGroup.Dimensions, GetAvailableWindowGroupTipToTipMeasurementTypes(sourceWindowGroup))
            ShowReadOnlyTipToTipDimensionsForAvailableMeasurementTypes(wsType, sourceWindowGroup.Dimensions, False)

            SharedLibrary.QnAHelpers.Filter(sourceWindowGroup.Dimensions.FindByType(MeasurementTypes.OverallFrameWidth), True, True)
            SharedLibrary.QnAHelpers.Filter(sourceWindowGroup.Dimensions.FindByType(MeasurementTypes.OverallFrameHeight), True, True)
        End If
    End Sub

    Protected Overridable Sub VendorWF_StandardWindowsetDimensionFiltering(ByVal SourceWindowset As WeltaRia.AWindowset)
        'Allows Vendor specific overriding/filtering of workflow standard filtering method.  Does nothing by default.
    End Sub

    ''' <summary>
    ''' Builds the list of dimensions to show, then sets visibility from it in one final pass. Adds
    ''' and removes before that pass can override each other, so their order matters. The starting
    ''' list holds the currently visible dimensions, minus the desired sizes and the unit frame
    ''' ratio, which are re-added only by the rules below.
    ''' </summary>
    Protected Overridable Sub VendorWF_StandardWindowsetDimensionFiltering(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal workflowSettings As DimensionWorkflowSettingsTS)
        Dim stdDimension As Dimension = Nothing

        'Create a list of "show" dimensions - all other dimensions are hidden.
        Dim showDimensions As New List(Of String)

        'Hide all dimensions (that shouldn't be shown)
        Dim currentTipToTipType As TipToTipTypes = SharedLibrary.GetTipToTipType(SourceWindowset.Dimensions)
        For Each stdDimension In SourceWindowset.Dimensions
            If stdDimension.Visible = True Then
                If SharedLibrary.QnAHelpers.GetDesiredSizeDimNames().Contains(stdDimension.BackendName) = False AndAlso stdDimension.BackendName <> "Unit Frame Ratio" Then
                    showDimensions.Add(stdDimension.BackendName)
                End If
            End If
        Next

        'Turn off/on GrowSize based on the number of vents.
        If SourceWindowset.Windows.Count = 1 Then
            If SourceWindowset.GrowSize = False Then SourceWindowset.GrowSize = True
        Else
            If SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(SourceWindowset) = False Then
                Dim growNeeded As Boolean = True

                If SourceWindowset.Dimensions.GetDimensionValue("Desired Width", -1) > 0 Then
                    growNeeded = Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(SourceWindowset, "Call Width", False)
                End If

                ' Written only when it changes.
                If SourceWindowset.GrowSize <> growNeeded Then SourceWindowset.GrowSize = growNeeded
            End If
        End If

        Select Case SourceWindowset.ProductType
            Case ProductTypes.SantaRosa, ProductTypes.Marnier
                showDimensions.Add("Pocket Length")
                showDimensions.Add("Overall Track Length")
        End Select

        'The desired dimensions are always based on a TipToTip type; how they're shown depend on the windowset TipToTip type
        Select Case currentTipToTipType
            Case TipToTipTypes.HalfScreen, TipToTipTypes.FullScreen
                'Screen means it was designed to add extra cut offs - the Desired dimensions should reflect this.
                showDimensions.Add("Desired Width")
                showDimensions.Add("Desired Height")
            Case TipToTipTypes.RollBack
                'RollBack show always use the frame dimensions (never the measurement type specific dimensions)
                showDimensions.Add("Desired TipToTip Width")
                showDimensions.Add("Desired TipToTip Height")
                showDimensions.Remove("TipToTip Width")
                showDimensions.Remove("TipToTip Height")
            Case Else
                'All other TipToTip types will use the TipToTip measurement type.
                showDimensions.Add("Desired TipToTip Width")
                showDimensions.Add("Desired TipToTip Height")
        End Select

        Select Case workflowSettings.CurrentUnitType
            Case DimensionWorkflowSettingsTS.UnitTypes.Unit
                'Unit is the classic mode - lets the user work with individual window/door sizes and grow offsets.
                'Remove these dimensions because they're derived
                showDimensions.Remove("Overall Frame Width")
                showDimensions.Remove("Overall Frame Height")
                'Remove these because they're only shown when the "ONLY TTT" vendors are active to that the TTT measurement type can be set correctly.
                showDimensions.Remove(SharedLibrary.QnAHelpers.GetTipToTipDisplayOnlyDimensionName(TipToTipTypes.RoughOpening, MeasurementTypes.OverallFrameWidth))
                showDimensions.Remove(SharedLibrary.QnAHelpers.GetTipToTipDisplayOnlyDimensionName(TipToTipTypes.RoughOpening, MeasurementTypes.OverallFrameHeight))

                SourceWindowset.TipToTipROVisible = False
            Case DimensionWorkflowSettingsTS.UnitTypes.Section
                'Section is used with the Multi-Vent; every window is a different size.  ROs are derived from the sizes and the overall
                ' Desired (or current if it can grow) sizes.
                'Remove these dimensions because they're derived
                showDimensions.Remove("Overall Frame Width")
                showDimensions.Remove("Overall Frame Height")

                Dim roWidthName As String = GetTipToTipIdentifierString(TipToTipTypes.RoughOpening, True, workflowSettings)
                Dim roHeightName As String = GetTipToTipIdentifierString(TipToTipTypes.RoughOpening, False, workflowSettings)

                'The answers to the measurement type dimensions need to be different, too.
                Dim measurementTypeDim As Dimension = SourceWindowset.Dimensions.Item("TipToTip Measurement Type")
                If measurementTypeDim IsNot Nothing Then
                    Dim roAnswer As WeltaRia.Answer = measurementTypeDim.Answers("Rough Opening")
                    If roAnswer IsNot Nothing Then
                        roAnswer.DisplayName = roWidthName
                    End If
                End If

                'The TTT Dimensions need to have dynamic names.
                Dim tttDim As Dimension = SourceWindowset.Dimensions.Item(SharedLibrary.QnAHelpers.FormatTipToTipDimensionName("TipToTip Width", roHeightName, True))
                If tttDim IsNot Nothing Then
                    SharedLibrary.QnAHelpers.SetDisplayName(tttDim, tttDim.DisplayName.Replace(roHeightName, roWidthName))
                End If

                tttDim = SourceWindowset.Dimensions.Item(SharedLibrary.QnAHelpers.FormatTipToTipDimensionName("TipToTip Height", roHeightName, True))
                If tttDim IsNot Nothing Then
                    SharedLibrary.QnAHelpers.SetDisplayName(tttDim, tttDim.DisplayName.Replace(roHeightName, roWidthName))
                End If

        End Select

        Select Case SourceWindowset.ProductConfiguration
            Case ProductConfigurations.IVENT
                'The IVENT Single Slider looks different than all other Single Sliders - it has IVENTs on the left and right
                ' and a vent in the center.
                showDimensions.Add("Unit Frame Ratio")
                If SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(SourceWindowset) Then
                    'When the windowset is using Call Sizes show the overall call sizes.
                    showDimensions.Add("Overall Call Width")
                    showDimensions.Add("Overall Call Height")
                End If
        End Select

        ' An invalid configuration hides the desired sizes and the rough-opening display
        ' dimensions, even if the earlier rules added them.
        If Not VendorWF_ConfigurationValid(SourceWindowset) Then
            showDimensions.Remove("Desired Width")
            showDimensions.Remove("Desired Height")
            showDimensions.Remove("Desired TipToTip Width")
            showDimensions.Remove("Desired TipToTip Height")
            showDimensions.Remove(SharedLibrary.QnAHelpers.GetTipToTipDisplayOnlyDimensionName(TipToTipTypes.RoughOpening, MeasurementTypes.OverallFrameWidth))
            showDimensions.Remove(SharedLibrary.QnAHelpers.GetTipToTipDisplayOnlyDimensionName(TipToTipTypes.RoughOpening, MeasurementTypes.OverallFrameHeight))
        End If

        ' Dimensions not listed below keep their current Locked state.
        For Each stdDimension In SourceWindowset.Dimensions
            stdDimension.Visible = showDimensions.Contains(stdDimension.BackendName)

            Select Case stdDimension.BackendName
                Case "Overall Frame Width", "Overall Frame Height", "TipToTip Width", "TipToTip Height"
                    'These dimensions are derived
                    stdDimension.Locked = True
                Case "Desired Width", "Desired Height", "Desired TipToTip Width", "Desired TipToTip Height"
                    'These dimensions are grow where all other dimensions are derived off these
                    stdDimension.Locked = False
            End Select
        Next

        'Manage visibility of the IVENT Dual Slider based on # of windows
        stdDimension = SourceWindowset.Dimensions("Unit Frame Ratio")
        If stdDimension IsNot Nothing Then
            Dim ansIVENT As WeltaRia.Answer = stdDimension.Answers("1/4 - 1/2 - 1/4")
            ' This ratio answer is offered only when there are exactly three windows.
            If ansIVENT IsNot Nothing Then ansIVENT.Visible = (SourceWindowset.Windows.Count = 3)
        End If

        'Turn off cutdown when no desired width is specified.
        stdDimension = SourceWindowset.Dimensions("Desired Width")
        ' A missing or non-positive desired width hides cut down on every window. Nothing in this
        ' method shows it again.
        If stdDimension Is Nothing OrElse stdDimension.Value <= 0 Then
            For Each sourceWindow As WeltaRia.AWindow In SourceWindowset.Windows
                stdDimension = sourceWindow.Dimensions("Call Width")
                If stdDimension IsNot Nothing Then
                    Dim cutdownAnswer As WeltaRia.Answer = stdDimension.Answers("Cut Down-97")
                    If cutdownAnswer IsNot Nothing Then
                        cutdownAnswer.Visible = False
                    End If
                End If
            Next
        End If
        SourceWindowset.KeepGrowVisible = False
    End Sub

#End Region

End Class
