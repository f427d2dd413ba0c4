' Decides which dimensions of a window, windowset or call-size pair are shown to the user and
' whether they are locked, and sets an angled mull's width from its two corner widths. Shape
' filtering builds the list of measurement types a shape allows, then walks a fixed master list
' and shows or hides each dimension the source list actually holds. The low-level setters reset or
' set visibility, the lock flags and common logic values; the grow-size setter uses the
' geometric-name check to decide locking. A comma-separated condition string can be tested against
' window, windowset, wrapping and grille questions, and two overloads supply the missing window or
' windowset before calling the full form. Call-size filtering leaves only width answers found in
' the data visible, plus the heights paired with the current width, then hands off to a routine
' for the current workflow.
Partial Public Class NonCS_DimensionLogic
    Inherits Global.WeltaRia.VSAPKLibrary

    #Region "Shape & Orientation-Driven Availability"

#Region "Availability Filter/Set Methods"
    ''' <summary>
    ''' Two lists drive the result: AllDimensions holds every type this method may touch, and
    ''' DimensionsToList holds the subset the shape allows. The final loop then shows or hides each
    ''' present dimension. Example for GsPr: width, height, head length, special angle side, angle 1
    ''' and depth are shown; angles 2 and 3 are shown only when angle 1's answer is Yes; radius and
    ''' end caps are hidden.
    ''' </summary>
    Private Sub FilterDimensionsByShape(ByVal SourceDimensions As DimensionList, ByVal SourceShape As WindowTypes)
        'Each copy of this function must define which dimensions should be available to this window/windowset according to its shape
        'We will start by assuming that all are unavailable.  Desired ones are turned on according to shape
        Dim AllDimensions As New List(Of MeasurementTypes)
        Dim DimensionsToList As New List(Of MeasurementTypes)
        Dim TargetDimension As Dimension
        Dim CurrentDimension As MeasurementTypes

        ' Channel, FrameShortSide, FrameRadiusPointOffset and FrameOffsetRadial are listed here,
        ' but no shape below adds them, so they end up hidden whenever they are present.
        AllDimensions.Add(MeasurementTypes.WholeUnitWidth)
        AllDimensions.Add(MeasurementTypes.WholeUnitHeight)
        AllDimensions.Add(MeasurementTypes.FrameHeadLength)
        AllDimensions.Add(MeasurementTypes.FrameSpecialAngleSide)
        AllDimensions.Add(MeasurementTypes.FrameAngle1)
        AllDimensions.Add(MeasurementTypes.FrameAngle2)
        AllDimensions.Add(MeasurementTypes.FrameAngle3)
        AllDimensions.Add(MeasurementTypes.FrameRadius)
        AllDimensions.Add(MeasurementTypes.LeftEndCapOverhang)
        AllDimensions.Add(MeasurementTypes.RightEndCapOverhang)
        AllDimensions.Add(MeasurementTypes.Depth)
        AllDimensions.Add(MeasurementTypes.Channel)
        AllDimensions.Add(MeasurementTypes.FrameShortSide)
        AllDimensions.Add(MeasurementTypes.FrameRadiusPointOffset)
        AllDimensions.Add(MeasurementTypes.FrameOffsetRadial)

        ' None also matches none of the Select blocks below, so every listed dimension is hidden
        ' for it.
        If SourceShape <> WindowTypes.None Then
            'If the shape is not specified, no dimensions are available
            DimensionsToList.Add(MeasurementTypes.WholeUnitWidth)
            DimensionsToList.Add(MeasurementTypes.WholeUnitHeight)
        End If

        Select Case SourceShape
            ' A shape can appear in several of these blocks, so its allowed set is the union of
            ' every block it matches; BowRt, for example, collects width, height, head length,
            ' both end caps and depth.
            Case WindowTypes.EqualLeg, WindowTypes.UnequalLeg, WindowTypes.GsPr, WindowTypes.GsRt, WindowTypes.SemicircleRight, WindowTypes.DualRadLt, WindowTypes.DualRadRt, WindowTypes.TriUniLf, WindowTypes.BowMid, WindowTypes.BowRt, WindowTypes.Triradial
                'In 2012, special side, called FrameHeadLength for some reason... is allowed to vary
                DimensionsToList.Add(MeasurementTypes.FrameHeadLength)
        End Select

        ' Pentagon matches no other block, so it ends up with only width, height and this special
        ' angle side.
        If SourceShape = WindowTypes.GsPr OrElse SourceShape = WindowTypes.GsRt OrElse SourceShape = WindowTypes.Pentagon Then
            'Only these shapes allow the special right side to vary
            DimensionsToList.Add(MeasurementTypes.FrameSpecialAngleSide)
        End If

        Select Case SourceShape
            Case WindowTypes.EqualLeg, WindowTypes.UnequalLeg, WindowTypes.Circle, WindowTypes.GsPr, WindowTypes.GsRt, WindowTypes.Elliptical
                'When these shapes are selected, users can only set the angular degrees of the true angle
                DimensionsToList.Add(MeasurementTypes.FrameAngle1)
                'Test; is this variable?
                Dim dimFlexFrame As Dimension = SourceDimensions.FindByType(MeasurementTypes.FrameAngle1)
                If Not dimFlexFrame Is Nothing Then
                    If Not dimFlexFrame.CurrentAnswer Is Nothing Then
                        If dimFlexFrame.CurrentAnswer.BackendName = "Yes" Then
                            DimensionsToList.Add(MeasurementTypes.FrameAngle2)
                            DimensionsToList.Add(MeasurementTypes.FrameAngle3)
                        End If
                    End If
                End If
                'End of Test

        End Select

        Select Case SourceShape
            ' Radius is offered for these shapes; SemicircleRight, DualRadLt, DualRadRt, TriUniLf
            ' and Triradial also received head length above.
            Case WindowTypes.Radial, WindowTypes.SemicircleLeft, WindowTypes.SemicircleRight, WindowTypes.DualRadLt, WindowTypes.DualRadRt, WindowTypes.TriUniLf, WindowTypes.TriUniRt, WindowTypes.LeftGothic, WindowTypes.RightGothic, WindowTypes.TriRad, WindowTypes.Triradial
                'These shapes may expose the radius dimension
                DimensionsToList.Add(MeasurementTypes.FrameRadius)
        End Select

        'Determine whether end cap data is available
        Select Case SourceShape
            ' Both overhangs are always added as a pair, and Octagon is the only shape here
            ' outside the bow family.
            Case WindowTypes.BowFt, WindowTypes.BowMid, WindowTypes.BowLt, WindowTypes.BowRt, WindowTypes.Octagon
                'These shapes expose end caps
                DimensionsToList.Add(MeasurementTypes.LeftEndCapOverhang)
                DimensionsToList.Add(MeasurementTypes.RightEndCapOverhang)
        End Select

        'Determine whether tapered depth is available
        'Coverity issue CID 11960 - this case statement made picky
        Select Case SourceShape
            ' Only these shapes get a depth entry; for example, UnequalLeg, GsRt, SemicircleRight
            ' and BowMid are not listed, so their depth is hidden.
            Case WindowTypes.EqualLeg, WindowTypes.Circle, WindowTypes.GsPr, WindowTypes.SemicircleLeft, WindowTypes.DualRadLt, WindowTypes.TriUniLf, WindowTypes.LeftGothic, WindowTypes.BowLt, WindowTypes.BowRt
                DimensionsToList.Add(MeasurementTypes.Depth)
        End Select

        ' Lookup goes by type from the master list, so a dimension whose type is not in
        ' AllDimensions keeps whatever visibility it had before this call.
        For Each CurrentDimension In AllDimensions
            TargetDimension = SourceDimensions.FindByType(CurrentDimension)
            'If there is no dimension of this type present, we'll keep going
            If Not TargetDimension Is Nothing Then
                If DimensionsToList.Contains(CurrentDimension) Then
                    TargetDimension.Visible = True
                Else
                    TargetDimension.Visible = False
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Restores a dimension to a clean state before other filtering rules apply. Visibility takes
    ''' the given default, and the common logic value, both lock flags and the all-units requirement
    ''' are cleared. A Nothing dimension is ignored, so the result of a name lookup can be passed in
    ''' directly.
    ''' </summary>
    Public Sub ResetDimensionAvailability(ByVal SourceDimension As Dimension, ByVal DefaultVisibility As Boolean)
        'Reset the dimension entirely to start a fresh slate of logic modification.
        If Not SourceDimension Is Nothing Then
            SourceDimension.Visible = DefaultVisibility
            '8.80 NA SAR - DimensionEvents provided for dimensions.
            SourceDimension.CommonLogicValue = CommonLogicValues.None
            SourceDimension.Locked = False
            SourceDimension.CommonLocked = CommonLock.Unlocked
            SourceDimension.RequireAllUnitsInWindowSetSelected = False
        End If
    End Sub


    ''' <summary>
    ''' Visibility takes Availability, and the common logic value and common lock are cleared either
    ''' way. With GrowSize on, the dimension is unlocked unless its backend name is one of the
    ''' geometric-specific names, which stay locked; with GrowSize off it is always locked. Example:
    ''' GrowSize True on Frame Radius gives Locked True, and on Hold Width gives Locked False.
    ''' </summary>
    Public Sub SetWindowDimensionAvailabilityStandard(ByVal GrowSize As Boolean, ByVal SourceDimension As Dimension, ByVal Availability As Boolean)

        If GrowSize = True Then
            'UI v2.0 Common Setter logic
            '8.80 NA SAR - True and False are no longer supported for Boolean any longer and should have been converted to CommonLogicValues enumeration values
            SourceDimension.CommonLogicValue = CommonLogicValues.None
            SourceDimension.Visible = Availability
            SourceDimension.CommonLocked = CommonLock.Unlocked 'Make sure that older caused groups are now uncaused
            ' Locked is cleared first and only then set again for geometric-specific names, so
            ' under grow size the final state depends on the name check alone.
            SourceDimension.Locked = False
            If IsDimensionGeometricSpecific(SourceDimension) = True Then SourceDimension.Locked = True
        Else
            'UI v2.0 Common Setter logic
            '8.80 NA SAR - True and False are no longer supported for Boolean any longer and should have been converted to CommonLogicValues enumeration values
            SourceDimension.CommonLogicValue = CommonLogicValues.None 'Make sure that older caused groups are now uncaused
            SourceDimension.Visible = Availability
            SourceDimension.CommonLocked = CommonLock.Unlocked 'Make sure that older caused groups are now uncaused
            SourceDimension.Locked = True
        End If

    End Sub

    ''' <summary>
    ''' Locks the dimension whenever either flag is set: GrowSize False with tip-to-tip False leaves
    ''' it unlocked, and any True locks it. Unlike the window-level setter, the common logic value
    ''' and common lock are left untouched, and a Nothing dimension is ignored.
    ''' </summary>
    Public Sub SetWindowsetDimensionAvailabilityStandard(ByVal GrowSize As Boolean, ByVal MeasuringByTipToTip As Boolean, ByVal SourceDimension As Dimension, ByVal Availability As Boolean)
        If Not SourceDimension Is Nothing Then
            SourceDimension.Visible = Availability
            SourceDimension.Locked = GrowSize Or MeasuringByTipToTip
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when every given name resolves to an item in the list. It stops at the
    ''' first missing name, and an empty argument list yields True.
    ''' </summary>
    Public Function DimensionListContains(ByVal SourceList As DimensionList, ByVal ParamArray CheckValues() As String) As Boolean
        Dim Target As String
        For Each Target In CheckValues
            If IsNothing(SourceList.Item(Target)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Matches the backend name exactly and case-sensitively against a fixed set of frame-geometry
    ''' names. The window-level setter uses the result to keep these dimensions locked even when
    ''' grow size is on.
    ''' </summary>
    Public Function IsDimensionGeometricSpecific(ByVal Dimension As Dimension) As Boolean
        Select Case Dimension.BackendName
            Case "Frame Short Side", "Frame Head Length", "Frame Radius", "Frame Minor Radius", "Frame Major Radius", "Frame X-Axis", "Frame Y-Axis", "Frame Radius Point Offset"
                Return True

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Sets only the plain lock and clears the common lock, leaving visibility and the common logic
    ''' value as they are.
    ''' </summary>
    Public Sub SetOverallLockedState(ByVal SourceDimension As Dimension, ByVal LockedState As Boolean)
        SourceDimension.Locked = LockedState
        SourceDimension.CommonLocked = CommonLock.Unlocked 'clear
    End Sub

    Public Function IsWindowsetMeasuringByTipToTip(ByVal SourceWindowset As AWindowset) As Boolean
        Return False
    End Function

    Public Function IsWindowGroupMeasuringByTipToTip(ByVal SourceWindowGroup As AWindowGroup) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Hides every dimension of the window except whole-unit width, whole-unit height and those
    ''' named Hold Width or Hold Height. Each hidden one goes through the window-level setter with
    ''' the windowset's grow-size flag, so it also takes that setter's locking rule. It then repeats
    ''' for each subunit, so the whole window tree is filtered, and KeepGrowVisible is cleared on
    ''' every pass.
    ''' </summary>
    Public Overridable Sub GarageDoorDimensionFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)

        Dim ChildDim As Dimension = Nothing
        SourceWindowset.KeepGrowVisible = False
        For Each ChildDim In SourceWindow.Dimensions
            ' Select Case True runs the first case whose expression is True. The four empty cases
            ' leave matching dimensions as they were, so only the Else branch changes anything.
            ' Width and height are matched by identity with the FindByType result, not by name.
            Select Case True
                Case SourceWindow.Dimensions.FindByType(MeasurementTypes.WholeUnitWidth) Is ChildDim
                Case SourceWindow.Dimensions.FindByType(MeasurementTypes.WholeUnitHeight) Is ChildDim
                Case ChildDim.BackendName = "Hold Width"
                Case ChildDim.BackendName = "Hold Height"
                Case Else
                    SetWindowDimensionAvailabilityStandard(SourceWindowset.GrowSize, ChildDim, False)
            End Select
        Next

        Dim CurWin As AWindow = Nothing
        For Each CurWin In SourceWindow.SubUnits
            GarageDoorDimensionFiltering(SourceWindowset, CurWin)
        Next

    End Sub


    ''' <summary>
    ''' Returns True for any value unless a derived class overrides it.
    ''' </summary>
    Public Overridable Function ValidFreeNumericDimensionInput(ByVal DimensionValue As Single) As Boolean
        Dim Result As Boolean = True   'assume
        Return Result
    End Function

    ''' <summary>
    ''' Sets the mull width to the sum of the two corner-width answers when the Mull Angle Type
    ''' answer is Angled Mull. Both values must be zero or more, and the write happens only when the
    ''' sum differs, so AnsweredBy is marked PKDirect only on an actual change. Example: sides of
    ''' 2.5 and 1.5 with a mull value of 3 give a value of 4; if the value is already 4, nothing
    ''' changes.
    ''' </summary>
    Public Overridable Sub CalculateWidthForAngledMull(ByVal mull As Mull)
        'Calculating the mull width when user selects Angle Mull type
        Dim CheckQuestionAngleMullType As ExtensibleMullQuestion
        CheckQuestionAngleMullType = mull.Questions.Item("Mull Angle Type")
        If Not CheckQuestionAngleMullType Is Nothing Then
            If Not CheckQuestionAngleMullType.CurrentAnswer Is Nothing Then
                If CheckQuestionAngleMullType.CurrentAnswer.BackendName = "Angled Mull" Then
                    Dim CheckQuestionSide1CornerMullWidth As ExtensibleMullQuestion
                    Dim CheckQuestionSide2CornerMullWidth As ExtensibleMullQuestion
                    CheckQuestionSide1CornerMullWidth = mull.Questions.Item("Side 1 Corner Mull Width")
                    CheckQuestionSide2CornerMullWidth = mull.Questions.Item("Side 2 Corner Mull Width")
                    If CheckQuestionSide1CornerMullWidth.CurrentFloatValue >= 0 AndAlso CheckQuestionSide2CornerMullWidth.CurrentFloatValue >= 0 Then
                        If (CheckQuestionSide1CornerMullWidth.CurrentFloatValue + CheckQuestionSide2CornerMullWidth.CurrentFloatValue) <> mull.Value Then
                            mull.Value = CheckQuestionSide1CornerMullWidth.CurrentFloatValue + CheckQuestionSide2CornerMullWidth.CurrentFloatValue
                            mull.MullValueAnsweredBy = AnsweredBy.PKDirect
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    Public Overridable Sub WindowsetDimensionSetting(ByRef SourceWindowset As AWindowset)

    End Sub

    Public Overridable Sub WindowDimensionSetting(ByRef SourceWindow As AWindow)

    End Sub

    ''' <summary>
    ''' Both filtering entry points pass straight to LookDimensionFiltering and are overridable, so
    ''' a derived class can replace or extend that behaviour.
    ''' </summary>
    Public Overridable Sub WindowsetDimensionFiltering(ByRef SourceWindowset As AWindowset)
        LookDimensionFiltering(SourceWindowset)
    End Sub

    Public Overridable Sub WindowDimensionFiltering(ByRef SourceWindow As AWindow)
        LookDimensionFiltering(SourceWindow)
    End Sub

    ''' <summary>
    ''' Returns True only when every comma-separated part containing || matches, and the loop exits
    ''' at the first failing part. Parts without || are skipped and leave the current result as it
    ''' was; an empty string or a Nothing window returns True. A part has four tokens (object type,
    ''' group, question, answer) or three (object type, question, answer), and with three the group
    ''' stays blank.
    ''' </summary>
    Public Overridable Function EvaluateDimensionFilteringQuestionCondition(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal sCondition As String) As Boolean
        Dim bReturn As Boolean = True

        If Not SourceWindow Is Nothing Then
            If sCondition.Length > 0 Then
                Dim strParts() As String = sCondition.Split(",".ToCharArray)
                Dim strPart As String
                Dim strTokens() As String
                Dim currTok As Integer
                Dim currObjectType As String
                Dim currQGName As String
                Dim currQName As String
                Dim currAnswerBEName As String
                Dim currDimUsed As Dimension = Nothing
                Dim currQuestionUsed As Question
                Dim currQGroupUsed As QuestionGroup
                For Each strPart In strParts
                    If strPart.Contains("||") Then
                        '// The format of the passed condition parameter should be as follows:
                        '// "WINDOW||QUESTIONGROUPNAME||QUESTIONNAME||ANSWERBACKENDNAME,WINDOW||DIMENSION||DIMENSIONBACKENDNAME||DIMENSIONVALUE"
                        bReturn = False
                        currObjectType = ""
                        currQGName = ""
                        currQName = ""
                        currAnswerBEName = ""
                        strTokens = Split(strPart, "||")
                        ' Token positions depend on the count. For WINDOW||Dimension||Frame
                        ' Radius||12 the group is Dimension, the name is Frame Radius and the
                        ' expected answer is 12. With three tokens, position 1 is the question and
                        ' position 2 the answer. With two tokens only the object type is set; with
                        ' five or more, only the object type and position 3 are kept.
                        For currTok = 0 To UBound(strTokens)
                            If currTok = 0 Then
                                currObjectType = strTokens(currTok)
                            ElseIf currTok = 1 Then
                                If strTokens.Length = 3 Then
                                    currQName = strTokens(currTok)
                                ElseIf strTokens.Length = 4 Then
                                    currQGName = strTokens(currTok)
                                End If
                            ElseIf currTok = 2 Then
                                If strTokens.Length = 3 Then
                                    currAnswerBEName = strTokens(currTok)
                                ElseIf strTokens.Length = 4 Then
                                    currQName = strTokens(currTok)
                                End If
                            ElseIf currTok = 3 Then
                                currAnswerBEName = strTokens(currTok)
                            End If
                        Next
                        ' The object type is compared in upper case, so WINDOW and Window match
                        ' alike; an empty or unknown type leaves the part False.
                        If Len(currObjectType) > 0 Then
                            Select Case currObjectType.ToUpper
                                Case "Window".ToUpper
                                    If Not SourceWindow Is Nothing Then
                                        ' The group name Dimension, compared case-sensitively,
                                        ' switches to a dimension lookup by name. The expected
                                        ' value may then be either the current answer's backend
                                        ' name or the text of the dimension's Value.
                                        If currQGName = "Dimension" Then
                                            currDimUsed = SourceWindow.Dimensions(currQName)
                                            If Not currDimUsed Is Nothing Then
                                                If currDimUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                currDimUsed.Value.ToString = currAnswerBEName Then
                                                    bReturn = True
                                                End If
                                            End If
                                        Else
                                            ' For a window, the group token names a question group
                                            ' and the question is looked up inside it; a missing
                                            ' group or question leaves the part False.
                                            currQGroupUsed = SourceWindow.QuestionGroups(currQGName)
                                            If Not currQGroupUsed Is Nothing Then
                                                currQuestionUsed = currQGroupUsed.Questions(currQName)
                                                If Not currQuestionUsed Is Nothing Then
                                                    ' A question matches on its answer backend name, its
                                                    ' string value or the text of its float value, so a
                                                    ' condition can name either a list answer or a typed
                                                    ' value.
                                                    If currQuestionUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                    currQuestionUsed.CurrentStringValue = currAnswerBEName OrElse
                                                    currQuestionUsed.CurrentFloatValue.ToString = currAnswerBEName Then
                                                        bReturn = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Case "Windowset".ToUpper
                                    If Not SourceWindowset Is Nothing Then
                                        If currQGName = "Dimension" Then
                                            currDimUsed = SourceWindowset.Dimensions(currQName)
                                            If Not currDimUsed Is Nothing Then
                                                If currDimUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                   currDimUsed.Value.ToString = currAnswerBEName Then
                                                    bReturn = True
                                                End If
                                            End If
                                        Else
                                            ' At windowset level the question comes straight from
                                            ' LayoutQuestions by name, and the group token is not
                                            ' used.
                                            currQuestionUsed = SourceWindowset.LayoutQuestions(currQName)
                                            If Not currQuestionUsed Is Nothing Then
                                                If currQuestionUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                               currQuestionUsed.CurrentStringValue = currAnswerBEName OrElse
                                               currQuestionUsed.CurrentFloatValue.ToString = currAnswerBEName Then
                                                    bReturn = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Case "Wrapping".ToUpper
                                    'These QAndA types may not exist on all AWindowset types
                                    Dim currWrapping As MIREVELWrapping = Nothing
                                    ' With a windowset present, all of its parent wrappings are
                                    ' searched; the window's own parent wrapping is used only when
                                    ' there is no windowset. One wrapping with a matching question
                                    ' is enough to make the part True.
                                    Dim WrappingList As New WrappingList
                                    If Not SourceWindowset Is Nothing Then
                                        WrappingList.AddRange(SourceWindowset.ParentWrapping)
                                    ElseIf Not SourceWindow Is Nothing Then
                                        WrappingList.Add(SourceWindow.ParentWrapping)
                                    End If
                                    If WrappingList.Count > 0 Then
                                        For Each currWrapping In WrappingList
                                            currQGroupUsed = currWrapping.QuestionGroups(currQGName)
                                            If Not currQGroupUsed Is Nothing Then
                                                currQuestionUsed = currQGroupUsed.Questions(currQName)
                                                If Not currQuestionUsed Is Nothing Then
                                                    If currQuestionUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentStringValue = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentFloatValue.ToString = currAnswerBEName Then
                                                        bReturn = True
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If

                                Case "Grille App".ToUpper
                                    'These QAndA types may not exist on all AWindowset types
                                    If Not SourceWindow Is Nothing AndAlso Len(currQName) > 0 Then
                                        ' The question is looked up directly on the window's
                                        ' grille app, and an empty question name leaves the part
                                        ' False.
                                        Dim currGrilleApp As AGrilleApp = SourceWindow.Grilleapp
                                        If Not currGrilleApp Is Nothing Then
                                            currQuestionUsed = currGrilleApp.Questions.Item(currQName)
                                            If Not currQuestionUsed Is Nothing Then
                                                If currQuestionUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentStringValue = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentFloatValue.ToString = currAnswerBEName Then
                                                    bReturn = True
                                                End If
                                            End If
                                        End If
                                    End If

                                Case "Grille Pattern".ToUpper
                                    'These QAndA types may not exist on all AWindowset types
                                    If Not SourceWindow Is Nothing AndAlso Len(currQName) > 0 Then
                                        Dim currGlass As Glass
                                        ' Every glass of the window is checked, and one matching
                                        ' glass is enough.
                                        For Each currGlass In SourceWindow.glass
                                            currQuestionUsed = currGlass.Questions.Item(currQName)
                                            If Not currQuestionUsed Is Nothing Then
                                                If currQuestionUsed.CurrentAnswerBackendName = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentStringValue = currAnswerBEName OrElse
                                                       currQuestionUsed.CurrentFloatValue.ToString = currAnswerBEName Then
                                                    bReturn = True
                                                End If
                                            End If
                                        Next
                                    End If

                                Case "Grille Question".ToUpper
                                    If Not SourceWindow Is Nothing Then
                                        Dim currGrielleQuestion As GrilleQuestion = Nothing
                                        ' Here the question token selects which grille object to
                                        ' compare. Grille Pattern matches on its GPI text, backend
                                        ' name or display name, and Grille App matches on its GAI
                                        ' text or display name; any other name leaves the part
                                        ' False.
                                        Select Case currQName.ToUpper
                                            Case "Grille Pattern".ToUpper
                                                If Not SourceWindow.Grillepattern Is Nothing Then
                                                    If SourceWindow.Grillepattern.GPI.ToString = currAnswerBEName OrElse
                                                       SourceWindow.Grillepattern.BackendName = currAnswerBEName OrElse
                                                       SourceWindow.Grillepattern.DisplayName = currAnswerBEName Then
                                                        bReturn = True
                                                    End If
                                                End If
                                            Case "Grille App".ToUpper
                                                If Not SourceWindow.Grilleapp Is Nothing Then
                                                    If SourceWindow.Grilleapp.GAI.ToString = currAnswerBEName OrElse
                                                       SourceWindow.Grilleapp.DisplayName = currAnswerBEName Then
                                                        bReturn = True
                                                    End If
                                                End If
                                        End Select
                                    End If
                            End Select
                        End If
                    End If
                    ' Stopping at the first failed part means later parts are never evaluated once
                    ' the result is False.
                    If bReturn = False Then Exit For
                Next
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Evaluates against the windowset's first window, or Nothing when it has none; in that case
    ''' the full overload returns True without checking any part. A Nothing windowset also returns
    ''' True.
    ''' </summary>
    Public Function EvaluateDimensionFilteringQuestionCondition(ByVal SourceWindowset As AWindowset, ByVal sCondition As String) As Boolean
        Dim bResult As Boolean = True
        If Not SourceWindowset Is Nothing Then
            Dim SourceWindow As AWindow = Nothing

            If SourceWindowset.Windows.Count > 0 Then
                SourceWindow = SourceWindowset.Windows.Item(0)
            End If

            bResult = EvaluateDimensionFilteringQuestionCondition(SourceWindowset, SourceWindow, sCondition)
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Uses the window's parent windowset so that Windowset and Wrapping parts can be resolved; a
    ''' Nothing window returns True.
    ''' </summary>
    Public Function EvaluateDimensionFilteringQuestionCondition(ByVal SourceWindow As AWindow, ByVal sCondition As String) As Boolean
        Dim bResult As Boolean = True

        If Not SourceWindow Is Nothing Then
            bResult = EvaluateDimensionFilteringQuestionCondition(SourceWindow.ParentWindowset, SourceWindow, sCondition)
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Looks up the allowed width-to-height call-size pairs by the windowset's short description.
    ''' </summary>
    Protected Overridable Function GetWindowsetCallSizeAnswers(SourceWindowset As AWindowset) As CallWidthToCallHeightList
        Return DataAccess.GetWindowsetCallSizeAnswers(SourceWindowset.ShortDescription)
    End Function

    ''' <summary>
    ''' Leaves only combinations present in the call-size data selectable in the Overall Call Width
    ''' and Overall Call Height answer lists, then dispatches to the workflow routine. Both
    ''' dimensions must exist for the filtering; otherwise control goes straight to the workflow
    ''' step.
    ''' </summary>
    Public Overridable Sub CallSizeFilteringWindowset(ByVal SourceWindowset As AWindowset)
        'Shared logic for inspecting XML data.
        Dim FoundLists As CallWidthToCallHeightList = GetWindowsetCallSizeAnswers(SourceWindowset)
        Dim PrevWidthID As Guid = Guid.Empty


        Dim WidthDimension As Dimension = SourceWindowset.Dimensions.Item("Overall Call Width")
        Dim HeightDimension As Dimension = SourceWindowset.Dimensions.Item("Overall Call Height")
        If Not WidthDimension Is Nothing Then
            If Not HeightDimension Is Nothing Then

                'Step 2:  Reset both dimensions' answer visiblities to false.
                ResetDimensionAvailability(WidthDimension, True)
                ResetDimensionAvailability(HeightDimension, True)

                Dim widthans As Answer
                For Each widthans In WidthDimension.Answers
                    widthans.Visible = False
                Next

                Dim heightans As Answer
                For Each heightans In HeightDimension.Answers
                    heightans.Visible = False
                Next

                'Step 3:  Mark all available widths as visible (set width first cause it's easy)
                Dim FoundList As CallWidthToCallHeight
                Dim FoundAnswer As Answer
                ' A width answer becomes visible if any pair references its ID; pair IDs with no
                ' matching answer are ignored.
                For Each FoundList In FoundLists
                    FoundAnswer = WidthDimension.Answers.Item(FoundList.WidthAnswerID)
                    If Not FoundAnswer Is Nothing Then
                        FoundAnswer.Visible = True
                    End If
                Next FoundList
                Dim GroupCheckProductFlag As Boolean = SharedLibrary.IsNomenclatureBrand(Me) 'AW-3666 isNomenclatureBrand check
                ' Width validation runs before the current width is read, so heights are filtered
                ' against whatever width answer that call leaves in place.
                SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(WidthDimension, GroupCheckProductFlag) 'AW-1845 and  08008  Code Review Issues

                'Step 4:  Mark the heights available for the current width as visible
                Dim heightans2 As Answer

                If Not WidthDimension.CurrentAnswer Is Nothing Then
                    PrevWidthID = WidthDimension.CurrentAnswer.ID
                End If
                ' Heights come only from pairs whose width ID equals the current width's ID.
                ' Example: if the data pairs width A with heights H1 and H2, and width B with H3,
                ' then selecting A shows only H1 and H2.
                For Each FoundList In FoundLists.SubSetByWidth(PrevWidthID)
                    heightans2 = HeightDimension.Answers.Item(FoundList.HeightAnswerID)
                    If Not heightans2 Is Nothing Then
                        heightans2.Visible = True
                    End If
                Next FoundList

                SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(HeightDimension, GroupCheckProductFlag) 'AW-1845 and  08008  Code Review Issues
                ' A dimension left with no visible answers is hidden entirely.
                If WidthDimension.Answers.VisibleAnswerCount <= 0 Then WidthDimension.Visible = False
                If HeightDimension.Answers.VisibleAnswerCount <= 0 Then HeightDimension.Visible = False
            End If
        End If

        'Step 5:  Inspect data accordingly and respond to User Selection (fire only another DR event)
        ' 8.80 NA SAR -need to move code here from Shared functionally so that
        'it can be driven by the Workflow type

        Dim wfSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowset)

        '' AW-6282: Dimension Library - initial dimension values are incorrect based on call size filter
        Select Case wfSettings.CurrentWorkFlow
            ' Only the VendorApp and InHome workflows have follow-up handling, and any other
            ' workflow ends here. This step runs even when the call-size dimensions are missing.
            Case DimensionWorkflowSettingsTS.WorkflowTypes.VendorApp
                VendorWF_CallSizeFilteringWindowset(SourceWindowset, wfSettings)
            Case DimensionWorkflowSettingsTS.WorkflowTypes.InHome
                InHomeWF_CallSizeFiltering(SourceWindowset, wfSettings)
        End Select
    End Sub

    Protected Overridable Function GetWindowCallSizeAnswers(SourceWindowset As AWindowset, SourceWindow As AWindow) As CallWidthToCallHeightList
        ' Window call-size pairs are keyed by the window's short description.
        Dim FoundLists As CallWidthToCallHeightList = DataAccess.GetWindowCallSizeAnswers(SourceWindow.ShortDescription)
        Return FoundLists
    End Function


    ''' <summary>
    ''' Returns an empty list rather than Nothing for a Nothing window, so the result can be
    ''' iterated directly. Otherwise, the window's own data access supplies targets for the given
    ''' measurement kind.
    ''' </summary>
    Protected Overridable Function GetWindowExtraDimensionCallSizeAnswers(Window As AWindow, CallSizeMeasurementKind As MeasurementTypes) As DimensionAnswerTargetValueList
        Dim FoundLists As New DimensionAnswerTargetValueList
        If Window IsNot Nothing Then

            FoundLists = Window.DataAccess.GetWindowExtraDimensionCallSizeAnswers(Window.ShortDescription, CallSizeMeasurementKind)

        End If
        Return FoundLists
    End Function
#End Region

    #End Region

End Class
