' Builds the fixed set of grille questions for this pattern and keeps every glass's question list
' matched to it, then derives lite counts, Corner DLO values and spacing visibility from the
' answers. Validate_Questions builds QuestionStructure values through CreateQuestionStructure and
' AddAnswerToQuestionStructure, turns them into Question and Answer objects, and stores them as
' the pattern's Questions. It then rebuilds any glass whose list differs, carrying old answers
' across by backend name. The m_Validate_Questions_Called flag lets later calls skip the rebuild.
' CalcNumLites, SetDOSizeVisibility and SetCornerDLO look questions up by name, mostly without
' null checks, so Validate_Questions must have run first.
#Region " Imports "

Imports System.Math
Imports ZALDETIA.CommonLibrary.GeneralMath

#End Region

#Region " GrillePattern - GP5 "

Partial Public Class GP5 : Inherits clsGrillePattern

#Region " Variables "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Builds the template and then checks each glass against it. The template has 190 questions:
    ''' 16 single ones, 4 ladder counts, 2 custom-specify choices, 120 specify/changed pairs, 40
    ''' applied choices, 3 text holders, 2 standard questions and 3 counts. Any glass whose list
    ''' differs in count, names or answer names is replaced with a clone, and its previous values
    ''' are restored where they still fit.
    ''' </summary>
    Private Sub Validate_Questions()

        ' Engine steps are set up here, before questions are built, if the engine exists and has
        ' no steps yet.
        If Not grilleEngine Is Nothing Then
            If grilleEngine.Steps.Count = 0 Then grilleEngine.SetupSteps()
        End If

        Dim qts As QtsQuestionList
        Dim oglass As Glass
        Dim i As Integer

        'Grille Question
        Dim g As Question
        Dim gq As QuestionStructure
        Dim a As Answer
        Dim ans As AnswerStructure

        'change any questions needed and their based on the current grille pattern
        For i = 0 To CInt(window.glass.Count - 1)
            ' A window glass with an empty question list clears the flag, so the rebuild runs
            ' again even after an earlier call. A newly added glass is one such case.
            If window.glass(i).Questions.Count = 0 Then
                m_Validate_Questions_Called = False
            End If
        Next

        If m_Validate_Questions_Called = False Then

            'THESE NEED TO BE IN THE ORDER OF THE QUESTION DROP DOWN
            'Structure for questions
            Dim oNewQL As QuestionList = New QuestionList

            ' The order of alQTS becomes the order of the question list, which is why the order
            ' must match the question drop-down.
            qts.alQTS = New ArrayList

#Region " Setting each question "

            ' Gives 49 answers: Typical, the 45 hidden Typical n entries, then Custom, None and
            ' Custom Specify. SetDOSizeVisibility tests this question's string for "Custom", so
            ' both Custom and Custom Specify count there.
            gq = Me.CreateQuestionStructure("Grille Division Type", QuestionTypes.SingleChoice, True)
            Me.AddAnswerToQuestionStructure(gq, "Typical", True)
            ' The numbered Typical answers are added hidden (visibility False). Only Typical,
            ' Custom, None and Custom Specify are visible.
            For i = 1 To 45 'Always 45 because that is max number of Different Patterns there are
                Me.AddAnswerToQuestionStructure(gq, "Typical " & i.ToString, False)
            Next
            Me.AddAnswerToQuestionStructure(gq, "Custom", True)
            Me.AddAnswerToQuestionStructure(gq, "None", True)
            Me.AddAnswerToQuestionStructure(gq, "Custom Specify", True)

            qts.alQTS.Add(gq)

            '2
            gq = Me.CreateQuestionStructure("Ladder Count", QuestionTypes.NumericRange, True)
            ' The third argument puts the numeric value 1, 2 or 3 on each answer, and it is copied
            ' to the Answer's FloatValue during conversion.
            Me.AddAnswerToQuestionStructure(gq, "Single", True, 1)
            Me.AddAnswerToQuestionStructure(gq, "Double", True, 2)
            Me.AddAnswerToQuestionStructure(gq, "Triple", True, 3)
            qts.alQTS.Add(gq)

            '3
            gq = Me.CreateQuestionStructure("Horizontal Bars", QuestionTypes.SingleChoice, True)
            ' CalcNumLites searches this question's CurrentStringValue for "Top" and "Bottom". Top
            ' & Bottom therefore counts both head and sill bars, while Centered and None count
            ' neither, so renaming these answers changes the lite counts.
            Me.AddAnswerToQuestionStructure(gq, "Top & Bottom", True)
            Me.AddAnswerToQuestionStructure(gq, "Top Only", True)
            Me.AddAnswerToQuestionStructure(gq, "Bottom Only", True)
            Me.AddAnswerToQuestionStructure(gq, "Centered", True)
            Me.AddAnswerToQuestionStructure(gq, "None", True)
            qts.alQTS.Add(gq)

            '4
            gq = Me.CreateQuestionStructure("Vertical Bars", QuestionTypes.SingleChoice, True)
            ' CalcNumLites tests for the substrings "Left" and "Right" here in the same way, so
            ' Left & Right adds bars on both sides.
            Me.AddAnswerToQuestionStructure(gq, "Left & Right", True)
            Me.AddAnswerToQuestionStructure(gq, "Left Only", True)
            Me.AddAnswerToQuestionStructure(gq, "Right Only", True)
            Me.AddAnswerToQuestionStructure(gq, "Centered", True)
            Me.AddAnswerToQuestionStructure(gq, "None", True)
            qts.alQTS.Add(gq)

            '5
            gq = Me.CreateQuestionStructure("Bring Vertical Bars Through", QuestionTypes.SingleChoice, True)
            Me.AddAnswerToQuestionStructure(gq, "No", True)
            Me.AddAnswerToQuestionStructure(gq, "Yes", True)
            Me.AddAnswerToQuestionStructure(gq, "Custom Aligned", True)
            qts.alQTS.Add(gq)

            '6
            qts.alQTS.Add(Me.CreateQuestionStructure("Corner DLO", QuestionTypes.NumericEntry, False))
            ' Numeric-entry and textual questions get no answers, so their Answers list stays
            ' Nothing, and the conversion loop below checks for that.
            qts.alQTS.Add(Me.CreateQuestionStructure("First Bar Spacing", QuestionTypes.NumericEntry, False))

            '7
            gq = Me.CreateQuestionStructure("Number Wide", QuestionTypes.NumericRange, True)
            ' 21 answers, 0 through 20, each carrying its own number as the float value. Number
            ' High and Lower Number Wide use the same range.
            For i = 0 To 20
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            '8
            gq = Me.CreateQuestionStructure("Bring Horizontal Bars Through", QuestionTypes.SingleChoice, True)
            Me.AddAnswerToQuestionStructure(gq, "No", True)
            Me.AddAnswerToQuestionStructure(gq, "Yes", True)
            qts.alQTS.Add(gq)

            '9
            qts.alQTS.Add(Me.CreateQuestionStructure("Second Bar Spacing", QuestionTypes.NumericEntry, False))

            '10
            gq = Me.CreateQuestionStructure("Number High", QuestionTypes.NumericRange, True)
            For i = 0 To 20
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            '11
            gq = Me.CreateQuestionStructure("Full Vertical Bar", QuestionTypes.SingleChoice, False)
            Me.AddAnswerToQuestionStructure(gq, "Yes", True)
            Me.AddAnswerToQuestionStructure(gq, "No", True)
            qts.alQTS.Add(gq)

            '12
            qts.alQTS.Add(Me.CreateQuestionStructure("Grille Bar Spacing", QuestionTypes.NumericEntry, False))

            '13
            gq = Me.CreateQuestionStructure("Lower Number Wide", QuestionTypes.NumericRange, False)
            For i = 0 To 20
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            '14
            gq = Me.CreateQuestionStructure("Lower Number High", QuestionTypes.NumericRange, False)
            ' Lower Number High offers only the single value 1.
            Me.AddAnswerToQuestionStructure(gq, 1.ToString, True, 1)
            qts.alQTS.Add(gq)

            '15
            gq = Me.CreateQuestionStructure("Full Horizontal Bar", QuestionTypes.SingleChoice, False)
            Me.AddAnswerToQuestionStructure(gq, "Yes", True)
            Me.AddAnswerToQuestionStructure(gq, "No", True)
            qts.alQTS.Add(gq)

            ' Head ladder count allows 0 to 9. The sill, left and right counts below allow only 0
            ' to 3.
            gq = Me.CreateQuestionStructure("Ladder Count Head", QuestionTypes.NumericRange, False)
            For i = 0 To 9
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            gq = Me.CreateQuestionStructure("Ladder Count Sill", QuestionTypes.NumericRange, False)
            For i = 0 To 3
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            gq = Me.CreateQuestionStructure("Ladder Count Left", QuestionTypes.NumericRange, False)
            For i = 0 To 3
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            gq = Me.CreateQuestionStructure("Ladder Count Right", QuestionTypes.NumericRange, False)
            For i = 0 To 3
                Me.AddAnswerToQuestionStructure(gq, i.ToString, True, i)
            Next
            qts.alQTS.Add(gq)

            ' Eight hidden choices for how custom bar positions are measured. Nothing else in this
            ' file reads them.
            gq = Me.CreateQuestionStructure("Custom Specify Type", QuestionTypes.SingleChoice, False)
            Me.AddAnswerToQuestionStructure(gq, "Daylight Opening (Left to Right, Top to Bottom)", True)
            Me.AddAnswerToQuestionStructure(gq, "Daylight Opening", True)
            Me.AddAnswerToQuestionStructure(gq, "CL Coordinates from OS Unit (Continuous)", True)
            Me.AddAnswerToQuestionStructure(gq, "CL Coordinates from OS Unit", True)
            Me.AddAnswerToQuestionStructure(gq, "CL Coordinates from OS Glass (Continuous)", True)
            Me.AddAnswerToQuestionStructure(gq, "CL Coordinates from OS Glass (Baseline)", True)
            Me.AddAnswerToQuestionStructure(gq, "Hub(s) Width", True)
            Me.AddAnswerToQuestionStructure(gq, "Outside to Outside", True)
            qts.alQTS.Add(gq)

            gq = Me.CreateQuestionStructure("Custom Specify Direction", QuestionTypes.SingleChoice, False)
            Me.AddAnswerToQuestionStructure(gq, "Left to Right, Bottom to Top", True)
            Me.AddAnswerToQuestionStructure(gq, "Left to Right, Top to Bottom", True)
            qts.alQTS.Add(gq)

            ' Adds 20 interleaved pairs, a numeric Vertical Specify n followed by a textual
            ' Vertical Changed n, for 40 questions. The lower-vertical and horizontal loops below
            ' add 40 each in the same pattern.
            For i = 1 To 20
                qts.alQTS.Add(Me.CreateQuestionStructure("Vertical Specify " & i.ToString, QuestionTypes.NumericEntry, False))
                qts.alQTS.Add(Me.CreateQuestionStructure("Vertical Changed " & i.ToString, QuestionTypes.TextualHeader, False))
            Next

            For i = 1 To 20
                qts.alQTS.Add(Me.CreateQuestionStructure("Lower Vertical Specify " & i.ToString, QuestionTypes.NumericEntry, False))
                qts.alQTS.Add(Me.CreateQuestionStructure("Lower Vertical Changed " & i.ToString, QuestionTypes.TextualHeader, False))
            Next

            For i = 1 To 20
                qts.alQTS.Add(Me.CreateQuestionStructure("Horizontal Specify " & i.ToString, QuestionTypes.NumericEntry, False))
                qts.alQTS.Add(Me.CreateQuestionStructure("Horizontal Changed " & i.ToString, QuestionTypes.TextualHeader, False))
            Next


            Dim sDirection As String
            ' The first pass adds Vertical Applied 1 to 20 and the second pass adds Horizontal
            ' Applied 1 to 20, each a Yes/No choice.
            For ii As Integer = 0 To 1
                If ii = 0 Then
                    sDirection = "Vertical"
                Else
                    sDirection = "Horizontal"
                End If
                For i = 1 To 20
                    gq = Me.CreateQuestionStructure(sDirection & " Applied " & i.ToString, QuestionTypes.SingleChoice, False)
                    Me.AddAnswerToQuestionStructure(gq, "Yes", True)
                    Me.AddAnswerToQuestionStructure(gq, "No", True)
                    qts.alQTS.Add(gq)
                Next
            Next
            ' Textual-header questions hold their value in CurrentStringValue. That is the field
            ' the carry-over below saves and restores for this type.
            qts.alQTS.Add(Me.CreateQuestionStructure("XLocations", QuestionTypes.TextualHeader, False))
            qts.alQTS.Add(Me.CreateQuestionStructure("Pattern Limitations", QuestionTypes.TextualHeader, False))
            qts.alQTS.Add(Me.CreateQuestionStructure("Equal Spacing", QuestionTypes.TextualHeader, False))

            'Used For Standards Questions
            gq = Me.CreateQuestionStructure("Standard", QuestionTypes.SingleChoice, False)
            Me.AddAnswerToQuestionStructure(gq, "Yes", True)
            Me.AddAnswerToQuestionStructure(gq, "No", True)
            qts.alQTS.Add(gq)
            qts.alQTS.Add(Me.CreateQuestionStructure("Standard Name", QuestionTypes.TextualHeader, False))

            'Count
            qts.alQTS.Add(Me.CreateQuestionStructure("Number of Lites", QuestionTypes.NumericEntry, False))
            ' These count questions are written by CalcNumLites rather than chosen by the user.
            ' CalcNumLites resets Radius Lites to 0 and copies Number of Lites into Rectangle
            ' Lites.
            qts.alQTS.Add(Me.CreateQuestionStructure("Number of Rectangle Lites", QuestionTypes.NumericEntry, False))
            qts.alQTS.Add(Me.CreateQuestionStructure("Number of Radius Lites", QuestionTypes.NumericEntry, False))
#End Region

            'Setup new question list
            oNewQL = New QuestionList

            'Add Questions
            For Each gq In qts.alQTS
                ' BackendName is set to the same text as Name. All later lookups, such as
                ' Questions.Item("Number Wide"), go through that string.
                g = New Question(gq.Name, gq.QuestionType, gq.Visible, True, True)
                g.BackendName = gq.Name

                ' Structures built without answers still have Answers as Nothing, so the answer
                ' copy is skipped for them.
                If Not gq.Answers Is Nothing Then 'Temp fix for slab questions
                    For Each ans In gq.Answers
                        ' The answer name is also stored as its StringValue. The float value
                        ' carries the numeric meaning for range questions.
                        a = New Answer(ans.Name)
                        a.FloatValue = ans.FloatValue
                        a.StringValue = ans.Name
                        a.Visible = ans.Visible
                        g.Answers.Add(a)
                    Next
                End If
                ' The new list is kept both as the pattern's Questions and as the source each
                ' glass is compared against and cloned from.
                oNewQL.Add(g)
            Next

            'Lock in all questions
            Questions = oNewQL

            'Add/Remove Questions
            For Each oglass In glass
                ' Decides per glass whether its question list must be replaced. A glass that
                ' matches keeps its own objects and values untouched.
                Dim bNeedToChange As Boolean = False

                ' Any count other than the template's (190) forces a rebuild without checking
                ' names.
                If oglass.Questions.Count <> oNewQL.Count Then
                    bNeedToChange = True
                Else
                    'If they have the same number of questions then
                    'loop through the list of questions and test each question
                    For Each q As Question In oNewQL
                        ' A question missing by backend name means the list is out of date, even
                        ' when the counts are equal.
                        If oglass.Questions.Item(q.BackendName) Is Nothing Then
                            'If the question is missing in the class then set that this needs to be fixed
                            bNeedToChange = True
                            Exit For
                        Else
                            'look to see if the question answers have changed
                            If q.Answers.Count <> oglass.Questions.Item(q.BackendName).Answers.Count Then
                                'if they have a different number of answers the fix it
                                bNeedToChange = True
                                ' A different number of answers on a matching question also forces
                                ' a rebuild.
                                Exit For
                            Else
                                'test for missing answer
                                For Each a In q.Answers
                                    ' Each template answer must also exist by backend name in the
                                    ' glass's copy of the question.
                                    If oglass.Questions.Item(q.BackendName).Answers.Item(a.BackendName) Is Nothing Then
                                        bNeedToChange = True
                                        Exit For
                                    End If
                                Next
                                ' Exit For only leaves the innermost loop, so this line carries
                                ' the result out of the question loop too.
                                If bNeedToChange = True Then Exit For
                            End If
                        End If
                    Next
                End If

                ' Saves each old question's value as text, swaps in a fresh clone of the template,
                ' and then writes back whatever still fits.
                If bNeedToChange = True Then
                    'Set both arrays to the backend question and answer name.
                    Dim sAnswer(0) As String
                    ' Both arrays start with one empty slot at index 0 and grow by one per
                    ' question. With 3 old questions, UBound becomes 3 and slot 0 is never filled.
                    Dim sAnswerValue(0) As String
                    For Each q As Question In oglass.Questions
                        ReDim Preserve sAnswer(UBound(sAnswer) + 1)
                        ReDim Preserve sAnswerValue(UBound(sAnswerValue) + 1)
                        sAnswer(UBound(sAnswer)) = q.BackendName
                        ' Numeric entries are saved as the text of their float value, and textual
                        ' ones as their string. Choice questions are saved as the backend name of
                        ' the current answer. A choice with no current answer leaves its slot as
                        ' Nothing.
                        Select Case q.QuestionType
                            Case QuestionTypes.NumericEntry
                                sAnswerValue(UBound(sAnswerValue)) = CStr(q.CurrentFloatValue)
                            Case QuestionTypes.TextualHeader
                                sAnswerValue(UBound(sAnswerValue)) = q.CurrentStringValue
                            Case Else
                                If Not q.CurrentAnswer Is Nothing Then
                                    sAnswerValue(UBound(sAnswerValue)) = q.CurrentAnswer.BackendName
                                End If
                        End Select
                    Next

                    'Lock in all questions
                    oglass.Questions = CType(oNewQL.Clone(), QuestionList)

                    ' The cloned template does not change the glass shape. This line replaces a
                    ' Picture shape with the window's type.
                    If oglass.GlassShape = WindowTypes.Picture Then
                        oglass.GlassShape = window.WindowType
                    End If

                    'Pre-Load All Defaults
                    For i = 0 To UBound(sAnswer)
                        'Check to see if the question does not exist then don't set values
                        If Len(sAnswer(i)) > 0 And Len(sAnswerValue(i)) > 0 Then
                            ' The Len checks before this line skip slot 0, unanswered choices and
                            ' empty values. This line skips questions the new template no longer
                            ' has, so those values are dropped.
                            If Not oglass.Questions.Item(sAnswer(i)) Is Nothing Then
                                Select Case oglass.Questions.Item(sAnswer(i)).QuestionType
                                    Case QuestionTypes.NumericEntry
                                        ' Non-numeric saved text leaves the template's default
                                        ' value in place.
                                        If IsNumeric(sAnswerValue(i)) = True Then
                                            oglass.Questions.Item(sAnswer(i)).CurrentFloatValue = CSng(sAnswerValue(i))
                                        End If
                                    Case QuestionTypes.TextualHeader
                                        oglass.Questions.Item(sAnswer(i)).CurrentStringValue = sAnswerValue(i)
                                    Case Else
                                        ' A choice is restored only when an answer with the saved
                                        ' backend name still exists. Otherwise it keeps the
                                        ' clone's default.
                                        If oglass.Questions.Item(sAnswer(i)).Answers.Count > 0 Then
                                            If Not oglass.Questions.Item(sAnswer(i)).Answers.Item(sAnswerValue(i)) Is Nothing Then
                                                oglass.Questions.Item(sAnswer(i)).CurrentAnswer = oglass.Questions.Item(sAnswer(i)).Answers.Item(sAnswerValue(i))
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next

                End If

            Next

        End If

        ' The flag is set even when no glass needed changes. Later calls then skip all the work
        ' until some window glass has an empty question list.
        m_Validate_Questions_Called = True

    End Sub

    ''' <summary>
    ''' QuestionStructure is a value type (its fields are set without New), so the caller gets its
    ''' own copy. Answers stays Nothing until AddAnswerToQuestionStructure adds one.
    ''' </summary>
    Public Function CreateQuestionStructure(ByVal strName As String, _
                                            ByVal eQuestionType As QuestionTypes, _
                                            ByVal bVisible As Boolean) As QuestionStructure

        'Create Grille Questions
        Dim gq As QuestionStructure
        gq.Name = strName
        gq.QuestionType = eQuestionType
        gq.Visible = bVisible

        Return gq
    End Function

    ''' <summary>
    ''' Overload for answers with no numeric meaning. It stores a float value of 0.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, ByVal strName As String, ByVal bVis As Boolean)
        AddAnswerToQuestionStructure(tempQts, strName, bVis, 0.0!)
    End Sub

    ''' <summary>
    ''' ByRef is needed because QuestionStructure is a value type. Without it, the answer list
    ''' created below would be lost on the caller's copy.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, _
                                             ByVal strName As String, _
                                             ByVal bVis As Boolean, _
                                             ByVal sFloatValue As Single)
        Dim a As AnswerStructure
        ' The list is created on the first answer only, so answerless questions keep Nothing,
        ' which the conversion loop relies on.
        If tempQts.Answers Is Nothing Then
            tempQts.Answers = New ArrayList
        End If
        a.Name = strName
        a.Visible = bVis
        a.FloatValue = sFloatValue
        tempQts.Answers.Add(a)
    End Sub

    ''' <summary>
    ''' Fills Number of Lites and Number of Rectangle Lites for one glass from its ladder answers
    ''' and the joinery settings, and zeroes Number of Radius Lites. It indexes several questions
    ''' without null checks, so the glass must already hold the full template.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oglass As Glass, ByRef Joineryi As JoineryInfo)

        Dim Ladder As LadderSegs
        Dim NumberWide As Single
        Dim NumberHigh As Single

        Ladder.LadderCount = oglass.Questions.Item("Ladder Count").CurrentFloatValue
        If (Joineryi.DivisionType = DivisionType.Prairie And (Joineryi.LadderType = LadderType.TopOnly Or Joineryi.LadderType = LadderType.NewEngland)) Or _
        Joineryi.LadderType = LadderType.UpperSashPrairie Or Joineryi.LadderType = LadderType.TopOnly_Prairie Then
            Ladder.LadderCount = oglass.Questions.Item("Number High").CurrentFloatValue - 1
        End If

        Dim numlites As Single
        Dim HeadBars As Single
        Dim LeftBars As Single
        Dim RightBars As Single
        Dim SillBars As Single

        numlites = 0

        HeadBars = 0.0
        LeftBars = 0.0
        RightBars = 0.0
        SillBars = 0.0

        ' Radius lites are always reset to 0 here, which is why rectangle lites are later copied
        ' straight from the total.
        If Not IsNothing(oglass.Questions.Item("Number of Radius Lites")) Then
            oglass.Questions.Item("Number of Radius Lites").CurrentFloatValue = 0
        End If

        ' Frank uses fixed counts instead of the width and height answers. The base is 7 + 4 + 1 +
        ' 1 - 1 = 12, so the total written below is 13. A Yes on Full Vertical Bar adds 1 and a
        ' Yes on Full Horizontal Bar adds 2, so with both the total is 16.
        If Joineryi.LadderType = LadderType.Frank Then
            'Frank throws all logic out the window because the columns have very strange rules
            numlites = 7
            HeadBars = 4.0
            LeftBars = 1.0
            RightBars = 1.0
            If Not IsNothing(oglass.Questions.Item("Full Vertical Bar")) Then
                If oglass.Questions.Item("Full Vertical Bar").CurrentStringValue = "Yes" Then
                    HeadBars += 1
                End If
            End If
            If Not IsNothing(oglass.Questions.Item("Full Horizontal Bar")) Then
                If oglass.Questions.Item("Full Horizontal Bar").CurrentStringValue = "Yes" Then
                    LeftBars += 1
                    RightBars += 1
                End If
            End If
            numlites = numlites + HeadBars + LeftBars + RightBars - 1
            ' The bar totals are cleared so that only numlites reaches the final sum for Frank.
            HeadBars = 0.0
            LeftBars = 0.0
            RightBars = 0.0

        Else
            ' Values are rounded to whole counts before they are multiplied into bar totals.
            NumberWide = Math.Round(oglass.Questions.Item("Number Wide").CurrentFloatValue)
            NumberHigh = Math.Round(oglass.Questions.Item("Number High").CurrentFloatValue)

            Ladder.Head = Math.Round(oglass.Questions.Item("Ladder Count Head").CurrentFloatValue)
            Ladder.Sill = Math.Round(oglass.Questions.Item("Ladder Count Sill").CurrentFloatValue)
            Ladder.LeftSide = Math.Round(oglass.Questions.Item("Ladder Count Left").CurrentFloatValue)
            Ladder.RightSide = Math.Round(oglass.Questions.Item("Ladder Count Right").CurrentFloatValue)

            ' When the count is entered as bars, the lite count is one more. For example, 2 bars
            ' across gives 3 lites across.
            If Joineryi.NumberWideReference = WideHighReference.Number_Of_Bars Then
                NumberWide = NumberWide + 1
            End If
            If Joineryi.NumberHighReference = WideHighReference.Number_Of_Bars Then
                NumberHigh = NumberHigh + 1
            End If

            ' Head and sill segments are the lites across multiplied by that edge's ladder depth.
            ' For example, Number Wide 3 with Head 1 gives 3 head bars.
            If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then HeadBars = NumberWide * Ladder.Head
            If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then SillBars = NumberWide * Ladder.Sill

            If InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Left") > 0 Then

                ' Side segments are the lites high multiplied by the side depth, minus the corner
                ' cells already counted by the head and sill. Empress subtracts Head times
                ' LeftSide, while other types subtract Head squared. For example, NumberHigh 4
                ' with all depths 1 and Top & Bottom gives 4 - 1 - 1 = 2.
                LeftBars = NumberHigh * Ladder.LeftSide
                'Now for some special corner cases:
                Select Case Joineryi.LadderType
                    Case LadderType.Empress
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            LeftBars -= Ladder.Head * Ladder.LeftSide
                        End If
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            LeftBars -= Ladder.Sill * Ladder.LeftSide
                        End If
                    Case Else
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            LeftBars -= Ladder.Head ^ 2
                        End If
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            LeftBars -= Ladder.Sill ^ 2
                        End If
                End Select
            End If
            If InStr(oglass.Questions("Vertical Bars").CurrentStringValue, "Right") > 0 Then
                ' The right side uses the same overlap rules with RightSide in place of LeftSide.
                RightBars = NumberHigh * Ladder.RightSide
                'Now for some special corner cases:
                Select Case Joineryi.LadderType
                    Case LadderType.Empress
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            RightBars -= Ladder.Head * Ladder.RightSide
                        End If
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            RightBars -= Ladder.Sill * Ladder.RightSide
                        End If
                    Case Else
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            RightBars -= Ladder.Head ^ 2
                        End If
                        If InStr(oglass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            RightBars -= Ladder.Sill ^ 2
                        End If
                End Select
            End If
        End If

        ' New England first sums the edge segments. If both lower questions exist and are visible,
        ' or all DOs are the same, it adds Lower Number Wide times Lower Number High. Otherwise it
        ' replaces the total with NumberWide times NumberHigh.
        If Joineryi.LadderType = LadderType.NewEngland Then  'New England's need to add segment count instead of divide
            oglass.Questions.Item("Number of Lites").CurrentFloatValue = HeadBars + SillBars + LeftBars + RightBars

            If Not IsNothing(oglass.Questions("Lower Number Wide")) AndAlso Not IsNothing(oglass.Questions("Lower Number High")) Then
                If (oglass.Questions("Lower Number Wide").Visible AndAlso oglass.Questions("Lower Number High").Visible) Or _
                Joineryi.AllDOsSame Then
                    'Does the pattern have a segement added, or is it equal to the other dimort
                    With oglass.Questions("Number of Lites")
                        .CurrentFloatValue += (oglass.Questions("Lower Number Wide").CurrentFloatValue * oglass.Questions("Lower Number High").CurrentFloatValue)
                    End With
                Else
                    'Does the pattern subtract segments from the other domort
                    oglass.Questions.Item("Number of Lites").CurrentFloatValue = NumberWide * NumberHigh
                End If
            Else
                oglass.Questions.Item("Number of Lites").CurrentFloatValue = NumberWide * NumberHigh
            End If
        Else
            ' For other types the total is the bar segments plus numlites plus one. For example,
            ' Wide 3, High 4, all depths 1, Top & Bottom and Left & Right give 3 + 3 + 2 + 2 + 0 +
            ' 1 = 11.
            oglass.Questions.Item("Number of Lites").CurrentFloatValue = HeadBars + SillBars + LeftBars + RightBars + numlites + 1
        End If

        'IF no radius there are no radius LITES
        If Not IsNothing(oglass.Questions.Item("Number of Rectangle Lites")) Then
            ' Radius lites were zeroed above, so every counted lite is treated as rectangular.
            oglass.Questions.Item("Number of Rectangle Lites").CurrentFloatValue = oglass.Questions.Item("Number of Lites").CurrentFloatValue
        End If

        '**************************************FOR INVERTED DIVISION***************************************
        'If inverted division (one lite area) the number of lites must be decreased
        'To be compared to the script
        Select Case Joineryi.LadderType
            ' Inverted division removes one lite from both totals, for example 11 becomes 10.
            Case LadderType.Inverted
                With oglass.Questions.Item("Number of Lites")
                    .CurrentFloatValue -= 1
                End With
                If Not IsNothing(oglass.Questions.Item("Number of Rectangle Lites")) Then
                    With oglass.Questions.Item("Number of Rectangle Lites")
                        .CurrentFloatValue -= 1
                    End With
                End If
        End Select
        '**************************************FOR INVERTED DIVISION***************************************
    End Sub

    ''' <summary>
    ''' Builds a fixed-format decimal string. The part after the point is padded with zeros or cut,
    ''' not rounded, to TailLength. The part before the point is left-padded to HeadLength but never
    ''' shortened. For example, ("3.5", 3, 2) gives "03.500", ("12.349", 2, 1) gives "12.34", and
    ''' ("7", 2, 3) gives "007.00".
    ''' </summary>
    Public Function FormatWithDecmial(ByVal Value As String, _
    ByVal TailLength As Integer, _
    ByVal HeadLength As Integer) As String

        Dim sPadChar As Char = CChar("0")

        If Not IsNothing(Value) Then
            Dim DecimalLocation As Integer = Value.IndexOf(".", 0)
            Dim TailValue As String

            Dim HeadValue As String

            Dim strDecimal As String

            If DecimalLocation > 0 Then
                TailValue = Value.Substring(DecimalLocation + 1)
                ' Extra digits are simply dropped, so "1.239" with TailLength 2 becomes "1.23"
                ' rather than "1.24".
                If TailValue.Length < TailLength Then
                    TailValue = TailValue.PadRight(TailLength, sPadChar)
                ElseIf TailValue.Length > TailLength Then
                    TailValue = TailValue.Substring(0, TailLength)
                End If
                HeadValue = Value.Substring(0, DecimalLocation)
                HeadValue = HeadValue.PadLeft(HeadLength, sPadChar)
            Else
                ' A value with no decimal point gets an all-zero tail of TailLength digits.
                TailValue = New String(sPadChar, TailLength)
                HeadValue = Value.PadLeft(HeadLength, sPadChar)
            End If
            strDecimal = HeadValue & "." & TailValue

            FormatWithDecmial = strDecimal
        Else
            'The value is nothing
            FormatWithDecmial = New String(sPadChar, HeadLength) & "." & New String(sPadChar, TailLength)
        End If

    End Function

    ''' <summary>
    ''' Hides Grille Bar Spacing on every glass, then shows it again on eligible glasses. A glass is
    ''' eligible if any glass's division type contains "Custom" and it sits at or after the first
    ''' glass located at the last glass's start point. It is then shown when DOSizing is False or
    ''' the ladder type is Ladder.
    ''' </summary>
    Private Sub SetDOSizeVisibility(ByVal DOSizing As Boolean)
        Dim CustomFound As Boolean
        Dim DOFound As Boolean
        Dim oGlass As Glass
        For Each oGlass In glass
            If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                CustomFound = True
                Exit For
            End If
        Next
        For Each oGlass In glass
            ' Once set, DOFound stays True for the rest of the loop. The last glass always matches
            ' its own start point, so it is eligible whenever Custom was found.
            If oGlass.StartX = glass.Item(glass.Count - 1).StartX And oGlass.StartY = glass.Item(glass.Count - 1).StartY Then
                DOFound = True
            End If
            If Not oGlass.Questions.Item("Grille Bar Spacing") Is Nothing Then
                ' Spacing is hidden first so that glasses failing the test below end up hidden,
                ' whatever they showed before.
                oGlass.Questions.Item("Grille Bar Spacing").Visible = False
            End If
            If DOFound And CustomFound = True Then
                If DOSizing = False Then
                    If Not oGlass.Questions.Item("Grille Bar Spacing") Is Nothing Then
                        oGlass.Questions.Item("Grille Bar Spacing").Visible = True
                    End If
                End If
                Select Case JoineryI.LadderType
                    Case LadderType.Ladder
                        If Not oGlass.Questions.Item("Grille Bar Spacing") Is Nothing Then
                            oGlass.Questions.Item("Grille Bar Spacing").Visible = True
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rounds the Corner DLO value by the configured mode, raises it to the minimum
    ''' Prairie/Craftsman size when one is set, and records it as Prairie_Craftsman_Size. It then
    ''' writes back a string with one padded leading digit and RoundCornerDLOTol decimals. For
    ''' example, 2.5 with tolerance 3 becomes "2.500".
    ''' </summary>
    Private Sub SetCornerDLO(ByVal oglass As Glass)

        Select Case JoineryI.RoundCornerDLO
            Case RoundTypes.DecimalPlaces
                Dim DecResult As String
                ' In decimal-places mode the current string value and the tolerance go to
                ' TruncateDecmial. Only a numeric result replaces the float value.
                DecResult = TruncateDecmial(oglass.Questions("Corner DLO").CurrentStringValue, JoineryI.RoundCornerDLOTol)
                If IsNumeric(DecResult) Then
                    oglass.Questions("Corner DLO").CurrentFloatValue = CType(DecResult, Single)
                End If
            Case RoundTypes.Tolerance
                ' In tolerance mode the float value is passed through the GeneralMath Round helper
                ' with the configured tolerance.
                oglass.Questions("Corner DLO").CurrentFloatValue = ZALDETIA.CommonLibrary.GeneralMath.Round(oglass.Questions("Corner DLO").CurrentFloatValue, JoineryI.RoundCornerDLOTol, 0)
        End Select

        ' A value above the minimum is kept and recorded. A value at or below it is raised to the
        ' minimum, and Prairie_Craftsman_Size is not updated in that branch. For example, with a
        ' minimum of 1.5, a value of 1.25 becomes 1.5.
        If JoineryI.MinPrairieCraftsmanSize > 0 Then
            If oglass.Questions.Item("Corner DLO").CurrentFloatValue > JoineryI.MinPrairieCraftsmanSize Then
                JoineryI.Prairie_Craftsman_Size = oglass.Questions.Item("Corner DLO").CurrentFloatValue
            Else
                oglass.Questions.Item("Corner DLO").CurrentFloatValue = JoineryI.MinPrairieCraftsmanSize
            End If
        Else
            ' With no minimum set, the rounded value is recorded as it is.
            JoineryI.Prairie_Craftsman_Size = oglass.Questions.Item("Corner DLO").CurrentFloatValue
        End If

        'Create a string decimal from the float value
        oglass.Questions.Item("Corner DLO").CurrentStringValue = Me.FormatWithDecmial(CStr(oglass.Questions.Item("Corner DLO").CurrentFloatValue), CInt(JoineryI.RoundCornerDLOTol), 1)
    End Sub

#End Region

End Class

#End Region
