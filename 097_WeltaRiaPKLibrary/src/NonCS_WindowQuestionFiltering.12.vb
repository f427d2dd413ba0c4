' Keeps drawing parametrics in step with a window's answers, and narrows the answers a window
' offers. The GFW functions copy question values onto groove and clavos adorners, and copy
' position, facing and shape onto a general parametric. Each returns True when any value it tracks
' changed. The shape helpers pick a shape question from the window's sub-unit type, then map the
' chosen answer's backend name to an ExtendedShapes value, caching each name per instance. Rating
' filtering builds lookup settings from the window, fetches the matching rating rules, and hides
' the answers those rules do not allow, one question at a time in question order.
Imports System.Drawing
Imports System.Reflection

Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports WeltaRia.CommonConstants
Imports WeltaRia.NonCS_CommonConstants
Imports ZALDETIA.FenmeroGlobal.SharedLibrary
Imports ZALDETIA.FenmeroGlobal.Tracing

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "variables"

#End Region

#Region "virtual functions used to filter the questions/answers based on a selection in other questions"

    '****************************************************************************************************
#Region "Update Geo Adorners based on question values"
    ''' <summary>
    ''' Copies the groove questions' answers onto a GrooveAdorner's CalculationSpecifications and
    ''' returns True when any tracked setting changed. A parametric that is not a GrooveAdorner
    ''' returns False and is left untouched. Each question is looked up by name and skipped if it is
    ''' absent, so a missing question leaves its setting as it was.
    ''' </summary>
    Private Function GFWUpdateGrooveAdorner(ByVal GrooveAdornerADP As AAdvacnedDrawingParametric,
                                            ByVal window As AWindow) As Boolean

        Dim bValueChanged As Boolean = False
        Dim GrooveAdorner As GrooveAdorner = Nothing
        Dim q As Question = Nothing

        GrooveAdorner = TryCast(GrooveAdornerADP, GrooveAdorner)
        If GrooveAdorner Is Nothing Then
            Return bValueChanged
        End If

        q = window.QuestionGroups.FindQuestion("Groove Orientation")

        If q IsNot Nothing AndAlso
           q.CurrentAnswer IsNot Nothing Then

            ' Any answer other than "Vertical" or "Horizontal" maps to None. It still overwrites
            ' the stored orientation, and counts as a change when the stored value differs.
            Dim orientation As GeneralOrientations = GeneralOrientations.None
            Select Case q.CurrentAnswer.BackendName

                Case "Vertical"
                    orientation = GeneralOrientations.Vertical

                Case "Horizontal"
                    orientation = GeneralOrientations.Horizontal

            End Select

            If GrooveAdorner.CalculationSpecifications.GrooveOrientation <> orientation Then
                bValueChanged = True
            End If
            GrooveAdorner.CalculationSpecifications.GrooveOrientation = orientation

        End If

        q = window.QuestionGroups.FindQuestion("Groove Type")

        If q IsNot Nothing AndAlso
           q.CurrentAnswer IsNot Nothing Then

            ' Grooves are drawn for every answer except "None" or a blank answer. For example, a
            ' "None" answer sets DrawGrooves to False and still records "None" as the type name.
            Dim drawGrooves As Boolean = False
            If q.CurrentAnswer.BackendName = "None" OrElse q.CurrentAnswer.IsBlankAnswer Then
                'do nothing
            Else
                drawGrooves = True
            End If

            ' The type name is stored on every pass but is not part of the change check. Moving
            ' between two groove types that both draw returns False unless some other value also
            ' changed.
            GrooveAdorner.CalculationSpecifications.GrooveTypeAnswerName = q.CurrentAnswer.BackendName

            If GrooveAdorner.CalculationSpecifications.DrawGrooves <> drawGrooves Then
                bValueChanged = True
            End If
            GrooveAdorner.CalculationSpecifications.DrawGrooves = drawGrooves

        End If

        q = window.QuestionGroups.FindQuestion("Groove Entered By")

        If q IsNot Nothing AndAlso
           q.CurrentAnswer IsNot Nothing Then


            ' The entry mode decides which of DesiredSpacing and GrooveCount is copied from its
            ' question, and resets the other to 0. The reset itself does not set the flag. Answers
            ' other than these two names leave both values as they were.
            Select Case q.CurrentAnswer.BackendName

                Case "Desired Distance Between Grooves"
                    GrooveAdorner.CalculationSpecifications.GrooveCount = 0

                    ' Reassigning q here does not disturb the Select, whose BackendName was read
                    ' once on entry. Every later step looks its question up again by name.
                    q = window.QuestionGroups.FindQuestion("Groove Desired Distance")
                    If q IsNot Nothing Then
                        If GrooveAdorner.CalculationSpecifications.DesiredSpacing <> q.CurrentFloatValue Then
                            bValueChanged = True
                        End If
                        GrooveAdorner.CalculationSpecifications.DesiredSpacing = q.CurrentFloatValue
                    End If

                Case "Number of Grooves"
                    GrooveAdorner.CalculationSpecifications.DesiredSpacing = 0

                    q = window.QuestionGroups.FindQuestion("Groove Count")
                    If q IsNot Nothing Then
                        If GrooveAdorner.CalculationSpecifications.GrooveCount <> q.CurrentFloatValue Then
                            bValueChanged = True
                        End If
                        ' Convert.ToInt32 rounds halves to the nearest even integer, so an answer
                        ' of 2.5 stores 2 and 3.5 stores 4.
                        GrooveAdorner.CalculationSpecifications.GrooveCount = Convert.ToInt32(q.CurrentFloatValue)
                    End If

            End Select
        End If

        q = window.QuestionGroups.FindQuestion("Groove Count")

        If q IsNot Nothing AndAlso
           q.Answers.Count > 0 Then

            ' The maximum is taken over every answer listed on "Groove Count"; answers 2, 4 and 6
            ' give 6. If all values are below zero, maxCount stays at its starting 0.
            Dim maxCount As Integer = 0
            Dim countAnswer As Answer
            For Each countAnswer In q.Answers
                maxCount = Math.Max(maxCount, Convert.ToInt32(countAnswer.FloatValue))
            Next
            ' This maximum is written on every pass without affecting the returned flag.
            GrooveAdorner.CalculationSpecifications.MaximumSupportedGrooveCount = maxCount

        End If

        q = window.QuestionGroups.FindQuestion("Groove Thickness")

        If q IsNot Nothing Then
            If GrooveAdorner.CalculationSpecifications.GrooveThickness <> q.CurrentFloatValue Then
                bValueChanged = True
            End If
            GrooveAdorner.CalculationSpecifications.GrooveThickness = q.CurrentFloatValue
        End If

        q = window.QuestionGroups.FindQuestion("Groove Minimum Distance")

        If q IsNot Nothing Then
            If GrooveAdorner.CalculationSpecifications.GrooveMinDistance <> q.CurrentFloatValue Then
                bValueChanged = True
            End If
            GrooveAdorner.CalculationSpecifications.GrooveMinDistance = q.CurrentFloatValue
        End If

        q = window.QuestionGroups.FindQuestion("Draw Groove To Offset")

        If q IsNot Nothing Then
            ' The write sits inside the check here, unlike the copies above. The outcome is the
            ' same, because equal values need no write.
            If GrooveAdorner.CalculationSpecifications.DrawGrooveToOffset <> q.CurrentFloatValue Then
                bValueChanged = True
                GrooveAdorner.CalculationSpecifications.DrawGrooveToOffset = q.CurrentFloatValue
            End If
        End If

        q = window.QuestionGroups.FindQuestion("Division Size Offset")

        If q IsNot Nothing Then
            If GrooveAdorner.CalculationSpecifications.DivisionSizeOffset <> q.CurrentFloatValue Then
                bValueChanged = True
                GrooveAdorner.CalculationSpecifications.DivisionSizeOffset = q.CurrentFloatValue
            End If
        End If

        q = window.QuestionGroups.FindQuestion("Left Division Size Offset")

        If q IsNot Nothing Then
            If GrooveAdorner.CalculationSpecifications.LeftDivisionSizeOffset <> q.CurrentFloatValue Then
                bValueChanged = True
                GrooveAdorner.CalculationSpecifications.LeftDivisionSizeOffset = q.CurrentFloatValue
            End If
        End If

        q = window.QuestionGroups.FindQuestion("Right Division Size Offset")

        If q IsNot Nothing Then
            If GrooveAdorner.CalculationSpecifications.RightDivisionSizeOffset <> q.CurrentFloatValue Then
                bValueChanged = True
                GrooveAdorner.CalculationSpecifications.RightDivisionSizeOffset = q.CurrentFloatValue
            End If
        End If

        Return bValueChanged

    End Function

    ''' <summary>
    ''' Copies the clavos size, type and offset answers onto a ClavosAdorner and returns True when
    ''' any of them changed. A parametric that is not a ClavosAdorner returns False and is left
    ''' untouched.
    ''' </summary>
    Private Function GFWUpdateClavosAdorner(ByVal ClavosAdornerADP As AAdvacnedDrawingParametric,
                                            ByVal window As AWindow) As Boolean

        Dim bValueChanged As Boolean = False
        Dim ClavosAdorner As ClavosAdorner = Nothing
        Dim GrooveAdorner As GrooveAdorner = Nothing
        Dim q As Question = Nothing

        Dim adp As AAdvacnedDrawingParametric = Nothing

        ClavosAdorner = TryCast(ClavosAdornerADP, ClavosAdorner)
        If ClavosAdorner IsNot Nothing Then

            q = window.QuestionGroups.FindQuestion("Clavos Size")

            If q IsNot Nothing Then
                ' CSng converts the stored size first, so the comparison happens at the Single
                ' precision of CurrentFloatValue.
                If CSng(ClavosAdorner.CalculationSpecifications.ClavosSize) <> q.CurrentFloatValue Then
                    bValueChanged = True
                End If
                ClavosAdorner.CalculationSpecifications.ClavosSize = q.CurrentFloatValue
            End If

            q = window.QuestionGroups.FindQuestion("Clavos Type")

            If q IsNot Nothing AndAlso
               q.CurrentAnswer IsNot Nothing Then

                ' Unrecognised answer names fall back to None, the same result as an explicit
                ' "None" answer. "Circle Clavos" maps to Round.
                Dim clavosType As ClavosAdorner.ClavosTypes = ClavosAdorner.ClavosTypes.None
                Dim here As String = q.CurrentAnswer.BackendName

                Select Case here

                    Case "None"
                        clavosType = ClavosAdorner.ClavosTypes.None
                    Case "Diamond Clavos"
                        clavosType = ClavosAdorner.ClavosTypes.Diamond
                    Case "Square Clavos"
                        clavosType = ClavosAdorner.ClavosTypes.Square
                    Case "Circle Clavos"
                        clavosType = ClavosAdorner.ClavosTypes.Round
                End Select

                If ClavosAdorner.CalculationSpecifications.ClavosType <> clavosType Then
                    bValueChanged = True
                End If
                ClavosAdorner.CalculationSpecifications.ClavosType = clavosType

            End If

            q = window.QuestionGroups.FindQuestion("Clavos Offset")

            If q IsNot Nothing Then
                ' One offset answer sets both clearances, and a change is reported when either
                ' stored clearance differs. For example, horizontal 1 and vertical 2 with an
                ' answer of 1 returns True and leaves both at 1.
                If CSng(ClavosAdorner.CalculationSpecifications.ClavosHorizontalClearance) <> q.CurrentFloatValue OrElse
                       CSng(ClavosAdorner.CalculationSpecifications.ClavosVerticalClearance) <> q.CurrentFloatValue Then
                    bValueChanged = True
                End If
                ClavosAdorner.CalculationSpecifications.ClavosHorizontalClearance = q.CurrentFloatValue
                ClavosAdorner.CalculationSpecifications.ClavosVerticalClearance = q.CurrentFloatValue
            End If

        End If

        Return bValueChanged
    End Function


    ''' <summary>
    ''' Aligns the parametric's StartX, StartY and Facing with the window, and its Shape as well
    ''' when the window has no sub-unit type. Returns True when any of these differed. Each
    ''' differing value is traced with its old and new value before it is overwritten, so the trace
    ''' records what was replaced.
    ''' </summary>
    Protected Overridable Function GFWOther(ByVal ADP As AAdvacnedDrawingParametric, ByVal window As AWindow) As Boolean
        Dim bValueChanged As Boolean = False
        'check to see if the adp is not assigned to the window then don't bother trying to filter anything.
        If ADP.AssignedWindow Is Nothing OrElse
           ADP.AssignedWindow IsNot window Then
            Return bValueChanged
        End If

        If ADP.StartX <> window.StartX Then
            bValueChanged = True
            StileAndRail.TraceInfoFormatted(StileAndRail, SnRTraceInfoFormat, _
                                            "StartX", ADP.StartX, window.StartX, window)
            ADP.StartX = window.StartX
        End If
        If ADP.StartY <> window.StartY Then
            bValueChanged = True
            StileAndRail.TraceInfoFormatted(StileAndRail, SnRTraceInfoFormat, _
                                            "StartY", ADP.StartY, window.StartY, window)
            ADP.StartY = window.StartY
        End If
        If ADP.Facing <> window.Facing Then
            bValueChanged = True
            StileAndRail.TraceInfoFormatted(StileAndRail, SnRTraceInfoFormat, _
                                            "Facing", ADP.Facing, window.Facing, window)
            ADP.Facing = window.Facing
        End If
        ' Shape is synced only when SubUnitType is NotSpecified; sub-unit windows keep whatever
        ' shape the parametric already holds. The window's shape is read into an ExtendedShapes
        ' value before the comparison.
        If window.SubUnitType = SubUnitTypes.NotSpecified Then
            Dim extendedShape As ExtendedShapes = window.Shape
            If ADP.Shape <> extendedShape Then
                bValueChanged = True
                StileAndRail.TraceInfoFormatted(StileAndRail, SnRTraceInfoFormat, _
                                                "Shape", ADP.Shape, extendedShape, window)
                ADP.Shape = extendedShape
            End If
        End If
        Return bValueChanged
    End Function

#End Region

    ''' <summary>
    ''' Chooses the shape question that fits the window's sub-unit type and converts its answer to
    ''' an ExtendedShapes value. Stile sashes read "Stile Shape" and top and bottom rails read "Rail
    ''' Shape". Both replace StandardShapes or None with their inside default. Sub-unit types not
    ''' listed here return StandardShapes.
    ''' </summary>
    Public Overridable Function GetADPShapeFromWindow(ByVal SourceWindow As AWindow) As ExtendedShapes

        Dim ADPShapeValue As ExtendedShapes = ExtendedShapes.StandardShapes

        Select Case SourceWindow.SubUnitType

            Case SubUnitTypes.StileSashIS
                Dim Question As ParadigmPlus.Question = SourceWindow.QuestionGroups.FindQuestion("Stile Shape")
                ADPShapeValue = GetADPShapeFromQuestion(Question)
                If ADPShapeValue = ExtendedShapes.StandardShapes OrElse _
                    ADPShapeValue = ExtendedShapes.None Then

                    ADPShapeValue = ExtendedShapes.InsideStileDefault

                End If

            Case SubUnitTypes.TopRail, SubUnitTypes.BottomRail
                Dim Question As ParadigmPlus.Question = SourceWindow.QuestionGroups.FindQuestion("Rail Shape")
                ADPShapeValue = GetADPShapeFromQuestion(Question)
                If ADPShapeValue = ExtendedShapes.StandardShapes OrElse _
                    ADPShapeValue = ExtendedShapes.None Then

                    ADPShapeValue = ExtendedShapes.InsideRailDefault

                End If

            ' Sash components prefer "Head Rail Shape" or "Sill Rail Shape" according to the
            ' sub-unit name. They fall back to "Rail Shape" when that question is absent or the
            ' name is neither one. For example, a "Head Rail" without its own question uses "Rail
            ' Shape".
            Case SubUnitTypes.SashComponent
                Dim Question As ParadigmPlus.Question = Nothing
                Select Case SourceWindow.SubUnitName
                    Case "Head Rail"
                        Question = SourceWindow.QuestionGroups.FindQuestion("Head Rail Shape")
                    Case "Sill Rail"
                        Question = SourceWindow.QuestionGroups.FindQuestion("Sill Rail Shape")
                End Select
                If Question Is Nothing Then
                    Question = SourceWindow.QuestionGroups.FindQuestion("Rail Shape")
                End If
                ADPShapeValue = GetADPShapeFromQuestion(Question)
                If ADPShapeValue = ExtendedShapes.None Then
                    'A missing question, or an answer without a matching shape, falls back to the rail default.
                    'A question that is not answered keeps None.
                    If Question Is Nothing OrElse Not Question.IsNotAnswered Then
                        ADPShapeValue = ExtendedShapes.InsideRailDefault
                        ' The name Select has already ended, so Exit Select leaves the sub-unit
                        ' Select and goes straight to the return. An unanswered question skips
                        ' this branch, keeps None past the StandardShapes check below, and so
                        ' returns None.
                        Exit Select
                    End If
                End If
                If ADPShapeValue = ExtendedShapes.StandardShapes Then
                    ADPShapeValue = ExtendedShapes.InsideRailDefault
                End If
        End Select
        Return ADPShapeValue
    End Function

    ''' <summary>
    ''' Returns None when the question or its current answer is missing; otherwise the answer is
    ''' mapped by GetADPShapeFromAnswer.
    ''' </summary>
    Public Overridable Function GetADPShapeFromQuestion(ByVal SourceQuestion As Question) As ExtendedShapes

        Dim shape As ExtendedShapes = ExtendedShapes.None

        If SourceQuestion IsNot Nothing AndAlso
           SourceQuestion.CurrentAnswer IsNot Nothing Then

            shape = GetADPShapeFromAnswer(SourceQuestion.CurrentAnswer)

        End If

        Return shape
    End Function

    ''' <summary>
    ''' Maps an answer's backend name to an ExtendedShapes value, remembering each name in a
    ''' per-instance dictionary created on first use. "Radius" maps directly. Any other name must
    ''' equal an enum member's name exactly, case included, or the result is None. Misses are stored
    ''' as None too, so each name is checked against the enum at most once per dictionary.
    ''' </summary>
    Protected Overridable Function GetADPShapeFromAnswer(ByVal SourceAnswer As Answer) As ExtendedShapes
        Dim shape As ExtendedShapes = ExtendedShapes.None
        If Me.GetADPShapeFromAnswerExtendedShapesMapping Is Nothing Then
            Me.GetADPShapeFromAnswerExtendedShapesMapping = New Dictionary(Of String, ExtendedShapes)
        End If
        Dim backendName As String = SourceAnswer.BackendName
        If Not Me.GetADPShapeFromAnswerExtendedShapesMapping.TryGetValue(backendName, shape) Then
            shape = ExtendedShapes.None
            Select Case backendName
                Case "Radius"
                    shape = ExtendedShapes.Radius
                Case Else
                    For Each value As ExtendedShapes In [Enum].GetValues(GetType(ExtendedShapes))
                        If SourceAnswer.BackendName = value.ToString() Then
                            shape = value
                            Exit For
                        End If
                    Next
            End Select

            ' The indexer adds the entry or replaces an existing one, so storing a name that is
            ' already present does not throw.
            Me.GetADPShapeFromAnswerExtendedShapesMapping(backendName) = shape
        End If

        Return shape
    End Function

    ''' <summary>
    ''' The CustomAction and CustomCondition overloads are chosen by parameter type and receive a
    ''' function name. As written, each action does nothing and each condition returns False, so any
    ''' behaviour must come from a subclass override of the matching overload.
    ''' </summary>
    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWindowAnswersDisplayPropertyOverridesActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowAnswersDisplayPropertyOverridesConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWrappingAnswersDisplayPropertyOverridesActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWrappingAnswersDisplayPropertyOverridesConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomGrilleAppAnswersDisplayPropertyOverridesActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomGrilleAppAnswersDisplayPropertyOverridesConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomGrilleAppPatternDisplayPropertyOverridesActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomGrilleAppPatternDisplayPropertyOverridesConditionParam) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The question filter, question setting and window step overloads follow the same pattern for
    ''' windows, wrappings, grilles and grille apps, each defaulting to no action or False.
    ''' </summary>
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowQuestionFilterConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWindowQuestionFilterActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomGrilleFilterConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomGrilleFilterActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWrappingQuestionFilterConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWrappingQuestionFilterActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomGrilleAppQuestionFilterConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomGrilleAppQuestionFilterActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowQuestionSettingConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowStepsConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWindowQuestionSettingActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWrappingQuestionSettingConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomWrappingQuestionSettingActionParam)

    End Sub

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomGrilleAppQuestionSettingConditionParam) As Boolean

        Return False
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomGrilleAppQuestionSettingActionParam)

    End Sub

#End Region

#Region "Styles Functions"
    ''' <summary>
    ''' Forwards to the library's "WindowDimensionLogic" class and its
    ''' "UpdateTCDConfigurationDimensions" function by name. The window group and the recalculate
    ''' error list are passed packed in an object array, and the call's result is returned as
    ''' Boolean. The numeric first argument is passed through unchanged.
    ''' </summary>
    Public Function UpdateTCDConfigurationDimensions(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Return LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", _
                                                     "UpdateTCDConfigurationDimensions", _
                                                     New Object() {SourceWindowGroup, SourceRecalculateErrors})
    End Function

#End Region

#Region "support for QnA Filtering"

#Region "Rating Questions Filtering"

    ''' <summary>
    ''' Prepares the rating questions in the "Unit Type" group. It narrows "Rating Required" to the
    ''' rating types available for the window, then locks the lookup and calculated rating
    ''' questions. Nothing happens for a Nothing window or a missing group, and each named question
    ''' is skipped if it is absent.
    ''' </summary>
    Public Overridable Sub WindowRatingQuestionFiltering(ByVal SourceWindow As AWindow)
        Dim Question As Question = Nothing

        If SourceWindow IsNot Nothing Then

            Dim QuestionGroup As QuestionGroup = SourceWindow.QuestionGroups("Unit Type")
            If QuestionGroup IsNot Nothing Then
                Question = QuestionGroup.Questions("Rating Required")
                If Question IsNot Nothing Then
                    FilterRatingTypes(SourceWindow, Question)
                End If

                'locks the rating lookup questions
                For Each sQuestionName As String In New String() {"DP Rule ID", "Rating Type"}
                    Question = QuestionGroup.Questions(sQuestionName)
                    If Question IsNot Nothing Then
                        Question.CommonLocked = CommonLock.Locked
                    End If
                Next

                ' The calculated rating questions get both CommonLocked and Locked. The two lookup
                ' questions above get only the common lock.
                For Each sQuestionName As String In New String() {"Calculated Overall Rating", "Calculated Positive DP Rating", "Calculated Negative DP Rating", _
                                                                  "Description Text", "Calculated Metric Overall Rating", "Calculated Metric Positive DP Rating", _
                                                                  "Calculated Metric Negative DP Rating", "Rating Extra Field"}

                    'sets them to locked
                    Question = QuestionGroup.Questions(sQuestionName)
                    If Question IsNot Nothing Then
                        Question.CommonLocked = CommonLock.Locked
                        Question.Locked = True
                    End If
                Next

            End If

            Select Case NonCS_CommonConstants.RatingValidationTypes.None

                Case NonCS_CommonConstants.RatingValidationTypes.QuestionsOnly
                    'This case will provide any existing rating type information to the questions and preset the questions for the associated rating.

                    FilterRatingQuestions(SourceWindow)

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Hides every answer, then shows each answer named by a rating type found for the window's
    ''' rating group, plus "No". If the lookup returns Nothing, every answer stays hidden, "No"
    ''' included. Rating types without a matching answer are ignored.
    ''' </summary>
    Private Sub FilterRatingTypes(ByVal SourceWindow As AWindow, ByVal oQuestion As Question)
        If oQuestion IsNot Nothing Then
            oQuestion.HideAllAnswers()

            Dim rtc As RatingTypeCollection = RatingHelperRoutines.LookupUniqueRatingTypes(GetRatingGroupName(SourceWindow), LibraryObject)

            If rtc IsNot Nothing Then

                For Each rt As RatingType In rtc
                    Dim Answer As Answer = oQuestion.Answers(rt.RatingType)
                    If Answer IsNot Nothing Then
                        Answer.Visible = True
                    End If
                Next

                Dim answer2 As Answer = oQuestion.Answers("No")
                If answer2 IsNot Nothing Then
                    answer2.Visible = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Narrows answers to those allowed by the matching rating rules. One filter is built for each
    ''' rule requirement whose questions exist on the window. The filters are merged into a list
    ''' sorted ascending by question order, and each question is then handled in turn. A question
    ''' joins answeredQuestions once handled, so the requirements that apply to later questions can
    ''' depend on earlier ones.
    ''' </summary>
    Public Overridable Sub FilterRatingQuestions(ByVal SourceWindow As AWindow)
        Dim SpecificQuestionValue As New Dictionary(Of String, Single)
        Dim questionFilterCollection As New RatingQuestionFilterCollection

        Dim questionFilterList As RatingQuestionFilterList = New RatingQuestionFilterList
        Dim currentQuestionFilter As RatingQuestionFilter = New RatingQuestionFilter
        Dim Rules As New RatingRuleCollection

        Dim bFilterRuleMatch As Boolean = False
        Dim Filter As RatingRule = Nothing

        Dim Settings As RatingRuleLookupSettings
        ' Lookup needs both a rating type and a rating group name. Len returns 0 for Nothing as
        ' well as for an empty string, so either one missing skips the lookup.
        If SourceWindow IsNot Nothing Then

            'Get the settings that will be used to lookup a collection of ratings.
            Settings = Me.GetRatingLookupSettings(SourceWindow, True)

            'if we have a Rating Type and Rating Group Name then lookup the ratings (db may have duplicates)
            If Len(Settings.RatingType) > 0 AndAlso
               Len(Settings.RatingGroupName) > 0 Then

                Dim currentFilter As RatingQuestionFilter
                Dim currentQuestion As Question
                Dim relatedAnswer As Answer
                Dim currentAnswerList As AnswerList

                'Lookup all the Ratings that match the Window Rating Rules using the avg, positive and negative values
                Rules = Me.LookupRatingRecords(Settings)

                ' A Nothing or empty rule result ends the filtering without hiding any answer.
                If Rules IsNot Nothing AndAlso Rules.Count > 0 Then
                    Dim currentRequirement As RatingRuleRequirement
                    Dim requirementQuestions As QuestionList
                    'Build the collection of Questions that require filtering
                    For Each currentRule As RatingRule In Rules
                        For Each currentRequirement In currentRule.RatingRuleRequirements
                            requirementQuestions = Me.FindRatingRequirementQuestion(SourceWindow, currentRequirement)
                            If requirementQuestions IsNot Nothing AndAlso requirementQuestions.Count > 0 Then
                                currentQuestionFilter = New RatingQuestionFilter(SourceWindow, requirementQuestions, currentRule, currentRequirement)
                                questionFilterCollection.AddQuestionFilter(currentQuestionFilter)
                            End If
                        Next
                    Next

                    questionFilterList = questionFilterCollection.BuildQuestionFilterList

                    If questionFilterList IsNot Nothing Then

                        'Now sort the list by the question order
                        questionFilterList.Sort(New SortQuestionFilterByOrder(RatingSortOrder.Ascending))

                        Dim answeredQuestions As New QuestionList

                        For Each currentFilter In questionFilterList
                            For Each currentQuestion In currentFilter.Questions
                                currentAnswerList = New AnswerList
                                ' A question is narrowed only when its filter relates to every
                                ' rule found. For example, with three rules, a filter linked to
                                ' only two leaves currentAnswerList empty, so FilterQuestion is
                                ' not called and the answers stay as they were.
                                If currentFilter.RelatedRules.Count = Rules.Count Then

                                    Dim applicableRequirements As RatingRuleRequirementCollection
                                    applicableRequirements = currentFilter.FindApplicableRequirements(SourceWindow, answeredQuestions)

                                    If applicableRequirements IsNot Nothing Then
                                        For Each RuleRequirement As RatingRuleRequirement In applicableRequirements
                                            relatedAnswer = Nothing
                                            ' Only requirements naming this question's backend
                                            ' name add an answer. Contains keeps each answer
                                            ' listed once even when several requirements name it.
                                            If RuleRequirement.QuestionName = currentQuestion.BackendName Then
                                                relatedAnswer = currentQuestion.Answers(RuleRequirement.AnswerName)
                                            End If
                                            If relatedAnswer IsNot Nothing AndAlso
                                               Not currentAnswerList.Contains(relatedAnswer) Then
                                                currentAnswerList.Add(relatedAnswer)
                                            End If
                                        Next
                                    End If

                                End If
                                If currentAnswerList.Count > 0 Then
                                    'begin filter
                                    Me.FilterQuestion(SourceWindow, currentQuestion, currentAnswerList)
                                    'end filter
                                End If
                                ' The question is added even when no filtering took place, so
                                ' later filters treat it as answered either way.
                                answeredQuestions.Add(currentQuestion)
                            Next
                        Next
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills lookup settings from the window: rating group and type, unit width and height, the
    ''' window itself, and the lookup and comparison types of its rating type. When forFiltering is
    ''' set, the minimums come from "Unit Type" questions according to the lookup type; otherwise
    ''' all three are 0. A Nothing window gets default settings.
    ''' </summary>
    Public Overridable Function GetRatingLookupSettings(ByVal SourceWindow As AWindow, ByVal forFiltering As Boolean) As RatingRuleLookupSettings
        Dim Settings As New RatingRuleLookupSettings
        If SourceWindow Is Nothing Then
            Return Settings
        End If

        Dim currentRatingType As RatingType

        With Settings

            ' Metric is set for every window, whatever units the window uses.
            .DimensionType = RatingDimensionType.Metric

            .RatingGroupName = GetRatingGroupName(SourceWindow)
            .RatingType = GetRatingType(SourceWindow)

            .UnitWidth = SourceWindow.Width
            .UnitHeight = SourceWindow.Height

            .SourceWindow = SourceWindow

            currentRatingType = New RatingType(.RatingType, SourceWindow.LibraryObject)
            .RatingLookupType = currentRatingType.LookupType
            .RatingComparisonType = currentRatingType.ComparisonType

            ' OverallAndPerDP reads only the positive minimum, SeparatePerOrientation only the
            ' negative, OverallPlusNegative both, and OverallRating the overall. Any other lookup
            ' type leaves the minimums at their defaults.
            If forFiltering Then
                Select Case .RatingLookupType

                    Case RatingLookupType.OverallAndPerDP
                        .MinimumPositiveRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Positive DP Rating")
                    Case RatingLookupType.SeparatePerOrientation
                        .MinimumNegativeRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Negative DP Rating")
                    Case RatingLookupType.OverallPlusNegative
                        .MinimumNegativeRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Negative DP Rating")
                        .MinimumPositiveRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Positive DP Rating")
                    Case RatingLookupType.OverallRating
                        .MinimumOverallRating = QnAHelpers.GetQuestionFloatValue(SourceWindow, "Unit Type", "Overall Rating")
                End Select
            Else
                .MinimumOverallRating = 0
                .MinimumNegativeRating = 0
                .MinimumPositiveRating = 0
            End If

        End With

        Return Settings
    End Function

    'This sub will filter the available answers based on the provided collection of answers
    Private Sub FilterQuestion(ByVal SourceWindow As AWindow, ByVal CurrentQuestion As Question, ByVal AvailableAnswers As AnswerList)
        Dim CurrentAnswer As Answer
        Dim CurrentMaterial As Answer

        ' Returns with no change when either argument is Nothing. An empty list would hide every
        ' answer, because all answers are hidden before any matching.
        If CurrentQuestion Is Nothing OrElse AvailableAnswers Is Nothing Then
            Exit Sub
        End If

        'Do a simple filtering based on exact matches of the backend name

        CurrentQuestion.HideAllAnswers()

        For Each CurrentMaterial In AvailableAnswers
            ' Answers are matched by backend name, so the list may hold Answer objects from
            ' another question. Names with no match on this question are skipped.
            CurrentAnswer = CurrentQuestion.Answers(CurrentMaterial.BackendName)
            If CurrentAnswer IsNot Nothing Then
                CurrentAnswer.Visible = True
            End If
        Next

    End Sub

#End Region

#End Region


End Class
