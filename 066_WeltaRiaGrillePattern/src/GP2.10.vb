' Builds the question set for this grille pattern (division type, bar layout, ladder and bar
' counts, per-bar custom offsets, limitation text and standard flags) and installs it on every
' glass whose stored questions no longer match. Validate_Questions builds lightweight
' QuestionStructure records through CreateQuestionStructure and AddAnswerToQuestionStructure,
' turns them into Question and Answer objects, and then replaces each out-of-date glass question
' list while carrying earlier answers across by backend name. It reads and updates the shared
' grilleEngine, window, glass and m_Validate_Questions_Called state. AddPatternLimitation only has
' an effect once "Pattern Limitations" exists, and ValidateCurrentAnswer fills in defaults that
' the rebuild leaves empty.
#Region " Imports "

Imports ZALDETIA.CommonLibrary

Imports ZALDETIA.Interface
Imports ZALDETIA.RenderControl
Imports ZALDETIA.WindowClassLibrary

#End Region

Partial Public Class GP2
    Inherits clsGrillePattern

#Region " Member Variables "

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Rebuilds the master question list and pushes it to the glasses, but only when the call flag
    ''' is False. That is the case on the first call, or when any glass currently has zero
    ''' questions. Later calls where every glass already holds questions only set up engine steps
    ''' and re-set the flag.
    ''' </summary>
    Private Sub Validate_Questions()

        ' Engine steps are created lazily, only when an engine exists and has no steps yet, so
        ' repeated calls do not rebuild them.
        If Not grilleEngine Is Nothing Then
            If grilleEngine.Steps.Count = 0 Then
                grilleEngine.SetupSteps()
            End If
        End If

        ' A single glass with an empty question list is enough to force the full rebuild below,
        ' even if the flag was already True.
        Dim iGlassCount As Integer
        For iGlassCount = 0 To window.glass.Count - 1
            If window.glass(iGlassCount).Questions.Count = 0 Then
                m_Validate_Questions_Called = False
            End If
        Next iGlassCount

        If m_Validate_Questions_Called = False Then

            Dim alQTS As ArrayList
            Dim tempQts As QuestionStructure
            Dim ansQuestion As AnswerStructure
            Dim Answer As Answer, Question As Question, Questions As QuestionList
            Dim strDefault As String, iCount As Integer
            Dim iType As Integer
            Dim bPresent As Boolean
            Dim oGlass As Glass

            Questions = New QuestionList

            'create questions
            alQTS = New ArrayList

            'start with divisions
            tempQts = CreateQuestionStructure("Grille Division Type", QuestionTypes.Enumerated, True)
            AddAnswerToQuestionStructure(tempQts, "Typical", True)
            AddAnswerToQuestionStructure(tempQts, "Typical Perimeter", True)
            ' Adds the hidden numbered division answers "Typical 1" through "Typical 45". Only
            ' Typical, Typical Perimeter, Custom and None are visible, so these hidden ones never
            ' become the default chosen by ValidateCurrentAnswer.
            For iCount = 1 To 45
                AddAnswerToQuestionStructure(tempQts, "Typical " & iCount, False)
            Next
            AddAnswerToQuestionStructure(tempQts, "Custom", True)
            AddAnswerToQuestionStructure(tempQts, "None", True)
            alQTS.Add(tempQts)

            ' For numeric questions the answer name and its FloatValue agree, for example answer
            ' "2" carries 2. Consumers can therefore read either the text or the number.
            tempQts = CreateQuestionStructure("Ladder Count", QuestionTypes.FreeNumeric, True)
            AddAnswerToQuestionStructure(tempQts, "1", True, 1)
            AddAnswerToQuestionStructure(tempQts, "2", True, 2)
            AddAnswerToQuestionStructure(tempQts, "3", True, 3)
            alQTS.Add(tempQts)

            'Assembly Defaults questions
            tempQts = CreateQuestionStructure("Horizontal Bars", QuestionTypes.Enumerated, True)
            AddAnswerToQuestionStructure(tempQts, "Top & Bottom", True)
            AddAnswerToQuestionStructure(tempQts, "Top Only", True)
            AddAnswerToQuestionStructure(tempQts, "Bottom Only", True)
            AddAnswerToQuestionStructure(tempQts, "Centered", True)
            AddAnswerToQuestionStructure(tempQts, "None", True)
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Vertical Bars", QuestionTypes.Enumerated, True)
            AddAnswerToQuestionStructure(tempQts, "Left & Right", True)
            AddAnswerToQuestionStructure(tempQts, "Left Only", True)
            AddAnswerToQuestionStructure(tempQts, "Right Only", True)
            AddAnswerToQuestionStructure(tempQts, "Centered", True)
            AddAnswerToQuestionStructure(tempQts, "None", True)
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Bring Vertical Bars Through", QuestionTypes.Enumerated, True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            AddAnswerToQuestionStructure(tempQts, "Custom Aligned", True)
            alQTS.Add(tempQts)

            ' Loops from 0 to 20 inclusive and adds 21 answers. The integer is passed as the name,
            ' so iCount = 7 becomes the answer "7" with FloatValue 7.
            tempQts = CreateQuestionStructure("Number Wide", QuestionTypes.FreeNumeric, True)
            For iCount = 0 To 20
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Bring Horizontal Bars Through", QuestionTypes.Enumerated, True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Number High", QuestionTypes.FreeNumeric, True)
            For iCount = 0 To 20
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            ' Created with visibility False, like every question below this one. The user does not
            ' see it, but it still takes part in the answer carry-over.
            tempQts = CreateQuestionStructure("Number of Spokes", QuestionTypes.FreeNumeric, False)
            For iCount = 0 To 20
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            'Assembly Defaults questions
            tempQts = CreateQuestionStructure("Support Bars", QuestionTypes.FreeNumeric, False)
            AddAnswerToQuestionStructure(tempQts, "Stub Supports", True)
            AddAnswerToQuestionStructure(tempQts, "Full Supports", True)
            alQTS.Add(tempQts)

            ' Distance questions get no answers, so their Answers stays Nothing. The conversion
            ' loop checks for this before it iterates.
            alQTS.Add(CreateQuestionStructure("Horizontal Bar Daylight Opening", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Vertical Bar Daylight Opening", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Grille Bar Spacing", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Frank Lite Size", QuestionTypes.Distance, False))

            tempQts = CreateQuestionStructure("Full Vertical Bar", QuestionTypes.Enumerated, False)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Full Horizontal Bar", QuestionTypes.Enumerated, False)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            alQTS.Add(tempQts)

            'Assembly Defaults questions
            tempQts = CreateQuestionStructure("Ladder Count Head", QuestionTypes.FreeNumeric, False)
            ' Each side's ladder count allows four answers, 0 to 3. These lists are kept separate
            ' from the visible "Ladder Count" question, whose answers are 1 to 3.
            For iCount = 0 To 3
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Ladder Count Sill", QuestionTypes.FreeNumeric, False)
            For iCount = 0 To 3
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Ladder Count Left", QuestionTypes.FreeNumeric, False)
            For iCount = 0 To 3
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Ladder Count Right", QuestionTypes.FreeNumeric, False)
            For iCount = 0 To 3
                AddAnswerToQuestionStructure(tempQts, iCount, True, iCount)
            Next
            alQTS.Add(tempQts)


            'Custom questions
            tempQts = CreateQuestionStructure("Custom Specify Type", QuestionTypes.Enumerated, False)
            AddAnswerToQuestionStructure(tempQts, "Daylight Opening", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from OS Unit", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from Glass", True)
            alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Custom Specify Direction", QuestionTypes.Enumerated, False)
            AddAnswerToQuestionStructure(tempQts, "Left to Right, Bottom to Top", True)
            AddAnswerToQuestionStructure(tempQts, "Left to Right, Top to Bottom", True)
            alQTS.Add(tempQts)

            ' Adds 40 questions, interleaved as Vertical Specify 1, Vertical Changed 1, Vertical
            ' Specify 2 and so on, and then the same for Horizontal. A Distance question holds
            ' each offset and a FreeForm question sits beside it.
            For iCount = 1 To 20
                alQTS.Add(CreateQuestionStructure("Vertical Specify " & iCount, QuestionTypes.Distance, False))
                alQTS.Add(CreateQuestionStructure("Vertical Changed " & iCount, QuestionTypes.FreeForm, False))
            Next
            For iCount = 1 To 20
                alQTS.Add(CreateQuestionStructure("Horizontal Specify " & iCount, QuestionTypes.Distance, False))
                alQTS.Add(CreateQuestionStructure("Horizontal Changed " & iCount, QuestionTypes.FreeForm, False))
            Next

            ' Adds 40 Yes/No "Applied" questions, 20 for Vertical and 20 for Horizontal. Yes is
            ' listed first, so it is the first visible answer that ValidateCurrentAnswer picks as
            ' the default.
            For iType = 0 To 1
                If iType = 0 Then
                    strDefault = "Vertical"
                Else
                    strDefault = "Horizontal"
                End If
                For iCount = 1 To 20
                    tempQts = CreateQuestionStructure(strDefault & " Applied " & iCount, QuestionTypes.Enumerated, False)
                    AddAnswerToQuestionStructure(tempQts, "Yes", True)
                    AddAnswerToQuestionStructure(tempQts, "No", True)
                    alQTS.Add(tempQts)
                Next
            Next

            ' This is the question that AddPatternLimitation appends to. The backend name must
            ' stay exactly "Pattern Limitations" for that lookup to succeed.
            alQTS.Add(CreateQuestionStructure("Pattern Limitations", QuestionTypes.FreeForm, False))
            alQTS.Add(CreateQuestionStructure("Number of Lites", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Number of Rectangle Lites", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Number of Radius Lites", QuestionTypes.Distance, False))
            alQTS.Add(CreateQuestionStructure("Standard Name", QuestionTypes.FreeForm, False))

            tempQts = CreateQuestionStructure("Standard", QuestionTypes.Enumerated, False)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            alQTS.Add(tempQts)

            'now create the Questions and Answers
            Questions = New QuestionList

            ' Turns each structure into a Question in the order it was added. That order is the
            ' order the questions appear in the list.
            For Each tempQts In alQTS

                ' BackendName is set to the display name. All later lookups, including the
                ' per-glass match and the answer restore, key on this string, so renaming a
                ' question breaks the carry-over of its saved answer.
                Question = New Question(tempQts.Name, tempQts.QuestionType, tempQts.Visible, True, True)
                Question.BackendName = tempQts.Name
                If Not tempQts.Answers Is Nothing Then
                    For Each ansQuestion In tempQts.Answers
                        ' The answer's text is used as its StringValue, and FloatValue is copied
                        ' from the structure. FloatValue is 0 unless an explicit value was given.
                        Answer = New Answer(ansQuestion.Name)
                        Answer.FloatValue = ansQuestion.FloatValue
                        Answer.StringValue = ansQuestion.Name
                        Answer.Visible = ansQuestion.Visible
                        Question.Answers.Add(Answer)
                    Next
                End If
                Questions.Add(Question)

            Next
            ' Stores the finished list on the pattern. Each glass below is compared against this
            ' list.
            Me.Questions = Questions

            'now add to the glasses
            For Each oGlass In glass

                'reset vars
                bPresent = False

                'check to see if glass has the latest questions
                'if base question difference... don't bother checking
                'the answers.. they change based upon questions and custom
                'answers (for custom) and number of wides/highs.
                If oGlass.Questions.Count <> Questions.Count Then
                    'different # of questions, so must have added question
                    'since last version... therefore must present questions
                    bPresent = True
                Else
                    ' Checks the glass against the master list question by question. Any of four
                    ' mismatches marks it for rebuilding: a missing question, a different answer
                    ' count, or a missing answer name (a different total question count is caught
                    ' above). The search stops at the first mismatch it finds.
                    For Each Question In Questions
                        If oGlass.Questions.Item(Question.BackendName) Is Nothing Then
                            'different # of questions, so must have added question
                            'since last version... therefore must present questions
                            bPresent = True
                            Exit For
                        Else
                            If Question.Answers.Count <> oGlass.Questions.Item(Question.BackendName).Answers.Count Then
                                'different # of questions, so must have added answer
                                'since last version... therefore must present questions
                                bPresent = True
                                Exit For
                            Else
                                'check for answers
                                For Each Answer In Question.Answers
                                    If oGlass.Questions.Item(Question.BackendName).Answers.Item(Answer.BackendName) Is Nothing Then
                                        'different # of questions, so must have added answer
                                        'since last version... therefore must present questions
                                        bPresent = True
                                        Exit For
                                    End If
                                Next
                                ' Carries the inner loop's result out so the outer loop over
                                ' questions also stops.
                                If bPresent = True Then Exit For
                            End If
                        End If
                    Next
                End If

                ' Before replacing the list, saves the glass's current answers as parallel arrays
                ' of question backend name and answer text.
                If bPresent = True Then

                    'the answer codes
                    Dim sArrayQuestion(0) As String
                    ' Both arrays start with one element at index 0 that is never filled, and each
                    ' question appends one slot. With three questions the upper bound is 3 and
                    ' index 0 stays empty.
                    Dim sArrayAnswer(0) As String
                    For Each Question In oGlass.Questions

                        'get the count
                        ReDim Preserve sArrayQuestion(UBound(sArrayQuestion) + 1)
                        ReDim Preserve sArrayAnswer(UBound(sArrayAnswer) + 1)

                        sArrayQuestion(UBound(sArrayQuestion)) = Question.BackendName

                        ' Distance questions save their float as text, FreeForm questions save
                        ' their string, and all other types save the backend name of the current
                        ' answer. If there is no current answer the slot stays Nothing and is
                        ' skipped when restoring.
                        Select Case Question.QuestionType
                            Case Is = QuestionTypes.Distance
                                sArrayAnswer(UBound(sArrayAnswer)) = Question.CurrentFloatValue
                            Case Is = QuestionTypes.FreeForm
                                sArrayAnswer(UBound(sArrayAnswer)) = Question.CurrentStringValue
                            Case Else
                                If Not Question.CurrentAnswer Is Nothing Then
                                    sArrayAnswer(UBound(sArrayAnswer)) = Question.CurrentAnswer.BackendName
                                End If
                        End Select

                    Next

                    'ok now delete what we have and redo it
                    oGlass.Questions = DirectCast(Questions.Clone, QuestionList)

                    ' A glass with no shape of its own takes the window's type.
                    If oGlass.GlassShape = WindowTypes.Undefined Then
                        oGlass.GlassShape = window.WindowType
                    End If

                    ' Restores the saved answers onto the new list. Index 0 and any empty slots
                    ' are skipped, because Len of Nothing is 0 and the check uses And, so both
                    ' lengths must be positive.
                    For iCount = 0 To UBound(sArrayQuestion)
                        If Len(sArrayQuestion(iCount)) > 0 And Len(sArrayAnswer(iCount)) > 0 Then
                            ' A question that existed before but is not in the new set is dropped,
                            ' and its saved answer is lost.
                            If Not oGlass.Questions(sArrayQuestion(iCount)) Is Nothing Then
                                Select Case oGlass.Questions(sArrayQuestion(iCount)).QuestionType
                                    Case Is = QuestionTypes.Distance
                                        ' A saved distance that is not numeric text is ignored,
                                        ' and the question keeps the value from the new list.
                                        If IsNumeric(sArrayAnswer(iCount)) Then
                                            oGlass.Questions(sArrayQuestion(iCount)).CurrentFloatValue = CSng(sArrayAnswer(iCount))
                                        End If
                                    Case Is = QuestionTypes.FreeForm
                                        oGlass.Questions(sArrayQuestion(iCount)).CurrentStringValue = sArrayAnswer(iCount)
                                    Case Else
                                        ' An enumerated or numeric answer is restored only if an
                                        ' answer with the same name still exists. Otherwise the
                                        ' question is left without a current answer for
                                        ' ValidateCurrentAnswer to fill.
                                        If oGlass.Questions(sArrayQuestion(iCount)).Answers.Count > 0 Then
                                            If Not oGlass.Questions(sArrayQuestion(iCount)).Answers(sArrayAnswer(iCount)) Is Nothing Then
                                                oGlass.Questions(sArrayQuestion(iCount)).CurrentAnswer = oGlass.Questions(sArrayQuestion(iCount)).Answers(sArrayAnswer(iCount))
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next iCount
                End If
            Next

        End If

        ' Set on every path, so the expensive rebuild is skipped until some glass again has zero
        ' questions.
        m_Validate_Questions_Called = True

    End Sub

    ''' <summary>
    ''' Returns a record with name, type and visibility set and Answers left unset.
    ''' AddAnswerToQuestionStructure creates the list when the first answer is added.
    ''' </summary>
    Public Function CreateQuestionStructure(ByVal strName As String, ByVal eQuestionType As QuestionTypes, ByVal bVisible As Boolean) As QuestionStructure
        Dim tempQTs As QuestionStructure
        tempQTs.Name = strName
        tempQTs.QuestionType = eQuestionType
        tempQTs.Visible = bVisible
        Return tempQTs
    End Function

    ''' <summary>
    ''' Convenience overload for enumerated answers. It passes a FloatValue of 0.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, ByVal strName As String, ByVal bVis As Boolean)
        'for this method, assume defaults (no float value)
        AddAnswerToQuestionStructure(tempQts, strName, bVis, 0)
    End Sub

    ''' <summary>
    ''' Creates the answer list on first use. tempQts is passed ByRef so that the list assignment
    ''' reaches the caller's variable.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, ByVal strName As String, ByVal bVis As Boolean, ByVal sFloatValue As Single)
        Dim tempAns As AnswerStructure
        Dim alAns As ArrayList

        If tempQts.Answers Is Nothing Then
            alAns = New ArrayList
            tempQts.Answers = alAns
        End If

        tempAns.Name = strName
        tempAns.Visible = bVis
        tempAns.FloatValue = sFloatValue
        tempQts.Answers.Add(tempAns)
    End Sub

    ''' <summary>
    ''' Runs the default-answer check on every question of the given glass.
    ''' </summary>
    Private Sub ValidateCurrentAnswers(ByVal oGlass As Glass)

        Dim q As Question
        For Each q In oGlass.Questions
            ValidateCurrentAnswer(q)
        Next

    End Sub

    ''' <summary>
    ''' Only FreeNumeric and Enumerated questions are adjusted, and other types pass through
    ''' unchanged. With no current answer, the first visible one is chosen. If the current answer is
    ''' hidden, it is replaced by the first visible one. If no answer is visible, or the current
    ''' answer's name is not in the list, nothing changes. Example: a current "Typical 5" (hidden)
    ''' becomes "Typical".
    ''' </summary>
    Private Sub ValidateCurrentAnswer(ByVal oQ As Question)
        'lets make sure that a question that is not visible as a CurrentAnswer as default
        'typically happens when the questions are initially put in place the first time 
        'via validate_questions()

        Select Case oQ.QuestionType
            Case QuestionTypes.FreeNumeric, QuestionTypes.Enumerated
                'ensure a current answer exists
                If oQ.CurrentAnswer Is Nothing Then
                    For Each a As Answer In oQ.Answers
                        If a.Visible = True Then
                            'set the first visible current answer as the "default" value
                            'the reason you need to do it this way is because you must "pick" the answer to examine its visibility
                            oQ.CurrentAnswer = a
                            Exit For
                        End If
                    Next

                Else
                    'ensure the answer is visible
                    For Each a As Answer In oQ.Answers
                        'find this answer
                        If a.BackendName = oQ.CurrentAnswer.BackendName Then
                            'since this Current Answer exists, make sure it is visible
                            If a.Visible = False Then
                                'if it is not visible, we need to get a new visible answer
                                'and use it as a default answer
                                For Each b As Answer In oQ.Answers
                                    ' b cannot be the hidden current answer, so this always moves
                                    ' to a different answer when a visible one exists.
                                    If b.Visible = True Then
                                        'we found one... lets use it and get out
                                        oQ.CurrentAnswer = b
                                        Exit For
                                    End If
                                Next
                                'we are done here
                                Exit Sub
                            Else
                                'we found the answer and its visible...
                                '...lets get out.
                                Exit For
                            End If
                        End If
                    Next

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Appends "::" followed by the text to the limitation question, so calls with A and then B add
    ''' "::A::B" to the existing value. It does nothing if the glass lacks that question.
    ''' </summary>
    Private Sub AddPatternLimitation(ByVal oGlass As Glass, ByVal Text As String)
        'this function adds the limitation text to the limitation question
        If Not oGlass.Questions("Pattern Limitations") Is Nothing Then
            'put in limitation info
            Dim q As Question = oGlass.Questions("Pattern Limitations")
            q.CurrentStringValue += "::" & Text
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a bar has no segments. For glass that is not Custom and a radius bar, it
    ''' also returns True when any radius segment's end angle falls outside the bound checked below.
    ''' Every other case returns False.
    ''' </summary>
    Private Function CheckBarProblems(ByVal oglass As Glass, ByVal oGrilleBar As GrilleBar) As Boolean

        Dim bProblem As Boolean = False

        With oGrilleBar

            If .GrilleBarSegments.Count = 0 Then
                bProblem = True
            Else
                Select Case oglass.GlassShape
                    ' Custom-shaped glass skips the angle check entirely, so only the
                    ' empty-segment test applies to it.
                    Case Is = WindowTypes.Custom
                    Case Else

                        Select Case .GrilleBarType
                            Case GrilleBarTypes.Radius
                                'check for radius pieces over 180 degrees
                                For Each oSegment As ISegment In .GrilleBarSegments
                                    Select Case oSegment.SegmentType
                                        Case Is = SegmentTypes.Radius
                                            ' The implicit conversion from ISegment to
                                            ' RadiusSegment relies on the SegmentType check just
                                            ' above.
                                            Dim oRSeg As RadiusSegment = oSegment
                                            ' Both sides are rounded to three places, so the bound
                                            ' is effectively 3.159. An end angle of 3.1594 rounds
                                            ' to 3.159 and passes, while 3.1596 rounds to 3.160
                                            ' and is flagged, and the same applies at -3.160.
                                            If Math.Round(oRSeg.EndAngle, 3) > Math.Round(3.159045946109736, 3) Or _
                                                Math.Round(oRSeg.EndAngle, 3) < Math.Round(-3.159045946109736, 3) Then
                                                bProblem = True
                                            End If
                                    End Select
                                Next

                        End Select

                End Select
            End If

        End With

        ' One problem segment is enough, because later segments cannot clear the flag.
        Return bProblem

    End Function

#End Region

End Class
