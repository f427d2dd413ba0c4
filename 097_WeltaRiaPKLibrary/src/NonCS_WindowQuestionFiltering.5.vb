' Applies question and answer filtering to window sub-units, wrappings, grille apps and entry
' doors by toggling Visible, Locked and CommonLocked flags on questions and answers found by
' display name. Some routines copy a standard value into its custom twin before hiding it.
' FilterStileRailContainer reads the visibility that ClearAndHideNumberOfStileRail leaves behind,
' so its hiding must come before the count reads. EntryDoorQuestionFiltering narrows a shared
' slab-definition list question by question and builds the glass-definition list from it lazily,
' so the order of the door questions decides the result. The combination-operation routines
' compare each backend name of the set-level question against the operation answers that are
' visible on each window in the set.
Imports WeltaRia
Imports WeltaRia.SharedLibrary
Imports ZALDETIA.CommonLibrary
Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Locks the rail shape question for the common unit and passes HideUnsupportedRailShapes a
    ''' fixed list of ExtendedShapes values. On a Rail sub-unit, the NotSpecified answer stays
    ''' visible only while it is the current answer, so it cannot be newly chosen but an existing
    ''' choice still shows.
    ''' </summary>
    Private Sub FilterIntermediateRailShapes(ByVal railSubunit As AWindow)

        Dim railShape As Question

        railShape = railSubunit.QuestionGroups.FindQuestion("Rail Shape")

        If Not (IsNothing(railShape)) Then

            Dim extendedRailShapes As ExtendedShapes() = New ExtendedShapes() _
                {10192, 10001, 10003, 10002, 10004, _
                10011, 10013, 10012, 10021, _
                10061, 10063, 10062, _
                10071, 10073, 10072, _
                10201, 10203, 10202, _
                10181, 15001, 10221, 10211, _
                20001, 20002, 20003, _
                10093, 10092, _
                10033, 10032, 10031, 10091}

            ' The array literal relies on implicit Integer-to-enum conversion, so any value added
            ' here must be an existing ExtendedShapes member.
            Me.HideUnsupportedRailShapes(railShape, extendedRailShapes)
            railShape.CommonLocked = CommonLock.StdSolid_Locked

            If railSubunit.SubUnitType = SubUnitTypes.Rail Then

                Dim notSpecifiedAnswer As Answer

                notSpecifiedAnswer = railShape.Answers.Item("NotSpecified")

                If Not (IsNothing(notSpecifiedAnswer)) Then

                    ' With no current answer, the NotSpecified answer's visibility is left as it
                    ' was.
                    If Not IsNothing(railShape.CurrentAnswer) Then

                        ' Compares backend names rather than object references, so a matching
                        ' answer from another instance still counts as selected.
                        If railShape.CurrentAnswer.BackendName = notSpecifiedAnswer.BackendName Then
                            notSpecifiedAnswer.Visible = True
                        Else
                            notSpecifiedAnswer.Visible = False
                        End If

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows the single stile-shape answer keyed by ExtendedShapes 30028, then hides it again
    ''' unless the parent's ADP shape permits it. Nothing changes when the window has no parent, the
    ''' parent has no ADP, or the question or answer is missing.
    ''' </summary>
    Private Sub HideUnsupportedStileShapes(ByVal SourceWindow As AWindow)

        If Not SourceWindow.ParentWindow Is Nothing AndAlso Not SourceWindow.ParentWindow.ADP Is Nothing Then

            Dim nonTempered As Question
            nonTempered = SourceWindow.QuestionGroups.FindQuestion("Stile Shape")
            If Not (IsNothing(nonTempered)) Then
                Dim nonTemperedAnswer As Answer
                ' The answer key is the enum member's name, because ToString on an enum returns
                ' the member name, not the number.
                nonTemperedAnswer = nonTempered.Answers.Item(CType(30028, ExtendedShapes).ToString)
                If Not (IsNothing(nonTemperedAnswer)) Then
                    nonTemperedAnswer.Visible = True
                    ' The cast assumes the parent's ADP is an AAdvacnedDrawingParametric; any
                    ' other type throws InvalidCastException here.
                    With CType(SourceWindow.ParentWindow.ADP, AAdvacnedDrawingParametric)
                        Select Case .Shape
                            Case 1, 10000, 10192, 10191
                                'Do nothing, allow the temp shape
                            Case 16, 14, 22
                                'x Frame will default to retangle so disable temper when x is then double glazed
                                If (SourceWindow.ParentWindow.SubUnits.GetByType(SubUnitTypes.ExpandableFrameOrGrid).Count > 1) Then nonTemperedAnswer.Visible = False
                                ' A negative stile length also hides the answer for these shapes.
                                ' This check runs even when the sub-unit count test has already
                                ' hidden it, which is harmless because it only ever sets False.
                                Dim stileLengthDimension As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.StileLength)
                                If Not stileLengthDimension Is Nothing AndAlso stileLengthDimension.Value < 0 Then
                                    nonTemperedAnswer.Visible = False
                                End If
                            ' Any shape code not listed in the cases above hides the answer.
                            Case Else
                                nonTemperedAnswer.Visible = False
                        End Select
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Syncs each intermediate-rail and intermediate-stile count with its custom twin, hides the
    ''' pairs that do not apply to Row or Column sub-units, and hides Panel Type when a positive
    ''' count remains. Example: the standard rails question is visible with 2. The custom twin gets
    ''' 2 and is hidden, rails reads 2, the stile pair is cleared and hidden, and Panel Type is
    ''' hidden.
    ''' </summary>
    Private Sub FilterStileRailContainer(ByVal sourceWindow As AWindow)

        Dim numberOfIRRailShapeProductsQuestion As Question
        Dim numberOfCustomIRRailShapeProductsQuestion As Question
        Dim numberOfIRStileShapeProductsQuestion As Question
        Dim numberOfCustomIRStileShapeProductsQuestion As Question
        Dim numberOfRails As Single
        Dim numberOfStiles As Single

        numberOfIRRailShapeProductsQuestion = sourceWindow.QuestionGroups.FindQuestion("Number of Intermediate Rails")
        numberOfCustomIRRailShapeProductsQuestion = sourceWindow.QuestionGroups.FindQuestion("Custom Number of Intermediate Rails")

        If Not IsNothing(numberOfIRRailShapeProductsQuestion) AndAlso Not IsNothing(numberOfCustomIRRailShapeProductsQuestion) Then

            ' A negative standard value means a custom count is wanted, so the custom question is
            ' shown and its own value is kept.
            If numberOfIRRailShapeProductsQuestion.CurrentFloatValue < 0 Then
                numberOfCustomIRRailShapeProductsQuestion.Visible = True
            Else
                ' Otherwise the standard value is copied into the custom question, marked as set
                ' by Filtering, so the custom value matches the standard one while hidden.
                numberOfCustomIRRailShapeProductsQuestion.SetCurrentFloatValueAndAnsweredBy(numberOfIRRailShapeProductsQuestion.CurrentFloatValue, AnsweredBy.Filtering)
                numberOfCustomIRRailShapeProductsQuestion.Visible = False
            End If

        End If

        numberOfIRStileShapeProductsQuestion = sourceWindow.QuestionGroups.FindQuestion("Number of Intermediate Stiles")
        numberOfCustomIRStileShapeProductsQuestion = sourceWindow.QuestionGroups.FindQuestion("Custom Number of Intermediate Stiles")

        If Not numberOfIRStileShapeProductsQuestion Is Nothing AndAlso Not numberOfCustomIRStileShapeProductsQuestion Is Nothing Then

            If numberOfIRStileShapeProductsQuestion.CurrentFloatValue < 0 Then
                numberOfCustomIRStileShapeProductsQuestion.Visible = True
            Else
                numberOfCustomIRStileShapeProductsQuestion.SetCurrentFloatValueAndAnsweredBy(numberOfIRStileShapeProductsQuestion.CurrentFloatValue, AnsweredBy.Filtering)
                numberOfCustomIRStileShapeProductsQuestion.Visible = False
            End If

        End If
        ' The prefix test is case-sensitive. A Row hides only the rail pair, while a Column hides
        ' both pairs.
        If sourceWindow.SubUnitName.StartsWith("Row") Then
            Me.ClearAndHideNumberOfStileRail(numberOfIRRailShapeProductsQuestion, numberOfCustomIRRailShapeProductsQuestion)
        ElseIf sourceWindow.SubUnitName.StartsWith("Column") Then
            Me.ClearAndHideNumberOfStileRail(numberOfIRStileShapeProductsQuestion, numberOfCustomIRStileShapeProductsQuestion)
            Me.ClearAndHideNumberOfStileRail(numberOfIRRailShapeProductsQuestion, numberOfCustomIRRailShapeProductsQuestion)
        End If

        ' Hide the panel type questions
        numberOfRails = 0.0
        numberOfStiles = 0.0

        ' Counts are read only from visible questions, so a pair hidden above contributes 0. The
        ' custom question wins when it is visible.
        If Not numberOfCustomIRRailShapeProductsQuestion Is Nothing AndAlso numberOfCustomIRRailShapeProductsQuestion.Visible Then
            numberOfRails = numberOfCustomIRRailShapeProductsQuestion.CurrentFloatValue
        ElseIf Not numberOfIRRailShapeProductsQuestion Is Nothing AndAlso numberOfIRRailShapeProductsQuestion.Visible Then
            numberOfRails = numberOfIRRailShapeProductsQuestion.CurrentFloatValue
        End If

        ' Stile counts are read only when there are no rails, so rails take priority over stiles.
        If numberOfRails <= 0.0 Then
            If Not numberOfCustomIRStileShapeProductsQuestion Is Nothing AndAlso numberOfCustomIRStileShapeProductsQuestion.Visible Then
                numberOfStiles = numberOfCustomIRStileShapeProductsQuestion.CurrentFloatValue
            ElseIf Not numberOfIRStileShapeProductsQuestion Is Nothing AndAlso numberOfIRStileShapeProductsQuestion.Visible Then
                numberOfStiles = numberOfIRStileShapeProductsQuestion.CurrentFloatValue
            End If
        End If

        ' Rails and stiles are mutually exclusive here: a positive rail count clears the stile
        ' pair even if it held a value.
        If numberOfRails > 0.0 Then
            Me.ClearAndHideNumberOfStileRail(numberOfIRStileShapeProductsQuestion, numberOfCustomIRStileShapeProductsQuestion)
        End If

        ' Either kind of divider makes Panel Type irrelevant. With both counts at 0 or negative,
        ' its visibility is left alone.
        If numberOfRails > 0.0 Or numberOfStiles > 0.0 Then
            Dim panelTypeQuestion As Question
            panelTypeQuestion = sourceWindow.QuestionGroups.FindQuestion("Panel Type")
            If Not panelTypeQuestion Is Nothing Then panelTypeQuestion.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Hides the standard question and leaves only its "0" answer visible, then hides the custom
    ''' question. Either argument may be Nothing.
    ''' </summary>
    Private Sub ClearAndHideNumberOfStileRail(ByVal standard As Question, ByVal custom As Question)
        If Not standard Is Nothing Then
            standard.Visible = False
            standard.Answers.HideAllAnswers()
            standard.Answers.SetVisible(True, "0")
        End If
        If Not custom Is Nothing Then
            'Not All WFs have the Standard question present (Rail System WF for example)
            'If But No Custom Exists, This Causes a Runtime Error
            custom.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Empty by default, so a window gets no garage-door filtering unless a subclass overrides
    ''' this.
    ''' </summary>
    Protected Overridable Sub GarageDoorQuestionFiltering(ByVal SourceWindow As AWindow)
        'OverRide by A VSA
    End Sub


    ''' <summary>
    ''' Returns StdSolid_CustomOnly as soon as a sub-unit's section or panel count question holds a
    ''' non-negative answer. It returns CommonLogic_BothEqual when none does, when the window has no
    ''' parent, or when every such answer is negative. Only SubUnitType 0 (Number of Sections) and
    ''' 12 (Number of Panels) are checked.
    ''' </summary>
    Public Overridable Function GarageDoorSetCustomCommonLogicValue(ByVal SourceWindow As AWindow) As CommonLogicValues
        Dim qg As QuestionGroup = Nothing
        Dim q As Question = Nothing
        Dim wind As AWindow
        Dim sUnit As AWindow

        wind = SourceWindow.ParentWindow

        'If we found the Common Unit for the screen unit
        ' return the common unit
        If (Not wind Is Nothing) Then
            wind = SourceWindow
        End If

        If (Not wind Is Nothing) Then
            ' The loop only runs when SourceWindow has a parent, and then it walks SourceWindow's
            ' own sub-units.
            For Each sUnit In wind.SubUnits
                'Reset the question to Nothing, in case it was set on a Call to this function made with a different
                'screen unit
                q = Nothing
                qg = sUnit.QuestionGroups.Item("Garage Door Questions")
                If (Not qg Is Nothing) Then
                    Select Case sUnit.SubUnitType
                        Case 0
                            q = qg.Questions.Item("Number of Sections")
                        Case 12
                            q = qg.Questions.Item("Number of Panels")
                    End Select
                    If (Not q Is Nothing) Then
                        If Not (q.CurrentAnswer Is Nothing) Then
                            ' A negative answer is skipped, so a later sub-unit can still decide
                            ' the result.
                            If (q.CurrentAnswer.FloatValue < 0) Then
                                ' Value is on the Question - Leave Values set
                                Continue For
                            Else
                                Return CommonLogicValues.StdSolid_CustomOnly
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return CommonLogicValues.CommonLogic_BothEqual

    End Function

    ''' <summary>
    ''' The default always locks garage-door common values; subclasses may override this.
    ''' </summary>
    Public Overridable Function GarageDoorSetCustomCommonLockValue(ByVal SourceWindow As AWindow) As CommonLock
        Return CommonLock.StdSolid_Locked
    End Function


    ''' <summary>
    ''' Starts from the group defaults, then re-shows the Drawing group's questions only when
    ''' Drawing Dimensions has an answer other than "None".
    ''' </summary>
    Public Overridable Sub WrappingQuestionFiltering(ByVal SourceWrapping As MIREVELWrapping)
        'OverRide by A VSA
        SourceWrapping.QuestionGroups.ResetVisibleAndLocked()

        ' The drawing question group is defaulted to be hidden, show it now that
        ' Figuring out if it should be shown is being handled by the
        ' GetCADDibblesAndFootnotes code in the compiled side.
        Dim drawingQuestionGroup As QuestionGroup = SourceWrapping.QuestionGroups.Item("Drawing")
        If Not IsNothing(drawingQuestionGroup) Then
            Dim drawingDimensionsQuestion As Question = drawingQuestionGroup.Questions.Item("Drawing Dimensions")
            If Not IsNothing(drawingDimensionsQuestion) Then
                ' If the drawing dimensions question no longer has an answer or its answer is set to None, hide all
                ' of the other questions in the group.
                If Not IsNothing(drawingDimensionsQuestion.CurrentAnswer) AndAlso drawingDimensionsQuestion.CurrentStringValue <> "None" Then
                    ' Showing all questions also shows Drawing Dimensions, but it is set visible
                    ' explicitly below so that it appears even when the group stays hidden.
                    drawingQuestionGroup.ShowAllQuestions()
                End If
                ' Always show the drawing dimensions question.
                drawingDimensionsQuestion.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A non-overridable public entry point that dispatches to the overridable
    ''' GrilleAppQuestionFiltering, so callers always reach any subclass override.
    ''' </summary>
    Public Sub RunGrilleAppQuestionFiltering(ByVal SourceGrilleApp As AGrilleApp)
        Me.GrilleAppQuestionFiltering(SourceGrilleApp)
    End Sub
    ''' <summary>
    ''' The base behaviour only restores the grille app's default visible and locked state.
    ''' </summary>
    Public Overridable Sub GrilleAppQuestionFiltering(ByVal SourceGrilleApp As AGrilleApp)

        SourceGrilleApp.Questions.ResetVisibleAndLocked()

    End Sub

    ''' <summary>
    ''' A public entry point that forwards to the overridable GrilleAppAndPatternFiltering.
    ''' </summary>
    Public Sub RunGrilleAppAndPatternFiltering(SourceWindow As AWindow)
        Me.GrilleAppAndPatternFiltering(SourceWindow)
    End Sub
    ''' <summary>
    ''' Only sub-unit types 0 and 1 with product types 50 to 54 reach the stile-rail door grille
    ''' check. Every other combination leaves grilles untouched.
    ''' </summary>
    Public Overridable Sub GrilleAppAndPatternFiltering(SourceWindow As AWindow)

        Select Case SourceWindow.SubUnitType
            Case 0, 1
                Select Case SourceWindow.ProductType
                    Case 50, 51, 52, 53, 54

                        Me.StileRailDoorGrilleFiltering(SourceWindow)
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Hides grilles and grille patterns unless the window has glass and every pane shares one
    ''' shape that is DH, DoubleGlazed or TripleGlazed. Example: a DoubleGlazed pane plus a
    ''' TripleGlazed pane differ in shape, so the loop exits and everything is hidden.
    ''' </summary>
    Protected Overridable Sub StileRailDoorGrilleFiltering(SourceWindow As AWindow)
        Dim hideGrilleAndGrillePatterns As Boolean = False

        If SourceWindow.glass.Count = 0 Then
            hideGrilleAndGrillePatterns = True
        Else

            Dim firstGlassShape As WindowTypes
            firstGlassShape = SourceWindow.glass(0).GlassShape

            ' The first pane is compared with itself, so a single pane is judged only by the
            ' allowed-shape list.
            For Each nextGlass As Glass In SourceWindow.glass
                If (firstGlassShape <> nextGlass.GlassShape) Then
                    hideGrilleAndGrillePatterns = True
                    Exit For
                Else

                    Select Case nextGlass.GlassShape
                        Case WindowTypes.DH, WindowTypes.DoubleGlazed, WindowTypes.TripleGlazed
                        Case Else
                            hideGrilleAndGrillePatterns = True
                    End Select
                End If
            Next
        End If
        If hideGrilleAndGrillePatterns Then
            For Each grilleApp As AGrilleApp In SourceWindow.AllGrilleApps
                ' Items with a GAI of 0 are never hidden by this routine, so those stay available
                ' even when grilles are suppressed.
                If grilleApp.Visible And grilleApp.GAI <> 0 Then
                    grilleApp.Visible = False
                End If
            Next
            For Each grillePattern As AGrillePattern In SourceWindow.AllGrillePatterns
                ' The same rule applies to patterns: a GPI of 0 keeps a pattern visible.
                If grillePattern.Visible And grillePattern.GPI <> 0 Then
                    grillePattern.Visible = False
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Returns an empty dictionary by default, meaning no standard grille-pattern properties are
    ''' supplied unless a subclass adds them.
    ''' </summary>
    Public Overridable Function GetGrillePatternStandard(SourceGP As AGrillePattern, GlassIndex As Integer) As Dictionary(Of GrillePatternStandardProperties, Object)
        Return New Dictionary(Of GrillePatternStandardProperties, Object)
    End Function

    Public Overridable Sub SetEntryDoorGroupID(ByVal SourceWindow As AWindow)
        'Overidden by a PK
    End Sub
    ''' <summary>
    ''' Narrows entry-door answers step by step. Each slab question restricts its answers to those
    ''' in the current slab definitions, then narrows those definitions to its selection. Glass
    ''' questions do the same against glass definitions, which are loaded once from whatever slabs
    ''' remain when the first non-slab question is reached. Because of this, the dictionary's
    ''' enumeration order decides which questions constrain which.
    ''' </summary>
    Public Overridable Sub EntryDoorQuestionFiltering(sourceWindow As AWindow)

        Dim doorQuestions As Dictionary(Of EntryDoorQuestion, Question) = DataAccess.GetEntryDoorQuestions(sourceWindow)

        If doorQuestions Is Nothing OrElse doorQuestions.Count < 1 Then Exit Sub

        ' For call-size groups, GetCallSizeAnswers receives CallWidth and CallHeight ByRef, so the
        ' answers it finds are written back into setSizeParams before the definitions are looked
        ' up.
        Dim setSizeParams As EntryDoorSlabDefinitionLookupParameters = SharedLibrary.GetEntryDoorSlabDefinitionParameters(sourceWindow)
        Dim slabDefinitions As EntryDoorSlabDefinitionList
        Dim glassDefinitions As EntryDoorGlassDefinitionList = Nothing
        Dim mainGlassQuestion As Question
        Dim entryDoorSlabDefGuidList As List(Of Guid)


        If setSizeParams.GroupSizeType = EntryDoorGroupSizeType.CallSize Then

            Me.GetCallSizeAnswers(sourceWindow, setSizeParams.CallWidth, setSizeParams.CallHeight)

            ' Determine the door size questions and values
            If setSizeParams.CallWidth Is Nothing OrElse
                setSizeParams.CallHeight Is Nothing Then Exit Sub

        End If

        slabDefinitions = sourceWindow.DataAccess.GetEntryDoorSlabDefinitions(setSizeParams)

        If slabDefinitions Is Nothing OrElse slabDefinitions.Count < 1 Then Exit Sub

        ' Takes the first question flagged MainGlass. If none is flagged, glass questions are
        ' skipped until glass definitions exist, and no slab narrowing by glass happens.
        mainGlassQuestion = (From nextQ In doorQuestions
                            Where nextQ.Key.MainGlass
                            Select nextQ.Value).FirstOrDefault

        For Each dQKvp As KeyValuePair(Of EntryDoorQuestion, Question) In doorQuestions

            Dim filterQ As Question

            filterQ = dQKvp.Value

            Select Case dQKvp.Key.Category

                Case EntryDoorQuestionCategories.EDSQuestion

                    ' The answers are first limited to this question's answers within the slab
                    ' definitions. When the list is empty, FilterEDSQuestionAnswers returns False
                    ' and both visibility and slab definitions are left unchanged.
                    If FilterEDSQuestionAnswers(filterQ,
                                                slabDefinitions.GetAnswersForQuestion(filterQ.QuestionID)) Then

                        If filterQ.CurrentAnswer Is Nothing Then Continue For

                        ' A blank selection keeps every slab definition that matches any
                        ' still-visible answer. A slab matched by several answers can be added
                        ' more than once.
                        If filterQ.CurrentAnswer.IsBlankAnswer Then
                            'make sure we pick up all valid EDS's
                            Dim newSlabDefs As New EntryDoorSlabDefinitionList
                            For Each ans As Answer In filterQ.Answers
                                If ans.Visible Then
                                    newSlabDefs.AddRange(slabDefinitions.GetByQuestionAnswer(filterQ.QuestionID, ans.ID))
                                End If
                            Next
                            slabDefinitions = newSlabDefs
                        Else
                            ' A real selection narrows the definitions to that answer alone, so
                            ' later questions see only compatible slabs.
                            slabDefinitions = slabDefinitions.GetByQuestionAnswer(filterQ.QuestionID, filterQ.CurrentAnswer.ID)
                        End If

                    End If

                Case Else

                    Dim isGlassValidator As Boolean
                    Dim validGlassDefGuidList As List(Of Guid)

                    ' Glass definitions are fetched only once, from the slab set as it stands at
                    ' this point in the loop. Slab questions handled later do not refresh them.
                    If glassDefinitions Is Nothing Then
                        If slabDefinitions Is Nothing OrElse slabDefinitions.Count < 1 Then Continue For
                        If mainGlassQuestion Is Nothing Then Continue For

                        glassDefinitions = sourceWindow.DataAccess.GetEntryDoorGlassDefinitions(mainGlassQuestion.QuestionID,
                                                                                                slabDefinitions.GetAvailableGlassAnswers,
                                                                                                sourceWindow.EntryDoorGroupID)
                    End If

                    ' Is mainGlass configurable and this is its question
                    isGlassValidator = mainGlassQuestion IsNot Nothing AndAlso dQKvp.Key.MainGlass

                    'Filter the Slab Definitions based on the mainGlass selection that is not the current answer
                    ' get the answer Guids associated with this question
                    validGlassDefGuidList = glassDefinitions.GetAnswersForQuestion(filterQ.QuestionID)
                    If isGlassValidator Then
                        'if we are attempting to ValidateGlass, filter the answer loist down further
                        entryDoorSlabDefGuidList = slabDefinitions.GetAvailableGlassAnswers
                        ' For the main glass question, the valid answers are intersected with the
                        ' glass answers the remaining slabs still offer.
                        validGlassDefGuidList = (From ag As Guid In validGlassDefGuidList
                                                Where entryDoorSlabDefGuidList.Contains(ag)).ToList
                    End If
                    If FilterEDSQuestionAnswers(filterQ,
                                                validGlassDefGuidList) Then

                        If filterQ.CurrentAnswer Is Nothing Then Continue For

                        If filterQ.CurrentAnswer.IsBlankAnswer Then

                            Dim newSlabDefs As New EntryDoorSlabDefinitionList
                            Dim newGlassDefs As New EntryDoorGlassDefinitionList
                            ' With more than two answers, an index over the glass definitions is
                            ' used, because the same question/answer pair may appear several times
                            ' in the glass data.
                            If filterQ.Answers.Count > 2 Then
                                'we must account for the possibility that this question has duplicates
                                ' stored in in the EDG table
                                ' so use an accelerator to co-relate the Q/A to the apropriate GDE
                                'BB 025959

                                Dim gdnAccelrrator As New EntryDoorGlassDefinitionListIndex(glassDefinitions)
                                For Each ans As Answer In filterQ.Answers
                                    If ans.Visible Then
                                        newGlassDefs.AddRange(gdnAccelrrator.GetByQuestionAnswer(filterQ.QuestionID, ans.ID))
                                        ' Only the main glass question also narrows slabs, so a
                                        ' glass choice never affects slab definitions through
                                        ' other glass questions.
                                        If isGlassValidator Then
                                            newSlabDefs.AddRange(slabDefinitions.GetByQuestionAnswer(filterQ.QuestionID, ans.ID))
                                        End If
                                    End If
                                Next
                            Else
                                For Each ans As Answer In filterQ.Answers
                                    If ans.Visible Then
                                        newGlassDefs.AddRange(glassDefinitions.GetByQuestionAnswer(filterQ.QuestionID, ans.ID))
                                        If isGlassValidator Then
                                            newSlabDefs.AddRange(slabDefinitions.GetByQuestionAnswer(filterQ.QuestionID, ans.ID))
                                        End If
                                    End If
                                Next
                            End If
                            If isGlassValidator Then
                                slabDefinitions = newSlabDefs
                            End If
                            glassDefinitions = newGlassDefs
                        Else
                            ' A non-blank answer narrows glass definitions, and for the main glass
                            ' question slab definitions too, to that one answer.
                            glassDefinitions = glassDefinitions.GetByQuestionAnswer(filterQ.QuestionID, filterQ.CurrentAnswer.ID)

                            If isGlassValidator Then
                                slabDefinitions = slabDefinitions.GetByQuestionAnswer(filterQ.QuestionID, filterQ.CurrentAnswer.ID)
                            End If
                        End If

                    End If

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Shows each answer whose ID is in the list, and always keeps blank answers visible so the
    ''' question can be cleared. Returns False without touching anything when the list is Nothing or
    ''' empty, which callers treat as no filtering done.
    ''' </summary>
    Private Function FilterEDSQuestionAnswers(filterQuestion As Question,
                                              validAnswerGUIDs As List(Of Guid)) As Boolean

        If validAnswerGUIDs Is Nothing OrElse validAnswerGUIDs.Count <= 0 Then Return False

        For Each dA As Answer In filterQuestion.Answers
            dA.Visible = validAnswerGUIDs.Contains(dA.ID) OrElse dA.IsBlankAnswer
        Next

        Return True

    End Function

    ''' <summary>
    ''' Finds the non-glass call width and height dimensions and resolves an answer for each through
    ''' QnAHelpers, which may be Nothing. Both results go back through the ByRef parameters.
    ''' </summary>
    Public Overridable Sub GetCallSizeAnswers(SourceWindow As AWindow,
                                       ByRef CallWidthAnswer As Answer,
                                       ByRef CallHeightAnswer As Answer)

        Dim callHeightDim As Dimension
        Dim callWidthDim As Dimension
        Dim dimWorkflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)

        callWidthDim = SourceWindow.Dimensions.FindByType(MeasurementTypes.NonGLCallWidth)
        callHeightDim = SourceWindow.Dimensions.FindByType(MeasurementTypes.NonGLCallHeight)
        'Check for a dimension on the door for the call size if not found use the screen unit dimensions
        CallWidthAnswer = QnAHelpers.GetCallSizeAnswer(SourceWindow,
                                                             MeasurementTypes.NonGLCallWidth,
                                                             callWidthDim,
                                                             False)
        CallHeightAnswer = QnAHelpers.GetCallSizeAnswer(SourceWindow,
                                                                MeasurementTypes.NonGLCallHeight,
                                                                callHeightDim,
                                                                False)

        ' Only the SingleUnit workflow with EDSCallSizeAnswers set hands the two answers to
        ' DoorVendorWF_GetCallSizeAnswers. Other workflows keep the QnAHelpers results.
        Select Case dimWorkflowSettings.CurrentWorkFlow

            Case DimensionWorkflowSettingsTS.WorkflowTypes.SingleUnit

                If dimWorkflowSettings.EDSCallSizeAnswers IsNot Nothing Then
                    DoorVendorWF_GetCallSizeAnswers(SourceWindow, CallWidthAnswer, CallHeightAnswer)
                End If


        End Select

    End Sub

    ''' <summary>
    ''' Returns True only for a single row or single column of more than one window: 3 wide by 1
    ''' high gives True, while 2 by 2 and 1 by 1 give False. Returns False without changes when
    ''' either argument or either question is missing.
    ''' </summary>
    Public Overridable Function ComboOperation_QuestionFiltering(SourceWindow As AWindow, SourceWindowset As AWindowset) As Boolean
        If SourceWindow Is Nothing OrElse SourceWindowset Is Nothing Then Return False
        Dim ret As Boolean
        Dim qCOV As Question = SourceWindow.QuestionGroups.FindQuestion("Combination Operation / Venting")
        Dim qUnitOperation As Question = ComboOperation_GetUnitOperationQuestion(SourceWindow)
        If qCOV Is Nothing OrElse qUnitOperation Is Nothing Then Return False

        ret = SourceWindowset.NumberWide > 1 AndAlso SourceWindowset.NumberHigh = 1
        If Not ret Then ret = SourceWindowset.NumberHigh > 1 AndAlso SourceWindowset.NumberWide = 1

        ' The unit operation question is locked while the combination question applies, unless its
        ' answer is Custom, which leaves each unit editable.
        qUnitOperation.Locked = ret AndAlso Not qCOV.CurrentAnswerBackendName = "Custom"
        qUnitOperation.CommonLocked = CommonLock.StdSolid_Locked

        qCOV.Visible = ret
        qCOV.RequireAllUnitsInWindowSetSelected = True
        qCOV.PreserveOnTransform = True

        Return ret
    End Function

    ''' <summary>
    ''' Shows each visible combination answer only when every pipe-separated part is a visible
    ''' operation answer on the window at that position. Nothing changes unless the window count
    ''' equals the number wide, or the number high for VerticalBigStile.
    ''' </summary>
    Public Overridable Sub ComboOperation_AnswerFiltering(SourceWindow As AWindow, SourceWindowset As AWindowset)
        If SourceWindow Is Nothing OrElse SourceWindowset Is Nothing OrElse SourceWindowset.Windows.Count = 0 Then Exit Sub
        Dim altCount As Integer = SourceWindowset.NumberWide
        If SourceWindowset.ProductConfiguration = ProductConfigurations.VerticalBigStile Then altCount = SourceWindowset.NumberHigh
        If altCount <> SourceWindowset.Windows.Count Then Exit Sub
        Dim qCOV As Question = SourceWindow.QuestionGroups.FindQuestion("Combination Operation / Venting")
        If qCOV Is Nothing Then Exit Sub
        Dim ansBEList As New List(Of String)
        Dim dictWinQOvis As New Dictionary(Of String, Boolean)
        For Each ans As Answer In qCOV.Answers
            If ans.Visible AndAlso Not ans.IsBlankAnswer Then
                ansBEList.Add(ans.BackendName)
            End If
        Next

        ' Example: with two windows, the backend name "A|B" checks answer "A" on window 0 and
        ' answer "B" on window 1. A name with a different part count is hidden.
        For Each be As String In ansBEList
            Dim selected As Boolean = True
            Dim values As String() = be.Split("|"c)
            If values.Length = altCount Then
                For i As Integer = 0 To altCount - 1
                    ' Results are cached under value plus index, such as "A|0", so the same
                    ' window/answer pair is looked up only once across all combinations.
                    Dim key As String = values(i) & "|" & i
                    Dim qOv As Question = Nothing
                    If dictWinQOvis.ContainsKey(key) Then
                        selected = dictWinQOvis(key)
                    Else
                        qOv = ComboOperation_GetUnitOperationQuestion(SourceWindowset.Windows(i))
                        If qOv IsNot Nothing AndAlso qOv.Answers(values(i)) IsNot Nothing AndAlso qOv.Answers(values(i)).Visible Then
                            dictWinQOvis.Add(key, True)
                        Else
                            dictWinQOvis.Add(key, False)
                            selected = False
                        End If
                    End If
                    ' The first unavailable part hides the combination, and its remaining parts
                    ' are not checked.
                    If Not selected Then Exit For
                Next
            Else
                selected = False
            End If
            SharedLibrary.QnAHelpers.SetVisibility(qCOV, be, selected)
        Next

        ' Custom is shown last, so it stays visible whatever the loop decided.
        SharedLibrary.QnAHelpers.SetVisibility(qCOV, "Custom", True)
    End Sub

    ''' <summary>
    ''' Returns the window's "Operation / Venting" question, or Nothing for a Nothing window or when
    ''' that question is not found.
    ''' </summary>
    Public Overridable Function ComboOperation_GetUnitOperationQuestion(SourceWindow As AWindow) As Question

        If SourceWindow IsNot Nothing Then Return SourceWindow.QuestionGroups.FindQuestion("Operation / Venting")
        Return Nothing
    End Function
End Class
