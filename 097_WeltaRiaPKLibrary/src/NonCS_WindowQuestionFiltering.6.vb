' Keeps window, mull and door question state consistent and validates questions for these units. A
' combination answer on one window is split into per-unit shapes that set each window's unit
' operation question. Mull filtering first runs a question-based pass that can set the mull's
' custom answer flag, and then locks the angle type; InitializeMull calls that filtering between
' any ADP setup and the MullHelper validity check. The dimension filtering methods hand their
' arguments to library routines by name. For stile and rail door subunits, answers are copied or
' dimensions reset before a question changes, and validation can recurse through subunits.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports PKDataAccess

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "Combo Windows"
    ''' <summary>
    ''' Writes the combination operation answer onto the unit operation question of one window. If
    ''' the combination question is visible but unanswered, the unit question is reset to its first
    ''' blank answer. Otherwise the combination backend name is split on "|" into one shape per
    ''' unit, and the window's position in the windowset picks its shape. For example, "A|B|C" in a
    ''' windowset 3 wide and 1 high gives the second window "B".
    ''' </summary>
    Protected Sub ComboOperation_SyncUnitAnswers(ByVal SourceWindow As AWindow, ByVal SourceWindowset As AWindowset)
        If SourceWindow IsNot Nothing AndAlso SourceWindowset IsNot Nothing Then
            Dim QComboOperation As Question = SourceWindow.QuestionGroups.FindQuestion("Combination Operation / Venting")
            ' The Else branch runs whenever this test fails, so a hidden combination question also
            ' goes down the split path.
            If QComboOperation.Visible = True AndAlso QComboOperation.IsNotAnswered(True) Then
                'If the combination operation has no answer...go ahead and set the unit operation to blank...just incase there is an answer there.
                Dim QUnitOperation As Question = ComboOperation_GetUnitOperationQuestion(SourceWindow)
                ' Blanking only happens when the unit question has no current answer or already
                ' holds one. The first blank answer in the Answers order is the one chosen.
                If QUnitOperation IsNot Nothing AndAlso (QUnitOperation.CurrentAnswer Is Nothing OrElse QUnitOperation.IsNotAnswered() = False) Then
                    For Each ans As Answer In QUnitOperation.Answers
                        If ans.IsBlankAnswer() Then
                            QUnitOperation.SetCurrentAnswerAndAnsweredBy(ans, AnsweredBy.RuleSet)
                            Exit For
                        End If
                    Next
                End If
            Else
                ' A backend name without "|" gives a single-element array, so only a one-unit
                ' windowset can pass the checks below.
                Dim QShapesArray() As String = QComboOperation.CurrentAnswerBackendName.Split(Convert.ToChar("|"))

                ' Only a single row or a single column is mapped, and the shape count must equal
                ' that row's or column's length. A 2x2 grid, or a 3-wide row given only 2 shapes,
                ' leaves the unit answers unchanged.
                If SourceWindowset.NumberWide > 1 AndAlso SourceWindowset.NumberHigh > 1 Then Exit Sub
                If SourceWindowset.NumberHigh = 1 AndAlso SourceWindowset.NumberWide <> QShapesArray.Length Then Exit Sub
                If SourceWindowset.NumberWide = 1 AndAlso SourceWindowset.NumberHigh <> QShapesArray.Length Then Exit Sub

                For i As Integer = 0 To SourceWindowset.Windows.Count - 1
                    ' The window is located by reference identity, and its index in Windows is
                    ' used directly as the index into the shapes array.
                    If SourceWindow Is SourceWindowset.Windows(i) Then
                        Dim QUnitOperation As Question = ComboOperation_GetUnitOperationQuestion(SourceWindow)
                        If QUnitOperation IsNot Nothing Then
                            QUnitOperation.SetCurrentAnswerByAnswerNameAndAnsweredBy(QShapesArray(i), AnsweredBy.RuleSet)
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "Mull Filtering"

    ''' <summary>
    ''' This method runs the mull filtering steps for the mull.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="SourceMull"></param>
    ''' <remarks></remarks>
    Public Overridable Sub MullFiltering(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindowset As AWindowset, ByVal SourceMull As Mull)
        ' The attribute-table step has an empty body, so the work here is the question-based
        ' custom-answer pass followed by the angle-type lock. Both private steps run before the
        ' lock.
        MullFilteringByAttributeTable(SourceWindowGroup, SourceWindowset, SourceMull)
        MullFilteringQuestionBased(SourceWindowGroup, SourceWindowset, SourceMull)
        LockMullAngleType(SourceMull)
    End Sub

    Private Sub MullFilteringByAttributeTable(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceWindowset As AWindowset, ByVal SourceMull As Mull)
        ' Mull Visibility is handled by MullFilterRecords.
    End Sub

    ''' <summary>
    ''' Because the Obsolete attribute's error flag is True, any compiled call to this function is
    ''' reported as an error.
    ''' </summary>
    <Obsolete("This has been replaced by MullFilteringWindowQuestionsApplies(WindowList, String, IList(Of Tuple(Of String, String, String)))", True)>
    Public Overridable Function MullFilteringAttributeStringApplies(ByVal WindowsToCheck As WindowList, ByVal ConditionString As String) As Boolean
        Dim myResult As Boolean = False
        If WindowsToCheck IsNot Nothing AndAlso ConditionString IsNot Nothing Then
            ' Each text segment after a "QuestionAnswer=" marker is one condition. Once commas are
            ' removed, a segment reads group:question:value. For example,
            ' "QuestionAnswer=G:Q:Yes," becomes the parts G, Q and Yes.
            Dim FilteringSplit() As String = Split(ConditionString, "QuestionAnswer=")
            If FilteringSplit.Length > 1 Then
                For Each thisWindow As AWindow In WindowsToCheck
                    Dim Passed As Boolean = False
                    For iCounter As Integer = 1 To FilteringSplit.Length - 1
                        'Strip out any commas to insure a proper parsing
                        Dim ConditionParts() As String = Split(FilteringSplit(iCounter).Replace(",", String.Empty), ":")
                        ' A segment that does not split into three parts is skipped, and so is one
                        ' whose group or question is missing. In both cases Passed keeps the value
                        ' left by the previous segment, so if the first segment is skipped the
                        ' window fails at the check below.
                        If ConditionParts.Length = 3 Then
                            Dim QuestionGroup As QuestionGroup = thisWindow.QuestionGroups(ConditionParts(0))
                            If QuestionGroup IsNot Nothing Then
                                Dim CurrentQuestion As Question = QuestionGroup.Questions(ConditionParts(1))
                                If CurrentQuestion IsNot Nothing Then
                                    Select Case CurrentQuestion.QuestionType
                                        Case QuestionTypes.ComboBox, QuestionTypes.MultiChoiceText
                                            If ConditionParts(2) = SharedLibrary.QnAHelpers.GetCurrentAnswersName(CurrentQuestion, SharedLibrary.NameTypes.BackendName) Then
                                                Passed = True
                                            Else
                                                Exit For
                                            End If
                                        Case QuestionTypes.FreeNumeric
                                            If ConditionParts(2) = CurrentQuestion.CurrentFloatValue.ToString Then
                                                Passed = True
                                            Else
                                                Exit For
                                            End If
                                        Case QuestionTypes.TextBox
                                            If ConditionParts(2) = CurrentQuestion.CurrentStringValue Then
                                                Passed = True
                                            Else
                                                Exit For
                                            End If
                                        Case Else
                                            Exit For
                                    End Select
                                End If
                            End If
                        End If
                        ' Within one window, the conditions are combined with AND: the first
                        ' mismatch stops checking that window.
                        If Passed = False Then Exit For
                    Next
                    ' Across windows, the result is OR: one window meeting every condition makes
                    ' the whole check true.
                    If Passed = True Then
                        myResult = True
                        Exit For
                    End If
                Next
            Else
                ' A string with no marker places no condition, so it passes.
                myResult = True
            End If
        End If
        Return myResult
    End Function

    ''' <summary>
    ''' Verifies whether the mull filter conditions on the mull question answers have been met.
    ''' </summary>
    ''' <param name="windowsToCheck"></param>
    ''' <param name="conditionString"></param>
    ''' <param name="windowQuestionConditions"></param>
    ''' <returns></returns>
    Public Overridable Function MullFilteringWindowQuestionsApplies(ByVal windowsToCheck As WindowList, ByVal conditionString As String,
                                                                    ByVal windowQuestionConditions As IList(Of Tuple(Of String, String, String))) As Boolean
        ' A null window list fails. An empty condition list passes before any window is looked at,
        ' so an empty window list with no conditions still returns True.
        If windowsToCheck Is Nothing Then
            Return False
        End If
        If windowQuestionConditions.Count = 0 Then
            Return True
        End If
        ' Each tuple holds a group name, a question name and the expected value. All tuples must
        ' match within one window, and any single window that matches them all is enough.
        For Each thisWindow As AWindow In windowsToCheck
            Dim passed As Boolean = False
            For Each thisConditionPair As Tuple(Of String, String, String) In windowQuestionConditions
                ' passed is reset for each tuple, so a missing group or question fails that tuple
                ' rather than keeping an earlier result.
                passed = False
                Dim conditionPartQuestionSet As QuestionGroup = thisWindow.QuestionGroups(thisConditionPair.Item1)
                If conditionPartQuestionSet IsNot Nothing Then
                    Dim currentQuestion As Question = conditionPartQuestionSet.Questions(thisConditionPair.Item2)
                    If currentQuestion IsNot Nothing Then
                        Select Case currentQuestion.QuestionType
                            Case QuestionTypes.ComboBox, QuestionTypes.MultiChoiceText
                                passed = (thisConditionPair.Item3 = currentQuestion.CurrentAnswerBackendName)
                            Case QuestionTypes.FreeNumeric
                                ' The "R" format with the invariant culture produces the same text
                                ' whatever the current locale is. For example, 1.5 always becomes
                                ' "1.5", never "1,5", so stored condition values compare the same
                                ' way everywhere.
                                passed = (thisConditionPair.Item3 = currentQuestion.CurrentFloatValue.ToString("R", CultureInfo.InvariantCulture))
                            Case QuestionTypes.TextBox
                                passed = (thisConditionPair.Item3 = currentQuestion.CurrentStringValue)
                            Case Else
                                passed = False
                        End Select
                    End If
                End If
                If Not passed Then
                    Exit For
                End If
            Next
            If passed Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Verifies whether the mull filter conditions applies to the mull.
    ''' </summary>
    ''' <param name="sourceMull"></param>
    ''' <param name="mullFilterConditions"></param>
    ''' <returns></returns>
    Public Overridable Function MullFilteringMullConditionsApply(ByVal sourceMull As Mull, ByVal mullFilterConditions As IList(Of String)) As Boolean
        ' Only an empty condition list passes. Any entry makes this fail regardless of the mull.
        Return (mullFilterConditions.Count = 0)
    End Function

    Protected Function MullOrientationMatches(ByVal SourceMull As Mull, ByVal mullOrientationCode As String) As Boolean
        ' A null or empty code puts no restriction on orientation. The codes B, H and V are
        ' accepted in either case, and any other code fails.
        If String.IsNullOrEmpty(mullOrientationCode) Then
            Return True
        End If
        Select Case mullOrientationCode
            Case "B", "b" 'B - Both Mull Orientations
                Return True
            Case "H", "h" 'H - Horizontal Mull Orientation
                Return (SourceMull.MullOrientation = MullOrientations.Horizontal)
            Case "V", "v" 'V - Vertical Mull Orientation
                Return (SourceMull.MullOrientation = MullOrientations.Vertical)
        End Select
        Return False
    End Function

    Public Overridable Function MullFilteringRecordApplies(ByVal units As WindowList, ByVal sourceMull As Mull, ByVal mullFilter As MullFilterRecord) As Boolean
        ' All three checks must pass. Because AndAlso short-circuits, a mismatch in orientation
        ' skips the window and mull condition checks.
        If Not (MullOrientationMatches(sourceMull, mullFilter.OrientationCondition) AndAlso
                MullFilteringWindowQuestionsApplies(units, mullFilter.WindowQuestionConditionString, mullFilter.WindowQuestionConditions) AndAlso
                MullFilteringMullConditionsApply(sourceMull, mullFilter.MullConditions)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' This is question based filtering for a mull. This is called after mull filtering by attribute table and applies to either or both types of filtering.
    ''' </summary>
    ''' <param name="sourceWindowGroup"></param>
    ''' <param name="sourceWindowset"></param>
    ''' <param name="sourcemull"></param>
    ''' <remarks></remarks>
    Private Sub MullFilteringQuestionBased(ByVal sourceWindowGroup As AWindowGroup, ByVal sourceWindowset As AWindowset,
                                           ByVal sourcemull As Mull)
        ''check for mull customanswer options
        If sourcemull.SelectedMullOption IsNot Nothing AndAlso sourcemull.QuestionsForSelectedOption IsNot Nothing Then
            Dim match As System.Text.RegularExpressions.Match = Nothing
            ' Only TextBox questions named "MullCustomAnswer.<suffix>" whose text parses to True
            ' take part. The suffix must name a MullCustomAnswer member exactly, because
            ' ignoreCase is False. Several matching questions overwrite one another, so the last
            ' match wins. If none match, the mull's existing MullCustomAnswer is left unchanged.
            For Each q As ExtensibleMullQuestion In sourcemull.QuestionsForSelectedOption

                If q.QuestionType = QuestionTypes.TextBox Then
                    'Search for [MullCustomAnswer.*]
                    match = Regex.Match(q.BackendName, "^MullCustomAnswer\.(.*)$")
                    Dim mullCustomAnswerFlag As Boolean = False
                    ' Text that Boolean.TryParse rejects, such as an empty value, is ignored
                    ' instead of being treated as False.
                    If match.Success AndAlso Boolean.TryParse(q.CurrentStringValue, mullCustomAnswerFlag) Then
                        'Check to see if this flag is set
                        If mullCustomAnswerFlag = True Then
                            Dim customAnswerFlag As MullCustomAnswer
                            'If the questions backendname matches one of the MullCustomAnswer ENUM values then set the new flag to the ennum value
                            If [Enum].TryParse(match.Groups(1).ToString(), False, customAnswerFlag) Then
                                sourcemull.MullCustomAnswer = customAnswerFlag
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Empty overridable hook: it does nothing unless a derived class overrides it.
    ''' </summary>
    Public Overridable Sub BeforeMullQuestionChangeWG(ByVal windowgroup As AWindowGroup, ByVal mull As Mull, ByVal NewQuestion As ExtensibleMullQuestion, ByVal OldQuestion As ExtensibleMullQuestion)
    End Sub

    Public Overridable Sub BeforeMullQuestionChangeWS(ByVal windowset As AWindowset, ByVal mull As Mull, ByVal NewQuestion As ExtensibleMullQuestion, ByVal OldQuestion As ExtensibleMullQuestion)
    End Sub
    ''' <summary>
    ''' The steps run in order: ADP setup for synced groups, then filtering, then the MullHelper
    ''' validity check, then the compare tolerances, then the corner unit questions. The same 0.0001
    ''' tolerance is applied to the mull and to each of its questions.
    ''' </summary>
    Public Overridable Sub InitializeMull(ByVal mull As Mull, ByVal wg As AWindowGroup, ByVal wset As AWindowset)
        'If this is an ADP project, explicitly set the mull defaults for newly-added mulls during ADP sync
        If SharedLibrary.IsWindowGroupADPSynced(wg, SharedLibrary.ADPSyncLevels.Any) Then
            ' The library routine receives the mull and the window group, and it runs only when
            ' the group is ADP synced at any level.
            LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "SetupMullADP", mull, wg)
        End If

        MullFiltering(wg, wset, mull)
        Dim mullHelper As New MullHelper(mull, wg, wset)
        mullHelper.EnsureValid(False)

        'Set Compare Tolerance
        mull.CompareValueTolerance = 0.0001F

        For Each q As ExtensibleMullQuestion In mull.Questions
            q.CompareValueTolerance = 0.0001F
        Next

        'Fill Corner unit questions
        SharedLibrary.InitializeCornerUnitMulls(mull, wg, wset)
    End Sub
#End Region

#Region "Dimension Filtering"
    'General Dimension Filtering
    Public Sub StandardConfigurationDimensionFiltering(ByVal SourceWindowGroup As AWindowGroup)
        ' Each dimension filtering method forwards its arguments to a named routine of the same
        ' library class through LibraryObject.
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardConfigurationDimensionFiltering", SourceWindowGroup)
    End Sub
    Public Sub StandardWindowGroupDimensionFiltering(ByVal SourceWindowGroup As AWindowGroup)
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowGroupDimensionFiltering", SourceWindowGroup)
    End Sub
    Public Sub StandardWindowsetDimensionFiltering(ByVal SourceWindowset As AWindowset)
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowsetDimensionFiltering", SourceWindowset)
    End Sub
    Public Sub StandardWindowDimensionFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowDimensionFiltering", SourceWindowset, SourceWindow)
    End Sub
    Public Sub StandardSubUnitDimensionFiltering(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
        ' Only the window is passed on, and the routine name differs from this method's name.
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowSubUnitDimensionFiltering", SourceWindow)
    End Sub
#End Region

#Region "Question Change Functions for Shapes"

    ''' <summary>
    ''' Runs before a stile or rail question changes and returns True when any copy of an answer
    ''' reports a change. On a Stile subunit, setting a count of intermediate rails or stiles from
    ''' nonzero to zero copies answers back from a Stile subunit. On Rail, HorizontalLite and
    ''' TransomLite subunits, changing a shape answer clears the dimensions and ADP values tied to
    ''' that shape.
    ''' </summary>
    Protected Overridable Function BeforeStileRailDoorQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow) As Boolean
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <BeforeStileRailDoorQuestionChangeLogic> - Start")
        Dim ResetQAndA As Boolean = False

        If window.SubUnitType = SubUnitTypes.Stile Then

            'Start by seting/unseting Set Number Of Stile
            If NewQuestion IsNot Nothing AndAlso NewQuestion.BackendName = "Number of Intermediate Rails" AndAlso NewQuestion.CurrentFloatValue = 0 AndAlso
                    OldQuestion.CurrentFloatValue <> 0 Then
                ' The Stile subunits are fetched, and the last one is the source of the three
                ' answers copied below.
                Dim railList As WindowList = window.SubUnits.GetByType(SubUnitTypes.Stile)
                If railList.Count <> 0 Then
                    Dim lastRail As AWindow = railList(railList.Count - 1)
                    ' VB's Or does not short-circuit, so every copy runs even after an earlier one
                    ' has returned True.
                    ResetQAndA = SharedLibrary.QnAHelpers.CopyQuestionAnswer(lastRail, window, Nothing, "Number of Intermediate Stiles") Or ResetQAndA
                    ResetQAndA = SharedLibrary.QnAHelpers.CopyQuestionAnswer(lastRail, window, Nothing, "Custom Number of Intermediate Stiles") Or ResetQAndA
                    ResetQAndA = SharedLibrary.QnAHelpers.CopyQuestionAnswer(lastRail, window, Nothing, "Panel Type") Or ResetQAndA
                End If
            End If
            If NewQuestion IsNot Nothing AndAlso NewQuestion.BackendName = "Number of Intermediate Stiles" Then

                If NewQuestion.CurrentFloatValue = 0 AndAlso OldQuestion.CurrentFloatValue <> 0 Then

                    'Start by seting/unseting Set Number Of Rail
                    Dim railList As WindowList = window.SubUnits.GetByType(SubUnitTypes.Stile)
                    If railList.Count <> 0 Then
                        ' When the stile count drops to zero, only Panel Type is copied, and it
                        ' comes from the first Stile subunit.
                        Dim firstRail As AWindow = railList(0)
                        'Put back or remove the Panel Type
                        ResetQAndA = SharedLibrary.QnAHelpers.CopyQuestionAnswer(firstRail, window, Nothing, "Panel Type") Or ResetQAndA
                    End If
                End If
            End If
        ElseIf window.SubUnitType = SubUnitTypes.Rail Or
        window.SubUnitType = SubUnitTypes.HorizontalLite Or
        window.SubUnitType = SubUnitTypes.TransomLite Then
            Select Case NewQuestion.BackendName
                Case "Rail Shape", "Head Rail Shape", "Sill Rail Shape"
                    If Not NewQuestion.CurrentAnswer Is Nothing And Not OldQuestion.CurrentAnswer Is Nothing Then
                        ' Dimensions are only touched when the shape backend name actually
                        ' changes.
                        If Not NewQuestion.CurrentAnswer.BackendName = OldQuestion.CurrentAnswer.BackendName Then
                            Dim c As Integer
                            Dim radiusDim As Dimension = window.Dimensions.FindByType(MeasurementTypes.radius)
                            If Not radiusDim Is Nothing Then
                                ' The radius is set to -1 when the new shape has no compatibility
                                ' group (0) or its group differs from the old shape's. For
                                ' example, going from "Arch" to "Gothic" means 4 versus 9, so the
                                ' radius is reset. Going between two names that both contain
                                ' "QuarterArch" keeps the radius.
                                If radiusDim.Value > 0 Then
                                    c = Me.GetRadiusCompatibilityGroup(NewQuestion.CurrentAnswer.BackendName)
                                    If c = 0 Then
                                        radiusDim.SetValueAndAnsweredBy(-1.0F, AnsweredBy.Default)
                                    Else
                                        If Me.GetRadiusCompatibilityGroup(OldQuestion.CurrentAnswer.BackendName) <> c Then
                                            radiusDim.SetValueAndAnsweredBy(-1.0F, AnsweredBy.Default)
                                        End If
                                    End If
                                End If
                            End If
                            Dim actDim As Dimension = window.Dimensions.FindByType(MeasurementTypes.actualHR)
                            If Not actDim Is Nothing Then
                                ' The actual and nominal dimensions are reset on any shape change
                                ' if they are positive, whatever their compatibility.
                                If actDim.Value > 0 Then
                                    actDim.SetValueAndAnsweredBy(-1.0F, AnsweredBy.Default)
                                End If
                            End If
                            Dim nomDim As Dimension = window.Dimensions.FindByType(MeasurementTypes.nominal)
                            If Not nomDim Is Nothing Then
                                If nomDim.Value > 0 Then
                                    nomDim.SetValueAndAnsweredBy(-1.0F, AnsweredBy.Default)
                                End If
                            End If

                            ' The ADP values are only zeroed when the window's ADP object casts to
                            ' this type.
                            Dim ADP As AAdvacnedDrawingParametric = TryCast(window.ADP, AAdvacnedDrawingParametric)
                            If ADP IsNot Nothing Then
                                ADP.ShortSide = 0
                                ADP.HorizontalDistance = 0
                            End If

                        End If
                    End If
                Case Else
            End Select
        End If
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <BeforeStileRailDoorQuestionChangeLogic> - End", "Return Value = " & ResetQAndA.ToString())
        Return ResetQAndA
    End Function

    ''' <summary>
    ''' The order of tests matters, because Contains also matches substrings. For this reason
    ''' QuarterArch and DoubleArch come before Arch, FrenchOgee and HalfOgee before Ogee, and
    ''' QuarterGothic before Gothic. Matching is case-sensitive, and the first hit wins. For
    ''' example, "QuarterGothicArch" gives 4, because the Arch test comes before the Gothic test.
    ''' Zero means no group.
    ''' </summary>
    Private Function GetRadiusCompatibilityGroup(ByVal sShape As String) As Integer
        Dim iReturn As Integer = 0
        If sShape.Contains("ArchDef") Then
            iReturn = 1
        ElseIf sShape.Contains("QuarterArch") Then
            iReturn = 2
        ElseIf sShape.Contains("DoubleArch") Then
            iReturn = 3
        ElseIf sShape.Contains("Arch") Then
            iReturn = 4
        ElseIf sShape.Contains("FrenchOgee") Then
            iReturn = 5
        ElseIf sShape.Contains("HalfOgee") Then
            iReturn = 6
        ElseIf sShape.Contains("Ogee") Then
            iReturn = 7
        ElseIf sShape.Contains("QuarterGothic") Then
            iReturn = 8
        ElseIf sShape.Contains("Gothic") Then
            iReturn = 9
        ElseIf sShape.Contains("Scallop") Then
            iReturn = 10
        End If
        Return iReturn
    End Function

#End Region

#Region "Question Validation Functions for Shapes"
    ''' <summary>
    ''' Each subunit is handled by a recursive call, so nested subunits are validated at every
    ''' depth. Or keeps validating after an earlier True, and the result is True if any unit
    ''' returned True.
    ''' </summary>
    Public Overridable Function WindowQuestionValidation(ByVal SourceWindow As AWindow, ByVal ValidateSubUnits As Boolean) As Boolean
        Dim myResult As Boolean = WindowQuestionValidation(SourceWindow)
        If ValidateSubUnits Then
            For Each CurrentSubUnit As AWindow In SourceWindow.SubUnits
                myResult = WindowQuestionValidation(CurrentSubUnit, ValidateSubUnits) Or myResult
            Next
        End If
        Return myResult
    End Function

    ''' <summary>
    ''' Validates every question group of the wrapping through the shared helper and returns its
    ''' result.
    ''' </summary>
    Public Overridable Function WrapQuestionValidation(ByVal SourceWrap As VSAWrapping) As Boolean
        Dim myResult As Boolean
        myResult = SharedLibrary.QnAHelpers.ValidateAllQuestions(SourceWrap, SourceWrap.QuestionGroups)
        Return myResult
    End Function

    Public Overridable Function WindowQuestionValidation(ByVal SourceWindow As AWindow) As Boolean
        ' Every question is validated first. Door product types then also get stile and rail
        ' validation, and because Or is used, both checks always run.
        Dim myResult As Boolean = SharedLibrary.QnAHelpers.ValidateAllQuestions(SourceWindow)
        'Redirect to other functions for validation
        Select Case SourceWindow.ProductType
            Case ProductTypes.PatioEntrance, ProductTypes.HingedEntrance, ProductTypes.SlidingEntrance, ProductTypes.SingleDoor, ProductTypes.AtriumType
                myResult = StileRailDoorQuestionValidation(SourceWindow) Or myResult
        End Select
        Return myResult
    End Function

#End Region
End Class
