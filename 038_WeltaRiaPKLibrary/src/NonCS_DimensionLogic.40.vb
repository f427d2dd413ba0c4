Option Explicit On
Option Strict On
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.ParadigmPlusGlobals
Imports ZALDETIA.DataAccessInterface

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Tries each call height shared by all windows and keeps the first one that clears hard
    ''' limitations. It returns False when window 0 has no call height or no shared height works.
    ''' </summary>
    Private Function AutoSelectCallHeightForProductSearch(ByVal ws As AWindowset, ByRef hitLimitations As Boolean) As Boolean
        'attempts to make sure that ALL the windowsets in the LW have the same call height as first one
        'returns false if at any point some or all of the widths (or heights) stop being shared
        Dim mywindhieghts(ws.Windows.Count - 1) As Dimension
        Dim sameWindowHeights As New List(Of String)
        ' At least one window is required. With none, the array is empty and this index throws.
        mywindhieghts(0) = ws.Windows.Item(0).Dimensions("Call Height")
        Dim nullHeight As Boolean = (mywindhieghts(0) Is Nothing)
        If nullHeight Then Return False 'this will only break if logic is weird

        Dim ans As Answer
        For Each ans In mywindhieghts(0).Answers
            If ans.Visible AndAlso Not ans.IsBlankAnswer Then
                sameWindowHeights.Add(ans.BackendName)
            End If
        Next

        ' Despite the name, this ends up True when at least one window's call height is visible.
        Dim allNothing As Boolean = mywindhieghts(0).Visible

        For i As Integer = 1 To ws.Windows.Count - 1
            mywindhieghts(i) = ws.Windows.Item(i).Dimensions("Call Height")
            If mywindhieghts(i) Is Nothing Then
                Return False 'this will only break if logic is weird
            Else
                allNothing = allNothing Or mywindhieghts(i).Visible
                'as soon as you know a call height is good for first win, start removing those where other windows aren't visible.
                For j As Integer = sameWindowHeights.Count - 1 To 0 Step -1
                    Dim dimAns As Answer = mywindhieghts(i).Answers(sameWindowHeights(j))
                    If dimAns Is Nothing OrElse Not dimAns.Visible Then
                        sameWindowHeights.RemoveAt(j)
                    End If
                Next
            End If
        Next
        ' No window shows a call height, so there is nothing to pick. The result comes only from
        ' the limitation check and from any True that the caller passed in, because hitLimitations
        ' is only ever set, never cleared.
        If Not allNothing Then
            If HasHardLimitationsDuringProductSearch(ws.ParentWindowGroup) Then
                hitLimitations = True
            End If
            Return Not hitLimitations
        End If
        ' Candidates are tried in the order of window 0's answers. The first one without hard
        ' limitations is kept.
        For Each backendAnswer As String In sameWindowHeights
            For wsIdx As Integer = 0 To ws.Windows.Count - 1
                Dim wsAns As Answer = mywindhieghts(wsIdx).Answers(backendAnswer)
                If mywindhieghts(wsIdx).CurrentAnswer IsNot wsAns Then
                    ws.Windows(wsIdx).TrackDimensionChange(mywindhieghts(wsIdx), mywindhieghts(wsIdx).Answers(backendAnswer), AnsweredBy.ProgramDefault)
                End If
            Next
            ' The windows are refilled before the limitation check so that the check sees the
            ' newly applied heights.
            ws.FillWindowsWrap()
            If HasHardLimitationsDuringProductSearch(ws.ParentWindowGroup) Then
                hitLimitations = True  'hit a hard limitation, so break out (this is normal)
            Else
                Return True 'found a sweet spot WITHOUT hitting hard limitations.     
            End If
        Next
        ' Either no height is shared, or every shared height hit a limitation. In the second case
        ' the windows are left on the last candidate tried.
        Return False
    End Function

    ''' <summary>
    ''' Sets the call size based on family specific business rules
    ''' </summary>
    ''' <param name="windowset">The sourice window set that gets modified to comply with the desired window set</param>
    ''' <param name="CallDim">The call width or call height dimension which relates to the tolerance window used to determine a best fit</param>
    ''' <param name="desiredSize">Is the desired window set call size being tested against all the available answers for the current call 
    ''' dimension (ie call height on windowset can be compared to all the Call width or Call height answers from the Window
    ''' Backend</param>
    ''' <param name="tolerance">The tolerance window is + or - the desired call size to test answers for best fit against.
    ''' Entire chunk of units eg. If 50mm window you are given 10mm tolerance so if you have to chose 40 or 60 you will always take lower answer</param>
    ''' <returns>True if a best answer value was found and set</returns>
    ''' <remarks></remarks>
    Protected Overridable Function SetWindowsetCallSizeDimension(ByVal windowset As AWindowset, ByVal CallDim As Dimension, ByVal desiredSize As Single, ByVal tolerance As Single, ByRef appliedCustom As Boolean) As Boolean
        Dim setDim As Boolean = False
        Dim customAns As Answer = Nothing
        appliedCustom = False

        If CallDim IsNot Nothing Then
            Dim ans As Answer
            For Each ans In CallDim.Answers
                If ans.Visible Then
                    ' The first visible answer within tolerance wins, in answer order, and is not
                    ' necessarily the closest one.
                    If DesiredSizeToleranceValidation(desiredSize, ans.FloatValue, tolerance) = eDesiredSizeValidationResults.WithinTolerance Then


                        windowset.TrackDimensionChange(CallDim, ans, AnsweredBy.ProgramDefault)
                        setDim = True
                        Exit For
                    ElseIf ans.FloatValue = -99 Then
                        customAns = ans
                    End If
                End If
            Next
            ' The custom path runs only when no standard answer fell within tolerance. In that
            ' case the function still returns False, so callers have to read appliedCustom.
            If Not setDim AndAlso customAns IsNot Nothing Then
                If CallDim.CurrentAnswer IsNot customAns Then
                    windowset.TrackDimensionChange(CallDim, customAns, AnsweredBy.ProgramDefault)
                    'the size is currently in full frame/overall call size so we need to update that:
                    Dim sizeDim As Dimension = Nothing
                    ' Any backend name that does not contain "width" (in any case) is treated as a
                    ' height.
                    If CallDim.BackendName.ToLower.Contains("width") Then
                        sizeDim = GetOverallWidthDimension(windowset, windowset.TipToTipType)
                    Else
                        sizeDim = GetOverallHeightDimension(windowset, windowset.TipToTipType)
                    End If
                    If sizeDim IsNot Nothing Then
                        windowset.TrackDimensionChange(sizeDim, desiredSize, AnsweredBy.ProgramDefault)
                        ' Refilling after the overall size is set spreads the desired size across
                        ' the windows.
                        windowset.FillWindowsWrap()
                    End If
                End If
                ' This is set even when the custom answer was already current and nothing was
                ' changed.
                appliedCustom = True
            End If
        End If


        Return setDim

    End Function

    Private Function SetStandardWindowSizes(ByVal oWS As AWindowset, ByVal BestAnswer As Answer, ByVal CallDimensionName As String) As Boolean
        Dim worked = True
        'set all the windows in the windowset to this answer.
        Dim callDim As Dimension
        For Each oWin As AWindow In oWS.Windows
            callDim = oWin.Dimensions(CallDimensionName)
            If callDim IsNot Nothing Then
                Dim ans As Answer = callDim.Answers(BestAnswer.BackendName)


                ' Windows without this answer, or where it is hidden, keep their current answer.
                ' Success is judged afterwards only by size.
                If ans IsNot Nothing AndAlso ans.Visible Then
                    If callDim.CurrentAnswer IsNot ans Then oWin.TrackDimensionChange(callDim, ans, AnsweredBy.ProgramDefault)
                End If
            End If
        Next

        oWS.FillWindowsWrap()
        For Each oWin As AWindow In oWS.Windows
            ' Any name other than "Call Height" is checked against width.
            If CallDimensionName = "Call Height" Then
                If oWin.Height <= 0 Then
                    worked = False
                End If
            Else
                If oWin.Width <= 0 Then
                    worked = False
                End If
            End If
        Next
        Return worked
    End Function

    Private Function SetCustomWindowSizes(ByVal oWS As AWindowset) As Boolean
        Dim worked = True
        'set all the windows in the windowset to this answer.
        For Each oWin As AWindow In oWS.Windows
            ' A plain And is used so every window is still attempted after a failure.
            worked = worked And SetCustomWindowCallSize(oWin, "Call Width")

        Next
        oWS.FillWindowsWrap()

        Return worked
    End Function
    Private Function TestDesiredWidthAndApplyHeight(ws As AWindowset, desiredFrameWidth As Single, wfSettings As DimensionWorkflowSettingsTS) As Boolean
        'For ERACENT OR WINDSET LEVEL LIMITATIONS SINCE WE CANNT VALIDATE AT THAT LEVEL
        Dim retval As Boolean

        Dim currentWidth As Single = ws.Width

        ' When the current width is outside tolerance, no heights are tried and False is returned.
        If DesiredSizeToleranceValidation(desiredFrameWidth, currentWidth, wfSettings.DesiredSizeTolerance) = eDesiredSizeValidationResults.WithinTolerance Then

            ' The limitation flag is passed as a literal, so its result is not kept here.
            retval = AutoSelectCallHeightForProductSearch(ws, False)

        End If

        Return retval

    End Function

    Public Overridable Function SetWindowSizeToIncrement(window As AWindow, size As Single) As Single
        'WE CAN'T VALIDATE WINDOW WIDTHS CAUSE WE GET THE FRAMES NOT THE CALLS
        'Does nothing at the Eraceent 'does nothing
        Return size
    End Function

    Public Overridable Function SetWindowsetSizeToIncrement(windowset As AWindowset, size As Single) As Single
        'Does nothing in the ERACENT or WINSET
        Return size
    End Function

    Public Overridable Function SetMullSizeToIncrement(windowset As AWindowset, size As Single) As Single
        'Does nothing in the ERACENT or WINSET
        Return size
    End Function

    Public Overridable Function GetCustomMullWidthsToTry() As List(Of Single)
        ' A new list is built on each call, so callers may change it.
        Return New List(Of Single)(New Single() {1.0F, 2.0F})
    End Function

    ''' <summary>
    ''' Looks to AttributeHierarchy for attributes the manu wants to map directly to Product Attributes (i.e. Desired Locking Meet Rail).
    ''' </summary>
    ''' <param name="priorityAttributes">priorityAttributes (see LoadNomenclatureDimensionDefaultsTable or local overrides) is a list of Tuples containing attribute pairs
    ''' to be checked against the AttributeHierarchy table for unmapped values.  Will look in the pw/LW property bag for a category's attributes.xml, then
    ''' the Manu property bag, then the normally loaded DataAccess.manufacturerattributehierarchy.xml.  When a mapping is found, the backend dimension
    ''' will be set appropriately to the mapped answer.</param>
    ''' <param name="args">For Furniture, the only attributes not used as part of the subassembly search are those that are mapped straight to Product Attributes</param>
    ''' <remarks>To pick up more straight-map attributes, just add more Furniture dimensions to the nom file and update the table and code returning priorityAttributes</remarks>
    Public Overridable Sub SetOtherDimensionDefaults(ByRef priorityAttributes As List(Of Tuple(Of FullAttributeRecord, Integer)), ByVal args As ApplyNomenclatureDimensionsParameters)
        Dim ws As AWindowset = args.WindowGroup.WindowSets(0)
        If priorityAttributes Is Nothing Then
            priorityAttributes = LoadNomenclatureDimensionDefaultsTable(ws)
        End If

        If priorityAttributes IsNot Nothing AndAlso priorityAttributes.Count > 0 Then
            ' Lower Item2 values are applied first. Because OrderBy is stable, ties keep list
            ' order.
            For Each attribute In priorityAttributes.OrderBy(Function(a) a.Item2) 'order by the value in the second item of the tuple (prior to this, it was number of dbl quotes)
                Dim dimensionName As String = attribute.Item1.Attr2
                Dim DimensionToSet As Dimension
                DimensionToSet = ws.Dimensions(dimensionName)

                If DimensionToSet Is Nothing OrElse DimensionToSet.BackendName = "Desired Width" OrElse DimensionToSet.BackendName = "Desired Height" Then
                    'if the answer's in Frame sizes for a TSR, skip it cause it's got to be set with DesiredTipToTipWidth/Height.  Respect the work Desired Sizes workflow has done.
                    Continue For
                End If

                Dim stringValue As String = attribute.Item1.AttrValue
                Dim answerValue As Single

                ' Only unanswered dimensions are filled. When several attributes name the same
                ' dimension, the one with the lowest Item2 wins.
                If DimensionToSet IsNot Nothing AndAlso DimensionToSet.IsNotAnswered(True) Then
                    ' Invariant culture makes "1.5" parse the same way under any regional setting.
                    If Single.TryParse(stringValue, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, answerValue) Then
                        ' Zero, negative and unparsable values are ignored.
                        If answerValue > 0 Then
                            Select Case DimensionToSet.QuestionType
                                Case QuestionTypes.Numeric_Text_Box
                                    ws.TrackDimensionChange(DimensionToSet, answerValue, AnsweredBy.ProgramDefault)
                                Case QuestionTypes.Pick_List
                                    Dim ans As Answer
                                    For Each ans In DimensionToSet.Answers
                                        ' Exact float equality is used, and the first visible
                                        ' match wins. Question types other than these two are left
                                        ' alone.
                                        If ans.Visible AndAlso ans.FloatValue = answerValue Then
                                            ws.TrackDimensionChange(DimensionToSet, ans, AnsweredBy.ProgramDefault)
                                            Exit For
                                        End If
                                    Next
                            End Select
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does a basic check to see if the dimension answer is 'Custom' and makes sure the tracking dimension has an answer.
    ''' </summary>
    ''' <param name="window">The window whose dimensions are being tested</param>
    ''' <param name="callSizeDimName">The name of the call size dimension. Pass "Call Height" or "Call Width"</param>
    ''' <param name="value">An option value for the custom window call size dimension. Defaults to 0.1.</param>
    ''' <returns>True if the custom call size is identified and the tracking dimension is set, otherwise returns False.</returns>
    Public Overridable Function SetCustomWindowCallSize(window As AWindow, callSizeDimName As String, Optional value As Single = 0.1) As Boolean
        Dim nomCustom As Boolean = False
        Dim trackDimName As String
        Dim CallDimension As Dimension = window.Dimensions(callSizeDimName)
        If CallDimension IsNot Nothing AndAlso value > 0.0 Then
            ' This is already True when the call dimension is hidden or already custom. In that
            ' case nothing is changed and True is returned.
            nomCustom = Not (CallDimension.Visible AndAlso Not QnAHelpers.DimensionAnswerIsCustom(CallDimension))
            If Not nomCustom Then
                Dim answer As Answer
                For Each answer In CallDimension.Answers
                    ' A custom answer has to be visible, have a negative value, and be recognized
                    ' as custom.
                    If answer.Visible AndAlso answer.FloatValue < 0 AndAlso QnAHelpers.DimensionAnswerIsCustom(answer) Then
                        window.TrackDimensionChange(CallDimension, answer, AnsweredBy.ProgramDefault)

                        nomCustom = True


                        ' Any name other than "Call Height" maps to "Frame Width".
                        If callSizeDimName = "Call Height" Then
                            trackDimName = "Frame Height"
                        Else
                            trackDimName = "Frame Width"
                        End If
                        Dim dim1 As Dimension = window.Dimensions(trackDimName)
                        If dim1 IsNot Nothing Then
                            ' The frame dimension gets the placeholder value so the tracked custom
                            ' size has an answer.
                            window.TrackDimensionChange(dim1, value, AnsweredBy.ProgramDefault)
                        End If
                        window.ParentWindowset.FillWindowsWrap()
                        Exit For
                    End If
                Next
            End If
        End If
        Return nomCustom
    End Function

    Public Overridable Sub GetOverallCallSizes(windowset As AWindowset, ByRef overallCallWidth As Dimension, ByRef overallCallHeight As Dimension, ByRef answersAreFrameSize As Boolean)
        overallCallWidth = windowset.Dimensions("Overall Call Width")
        overallCallHeight = windowset.Dimensions("Overall Call Height")
        ' In this base version the answers are always reported as frame sizes.
        answersAreFrameSize = True
    End Sub
    Public Overridable Function GetOverallWidthDimension(windowset As AWindowset, tttType As TipToTipTypes) As Dimension
        GetOverallWidthDimension = Nothing
        Select Case tttType
            Case TipToTipTypes.FrameSize
                Return windowset.Dimensions("Overall Frame Width")
            Case Else
                ' Every type other than FrameSize uses the tip-to-tip dimension.
                Return windowset.Dimensions("TipToTip Width")
        End Select
    End Function
    ''' <summary>
    ''' Use this version of the function if you have a dim answer and a windowset.
    ''' </summary>
    ''' <param name="SourceWindowset">The windowset with the auto populated full frames</param>
    ''' <returns>The appropriate dimension based on the Tip to tip measurement type answer</returns>
    ''' <remarks>this just maintains the Tip to tip answer and sets the appropriate value with it</remarks>
    Public Overridable Function GetOverallWidthDimension(SourceWindowset As AWindowset) As Dimension
        GetOverallWidthDimension = Nothing
        Dim widthDim As Dimension = Nothing
        Dim DimTargetSizeType As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")


        ' Nothing is returned when the measurement type dimension is missing or unanswered.
        If DimTargetSizeType IsNot Nothing AndAlso DimTargetSizeType.CurrentAnswer IsNot Nothing Then
            Select Case DimTargetSizeType.CurrentAnswerBackendName
                Case "Frame Size"
                    widthDim = SourceWindowset.Dimensions("Overall Frame Width")
                Case Else
                    widthDim = SourceWindowset.Dimensions("TipToTip Width")

            End Select
        End If
        Return widthDim
    End Function

    Public Overridable Function GetOverallHeightDimension(windowset As AWindowset, tttType As TipToTipTypes) As Dimension
        GetOverallHeightDimension = Nothing
        Select Case tttType
            Case TipToTipTypes.FrameSize
                Return windowset.Dimensions("Overall Frame Height")
            Case Else
                Return windowset.Dimensions("TipToTip Height")

        End Select
    End Function
    ''' <summary>
    ''' Use this version of the function if you only have a dim anser and a windowset
    ''' </summary>
    ''' <param name="SourceWindowset">The Frame window which contains the sizes (width and height)for the specific window type</param>
    ''' <returns>Returns the appropriate dimension</returns>
    ''' <remarks>Only call for a frame size answer. Does not test to see if the answer provided is the tip to tip answer</remarks>
    Public Overridable Function GetOverallHeightDimension(SourceWindowset As AWindowset) As Dimension
        GetOverallHeightDimension = Nothing
        Dim heightDim As Dimension = Nothing
        Dim DimTargetSizeType As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")
        If DimTargetSizeType IsNot Nothing Then
            ' Any backend name other than "Frame Size" falls through to the tip-to-tip dimension.
            Select Case DimTargetSizeType.CurrentAnswerBackendName
                Case "Frame Size"
                    heightDim = SourceWindowset.Dimensions("Overall Frame Height")
                Case Else
                    heightDim = SourceWindowset.Dimensions("TipToTip Height")

            End Select
        End If

        Return heightDim
    End Function

    ''' <summary>
    ''' Update dimensions for Nomenclature nodes
    ''' </summary>
    ''' <param name="args">Argument that has needed values to update nomencalture values</param>
    ''' <remarks>Should only be called if configuration dimension is absent from nomenclature's product assembly</remarks>
    Public Overridable Sub UpdateNomenclatureDimensions(args As UpdateNomenclatureDimensionsParameters)
        Dim settings As DimensionWorkflowSettingsTS
        settings = DimensionWorkflowSettingsTS.GetSettings(args.WindowGroup)

        Select Case settings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.SharedDimensions
                ' Shared dimensions are copied only for a group with exactly one windowset.
                If (args IsNot Nothing AndAlso args.WindowGroup IsNot Nothing AndAlso _
                                args.WindowGroup.WindowSets IsNot Nothing AndAlso args.WindowGroup.WindowSets.Count = 1) Then
                    Dim windowset As AWindowset = args.WindowGroup.WindowSets(0)

                    Dim dimTargetSizeType As Dimension = windowset.Dimensions("TipToTip Measurement Type")
                    Dim nomDimTargetSizeType As Dimension = args.NomenclatureDimensions("TipToTip Measurement Type")
                    Dim desiredwidth As Dimension
                    Dim desiredheight As Dimension
                    Dim nomdesiredwidth As Dimension
                    Dim nomdesiredheight As Dimension

                    Dim getFrameSize As Boolean = (dimTargetSizeType IsNot Nothing AndAlso dimTargetSizeType.CurrentAnswer IsNot Nothing AndAlso dimTargetSizeType.CurrentAnswer.BackendName = "Frame Size")

                    ' IIf evaluates both lookups. The frame or tip-to-tip desired size is chosen
                    ' by the measurement type, and either way it lands in the nomenclature
                    ' "Desired Width"/"Desired Height".
                    desiredwidth = DirectCast(IIf(getFrameSize, windowset.Dimensions("Desired Width"), windowset.Dimensions("Desired TipToTip Width")), Dimension)
                    desiredheight = DirectCast(IIf(getFrameSize, windowset.Dimensions("Desired Height"), windowset.Dimensions("Desired TipToTip Height")), Dimension)

                    nomdesiredwidth = args.NomenclatureDimensions("Desired Width")
                    nomdesiredheight = args.NomenclatureDimensions("Desired Height")
                    If dimTargetSizeType IsNot Nothing AndAlso nomDimTargetSizeType IsNot Nothing Then
                        Dim Ans As Answer = dimTargetSizeType.CurrentAnswer
                        If Ans IsNot Nothing AndAlso Not Ans.IsBlankAnswer Then
                            Dim bFound As Boolean = False
                            Dim BlankAns As Answer = Nothing
                            For Each tempAns As Answer In nomDimTargetSizeType.Answers
                                ' The first visible blank answer is kept as a fallback.
                                If BlankAns Is Nothing AndAlso tempAns.IsBlankAnswer AndAlso tempAns.Visible Then BlankAns = tempAns 'get the first visible B A.
                                If tempAns.Visible AndAlso tempAns.BackendName = Ans.BackendName Then
                                    bFound = True
                                    nomDimTargetSizeType.SetCurrentAnswerAndAnsweredBy(tempAns, AnsweredBy.ProgramDefault)
                                    Exit For
                                End If
                            Next
                            ' When no visible match and no blank answer exist, the nomenclature
                            ' measurement type keeps its previous answer.
                            If Not bFound AndAlso BlankAns IsNot Nothing Then
                                nomDimTargetSizeType.SetCurrentAnswerAndAnsweredBy(BlankAns, AnsweredBy.ProgramDefault)
                            End If
                        End If
                    End If

                    ' A value of -1 means the desired size is unset, so it is not copied.
                    If desiredwidth IsNot Nothing AndAlso nomdesiredwidth IsNot Nothing AndAlso desiredwidth.Value <> -1 Then
                        nomdesiredwidth.SetValueAndAnsweredBy(desiredwidth.Value, AnsweredBy.ProgramDefault)
                    End If

                    If desiredheight IsNot Nothing AndAlso nomdesiredheight IsNot Nothing AndAlso desiredheight.Value <> -1 Then
                        nomdesiredheight.SetValueAndAnsweredBy(desiredheight.Value, AnsweredBy.ProgramDefault)
                    End If

                End If

            Case Else
                Dim nomHeightDim As Dimension
                Dim nomWidthDim As Dimension = args.NomenclatureDimensions.FindByType(MeasurementTypes.Width)
                If nomWidthDim IsNot Nothing Then
                    Dim groupWidth As Single = args.WindowGroup.GetWidth()
                    ' Widths at or below the compare tolerance count as no size and are cleared to
                    ' -1, not answered.
                    If groupWidth > nomWidthDim.CompareValueTolerance Then
                        nomWidthDim.SetValueAndAnsweredBy(groupWidth, AnsweredBy.ProgramDefault)
                    Else
                        nomWidthDim.SetValueAndAnsweredBy(-1, AnsweredBy.UnAnswered)
                    End If
                End If
                nomHeightDim = args.NomenclatureDimensions.FindByType(MeasurementTypes.Height)
                If nomHeightDim IsNot Nothing Then
                    Dim groupHeight As Single = args.WindowGroup.GetHeight()
                    If groupHeight > nomHeightDim.CompareValueTolerance Then
                        nomHeightDim.SetValueAndAnsweredBy(groupHeight, AnsweredBy.ProgramDefault)
                    Else
                        nomHeightDim.SetValueAndAnsweredBy(-1, AnsweredBy.UnAnswered)
                    End If
                End If

        End Select

        ' This happens for every workflow once the nomenclature has been updated.
        args.WindowGroup.PropertyBag.Remove("WindowsetLimitationsMustReferenceWindowset")
    End Sub

    ''' <summary>
    ''' Used to adjust the desired Height for visibility during product search
    ''' </summary>
    ''' <param name="SourceWindowset">The source window</param>
    ''' <returns>true if successful else false</returns>
    ''' <remarks> If called during processing of an old dim when custom height dimensions are not visible, place into code before leaving the CommonApplyOldDimensions so custom size not cleared. 
    ''' If calling not during old dim proccessing then call to alter desired heights during product search but remember to call function again in CommonApplyOldDimensions</remarks>
    Protected Overridable Function AdjustDesiredSizeDuringProductSearch(SourceWindowset As AWindowset, hitLimitation As Boolean) As Boolean
        Dim wfSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)
        Dim incrementToTry As Single = 0 'inches
        Dim heightOffsetBeforeIncrement As Single = 0 'inches
        GetProductSearchDesiredSizeAdjustmentSettings(incrementToTry, heightOffsetBeforeIncrement)
        ' This also stops a division by zero in the floor steps below.
        If incrementToTry <= 0 Then Return False 'if setting is incorrect, just skip out.

        ' Only single-row windowsets are adjusted.
        If SourceWindowset.NumberHigh > 1 Then
            Return False 'no help for this case.
        End If

        If Not hitLimitation Then Return False 'only logic where one phantom scenario can occur at the moment.

        Dim numCustomCallWidths As Integer = 0
        Dim customCallHeightExists As Boolean = False
        Dim standardCallWidth As Single = 0
        If Not SharedLibrary.QnAHelpers.UsingWindowsetCallSizes(SourceWindowset) Then
            For Each win As AWindow In SourceWindowset.Windows
                If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(win.Dimensions("Call Width")) Then
                    numCustomCallWidths += 1
                Else
                    ' Real widths of the standard windows are summed so that they can be
                    ' subtracted from the desired width.
                    standardCallWidth += win.Width
                End If
                If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(win.Dimensions("Call Height")) Then
                    customCallHeightExists = True
                End If
            Next
        Else
            Dim allOK As Boolean = True
            Dim overallCallWidthDim As Dimension = Nothing
            Dim overallCallHeightDim As Dimension = Nothing
            ' The frame-size flag returned here is not used.
            GetOverallCallSizes(SourceWindowset, overallCallWidthDim, overallCallHeightDim, allOK)
            If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(overallCallWidthDim) Then
                ' A custom overall call width makes every column count as custom.
                numCustomCallWidths = SourceWindowset.NumberWide
            End If
            If SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(overallCallHeightDim) Then
                customCallHeightExists = True
            End If
        End If
        If numCustomCallWidths = 0 And Not customCallHeightExists Then
            Return False  'no customCall sizes, so we can't help.
        End If

        Dim desiredWidthDim As Dimension = SourceWindowset.Dimensions("Desired Width")
        Dim desiredHeightDim As Dimension = SourceWindowset.Dimensions("Desired Height")
        Dim newDesiredWidth As Single = 0
        Dim newDesiredheight As Single = 0
        Dim mullWidth As Single = 0
        For Each oMull As Mull In SourceWindowset.mulls
            mullWidth += oMull.Width
        Next
        Dim newWidth As Single
        If numCustomCallWidths > 0 AndAlso desiredWidthDim IsNot Nothing AndAlso desiredWidthDim.Value > 0 Then
            'determine the size left for the custom call widths: subtract the mulls and the call sizes of the normal call size windows from the desired width
            Dim basicWindowSizeNeeded As Single = desiredWidthDim.Value - mullWidth - standardCallWidth
            ' Each custom window has to grow by whole increments, so the spare width is rounded
            ' down to a multiple of increment times custom count. For example, desired 101, mulls
            ' 2, standard widths 30, two custom windows and increment 1 leave 69. That floors to
            ' 68, which gives a new width of 100.
            Dim customWidthIncrement As Single = incrementToTry * numCustomCallWidths
            'round down to the nearest increment, and add the mull / std width back in
            newWidth = customWidthIncrement * CSng(Math.Floor(basicWindowSizeNeeded / customWidthIncrement))
            newWidth += mullWidth + standardCallWidth
            ' A rounded width outside tolerance leaves newDesiredWidth at 0, which means no
            ' change.
            If DesiredSizeToleranceValidation(desiredWidthDim.Value, newWidth, wfSettings.DesiredSizeTolerance) = eDesiredSizeValidationResults.WithinTolerance Then
                newDesiredWidth = newWidth
            End If

        End If

        If customCallHeightExists AndAlso desiredHeightDim IsNot Nothing AndAlso desiredHeightDim.Value > 0 Then
            'round note: Offset begin used (if necessary).  The amount of increment used to go to total amount within range, 2. add offset back.
            Dim newHeightPreOffset As Single = incrementToTry * CSng(Math.Floor((desiredHeightDim.Value - heightOffsetBeforeIncrement) / incrementToTry)) + heightOffsetBeforeIncrement


            If DesiredSizeToleranceValidation(desiredHeightDim.Value, newHeightPreOffset, wfSettings.DesiredSizeTolerance) = eDesiredSizeValidationResults.WithinTolerance Then
                newDesiredheight = newHeightPreOffset
            End If
        End If
        Dim applied As Boolean = False

        If newDesiredheight > 0 Or newDesiredWidth > 0 Then
            'any adjustments of the Desired Widths relies on the tip to tip size being in full frame sizes.  Auto-apply will do this for you, but there's times
            'when users have been given overrides to change the tip to tip sizes.  If that is the case, we can't make any adjustments, so bail out.
            Dim okToProceed As Boolean = True
            ' The adjusted sizes assume full frame sizes. The measurement type is switched to
            ' "Frame Size" when that answer is visible, and the function proceeds only if the
            ' switch takes effect.
            If SharedLibrary.GetTipToTipType(SourceWindowset) <> TipToTipTypes.FrameSize Then
                okToProceed = False
                Dim TTTTypeDimension As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")
                If TTTTypeDimension IsNot Nothing Then

                    Dim FrameSizeAnswer As Answer = TTTTypeDimension.Answers("Frame Size")
                    If FrameSizeAnswer IsNot Nothing AndAlso FrameSizeAnswer.Visible Then
                        SourceWindowset.TrackDimensionChange(TTTTypeDimension, FrameSizeAnswer, AnsweredBy.ProgramDefault)
                        If SharedLibrary.GetTipToTipType(SourceWindowset) = TipToTipTypes.FrameSize Then
                            okToProceed = True
                        End If
                    End If
                End If

            End If

            If okToProceed Then
                If newDesiredWidth > 0 Then
                    SourceWindowset.TrackDimensionChange(desiredWidthDim, newDesiredWidth, AnsweredBy.ProgramDefault)
                End If

                If newDesiredheight > 0 Then
                    SourceWindowset.TrackDimensionChange(desiredHeightDim, newDesiredheight, AnsweredBy.ProgramDefault)
                End If

                ' This is True even when only one of width or height was changed.
                applied = True
            End If
        End If
        Return applied
    End Function

    ''' <summary>
    ''' Used to adjust the desired  Width for visibility during product search
    ''' </summary>
    ''' <param name="args">Argument used to adjust width</param>
    ''' <returns>true if successful else false</returns>
    ''' <remarks>Should only be called during series oriented ui</remarks>
    Protected Overridable Function AdjustDesiredSizeDuringProductSearch(args As ApplyNomenclatureDimensionsParameters, hitLimitation As Boolean) As Boolean
        Return AdjustDesiredSizeDuringProductSearch(args.WindowGroup.WindowSets(0), hitLimitation)
    End Function

    Protected Overridable Sub GetProductSearchDesiredSizeAdjustmentSettings(ByRef incrementToTry As Single, ByRef heightOffsetBeforeIncrement As Single)
        'Determines the increment that the shared height and widths should be incremented by.
        'By default, tries every inch/mm until they fall within the size range.
        If DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.eInches Then
            ' Backends in inches step by 1. All others step by 0.25.
            incrementToTry = 1
        Else
            incrementToTry = 0.25
        End If

        'defines if there's a height offset (largely unused, but allowed for).
        heightOffsetBeforeIncrement = 0
    End Sub

    Public Overridable Function GetBestStandardWindowAnswer(windowset As AWindowset, callSizeName As String, TotalWindowsetSize As Single) As Answer
        'we want that size that works the best for the entire windowset.

        Dim mullDirection As MullOrientations = MullOrientations.VerticalMull
        Dim numMasterWindows As Integer = windowset.NumberWide

        Dim bestAnswer As Answer = Nothing

        Dim workflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(windowset)


        ' Heights use rows and horizontal mulls. Anything else uses columns and vertical mulls.
        If callSizeName = "Call Height" Then
            mullDirection = MullOrientations.HorizontalMull
            numMasterWindows = windowset.NumberHigh
        End If

        Dim newTotalWindowSize As Single = TotalWindowsetSize
        For Each oMull As Mull In windowset.mulls
            If oMull.MullOrientation = mullDirection Then
                newTotalWindowSize -= oMull.Value
            End If
        Next
        ' For example, total 100 with one vertical mull of 2 over 2 columns gives 49 per window.
        Dim windowsetSizeForWindow As Single = newTotalWindowSize / numMasterWindows 'we need the size in the direction of the mull


        ' The first window that yields an answer decides for the whole windowset.
        For Each win As AWindow In windowset.Windows
            Dim winSizeDim As Dimension = win.Dimensions(callSizeName)

            If winSizeDim IsNot Nothing Then
                'corner call heights and split single sash call widths have to fall within the tolerance
                Dim enforceTolerance As Boolean = (windowset.ProductConfiguration = ProductConfigurations.eCorner AndAlso callSizeName = "Call Height") _
                    OrElse (windowset.ProductConfiguration = ProductConfigurations.eSplitSingleSash AndAlso callSizeName = "Call Width")
                Dim baSizeDim As Answer = GetBestDimAnswer(winSizeDim, windowsetSizeForWindow, workflowSettings, enforceTolerance)
                If baSizeDim IsNot Nothing Then
                    'set this as the best.
                    bestAnswer = baSizeDim
                    Exit For
                End If
            End If
        Next
        Return bestAnswer

    End Function
    Public Overridable Function GetBestDimAnswer(SourceDim As Dimension, TargetSize As Single, settings As DimensionWorkflowSettingsTS, Optional EnforceTolerance As Boolean = False) As Answer
        'loops through the dimension SourceDim and finds the answer that is best for TargetSize
        Dim tester As Answer = Nothing
        For Each ans As Answer In SourceDim.Answers
            ' Answers that are zero or negative, such as custom answers, are never picked.
            If ans.Visible AndAlso ans.FloatValue > 0 Then
                If Not EnforceTolerance OrElse DesiredSizeToleranceValidation(TargetSize, ans.FloatValue, settings.DesiredSizeTolerance) = eDesiredSizeValidationResults.WithinTolerance Then
                    ' When equal to the target, the first answer found stays, because neither
                    ' replacement test passes.
                    If tester Is Nothing Then
                        tester = ans
                    Else 'we know both tester and the ba are non-zero
                        ' The current pick is replaced by any smaller answer while it is above the
                        ' target, and by a larger one not exceeding the target while it is below.
                        ' Whatever the answer order, the result is the largest answer at or below
                        ' TargetSize, or the smallest one above it if none fits below. For
                        ' example, with answers 60, 40, 45 and a target of 50, the pick goes 60 to
                        ' 40 to 45.
                        If (tester.FloatValue > TargetSize AndAlso ans.FloatValue < tester.FloatValue) _
                            OrElse (tester.FloatValue < TargetSize AndAlso ans.FloatValue <= TargetSize AndAlso ans.FloatValue > tester.FloatValue) Then
                            tester = ans
                        End If
                    End If
                End If
            End If
        Next
        GetBestDimAnswer = tester

    End Function

End Class
