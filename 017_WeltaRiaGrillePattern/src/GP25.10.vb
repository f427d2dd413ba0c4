' Builds and checks the question set each glass in a window uses for this grille pattern, picks
' standard answers, re-centres bar positions and counts lites. Validate_Questions lays out the
' questions as structures through CreateQuestionStructure and AddAnswerToQuestionStructure, turns
' them into Question objects and stores them in Questions. It then rebuilds any glass whose list
' does not match, carrying each current answer across by backend name. ValidateGAIandGlass either
' unlocks "Grille Division Type" or forces it to None for each glass, and calls SetStandardNum,
' which fills Number Wide and Number High from GetStandardNum. CalcNumLites reads those counts
' back and writes the lite totals into hidden questions, and the m_Validate_Questions_Called flag
' keeps the question rebuild from running more than needed.
#Region "Options"
Option Explicit On
Option Strict On
#End Region

#Region "Imports"
Imports System
Imports ZALDETIA.Resources
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Design
Imports System.Drawing.Text
Imports System.Drawing.Font
Imports System.Windows.Forms
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.UtilityClasses
Imports WeltaRia.Interfaces
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.RenderControl
Imports System.Data.SqlClient
Imports ZALDETIA.Debug
Imports GrilleRotation = ZALDETIA.CommonLibrary.ZALDETIACommonEnumerations.GrilleRotation

#End Region


Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Enumerations"

#End Region


#Region "Data Members/Properties"

#End Region


#Region "Functions"

    ''' <summary>
    ''' Mirrors the previous bars' X positions about the window's centre so each pair sits
    ''' symmetrically, and returns them as new bars whose start and end X are the same. For example,
    ''' with StartX 0, Width 100 and sorted positions 20, 45, 70, the outer pair becomes (20 + (100
    ''' - 70)) / 2 = 25 and 75, and the middle bar becomes 50. A null list or one holding a single
    ''' bar is returned unchanged.
    ''' </summary>
    Private Function GetAdjustedAlignmentPreviousBars(ByVal oGlass As Glass, ByRef PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList
        Dim arrGX() As Single = Nothing
        Dim arrGX_adj() As Single = Nothing
        Dim h As Integer
        Dim J As Integer
        Dim gb As GrilleBar = Nothing
        Dim GbList As GrilleBarList

        If Not PrevGBList Is Nothing Then
            If PrevGBList.Count > 1 Then
                ' Both arrays get one slot per previous bar, so the result always has as many bars
                ' as the input.
                ReDim arrGX(PrevGBList.Count - 1)
                ReDim arrGX_adj(PrevGBList.Count - 1)

                For h = 0 To UBound(arrGX)
                    arrGX(h) = PrevGBList(h).DrawStartX
                Next
                ' The pairing below matches the i-th bar from the left with the i-th bar from the
                ' right, so the positions must be in ascending order first.
                Array.Sort(arrGX)
                ' CInt uses banker's rounding, so with four bars UBound / 2 = 1.5 becomes 2 and
                ' the middle pair is computed twice; both passes give the same symmetric pair.
                ' With three bars, 1.0 stops at the centre bar, which maps onto itself.
                For h = 0 To CInt(UBound(arrGX) / 2)
                    ' Averages the left bar's offset from StartX with its partner's offset from
                    ' the right edge, so the pair ends up equidistant from both sides.
                    arrGX_adj(h) = window.StartX + (arrGX(h) - window.StartX + (window.StartX + window.Width - arrGX(UBound(arrGX) - h))) / 2
                    ' Places the partner at the same offset measured from the right edge, which
                    ' keeps the pair symmetric.
                    arrGX_adj(UBound(arrGX_adj) - h) = window.StartX + window.Width - (arrGX_adj(h) - window.StartX)
                Next
                GbList = New GrilleBarList
                For J = 0 To UBound(arrGX_adj)
                    gb = New GrilleBar(GrilleBarTypes.Horizontal)
                    gb.DrawStartX = arrGX_adj(J)
                    gb.DrawEndX = arrGX_adj(J)
                    GbList.Add(gb)

                Next
                Return GbList
            End If
        End If
        ' Reached when there is no list or it has at most one bar; the caller gets back the same
        ' list object.
        Return PrevGBList
    End Function

    ''' <summary>
    ''' Sets "Number Wide" and "Number High" for one glass from the standard counts that
    ''' GetStandardNum finds. If no standard is found, the Typical choice is hidden and the glass
    ''' falls back to Custom.
    ''' </summary>
    Private Sub SetStandardNum(ByVal GlassNum As Integer)
        Dim h As Integer
        Dim oAns As Answer
        Dim oLastAns As Answer
        Dim oQuestion As Question
        Dim bFound As Boolean
        Dim aNumWide(1) As Integer
        Dim aNumhigh() As Integer
        ReDim aNumhigh(1)
        ' GetStandardNum runs before the GlassNum >= 0 test, so it is called with negative indexes
        ' too; only the question updates below are skipped for them.
        bFound = GetStandardNum(GlassNum, aNumWide, aNumhigh)
        If GlassNum >= 0 Then
            ' With no standard, Typical cannot be offered. If it is the current choice, Custom
            ' replaces it so the glass is never left on a hidden answer.
            If bFound = False Then
                oQuestion = glass(GlassNum).Questions("Grille Division Type")
                oLastAns = oQuestion.Answers("Typical")
                oLastAns.Visible = False
                If oQuestion.CurrentAnswer Is oLastAns Then
                    oQuestion.CurrentAnswer = oQuestion.Answers("Custom")
                End If
                oQuestion = Nothing
            Else
                ' Only the first wide count is applied; answers are found by their text, so a
                ' count of 3 selects the answer named "3".
                oQuestion = glass(GlassNum).Questions("Number Wide")
                oAns = oQuestion.Answers(CStr(aNumWide(0)))
                If Not IsNothing(oQuestion) And Not IsNothing(oAns) Then
                    oAns.Visible = True
                    oQuestion.CurrentAnswer = oAns
                End If

                oQuestion = glass(GlassNum).Questions("Number High")
                If Not IsNothing(oQuestion) Then
                    Dim iNumHigh As Single = 0
                    ' Every positive high count is made selectable, but only the first one becomes
                    ' the current answer.
                    For h = 0 To UBound(aNumhigh)
                        If aNumhigh(h) > 0 Then
                            oAns = oQuestion.Answers(aNumhigh(h).ToString())
                            If Not (IsNothing(oAns)) Then
                                oAns.Visible = True
                            End If
                            iNumHigh += 1
                        End If
                    Next
                    ' aNumhigh(0) is used even if it is 0, which selects the "0" answer built in
                    ' Validate_Questions.
                    oQuestion.CurrentAnswer = oQuestion.Answers(CStr(aNumhigh(0)))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides for each glass whether its "Grille Division Type" question can be edited. It does
    ''' this through the array overload of ValidateGAIandGlass, which can clear a glass's entry.
    ''' </summary>
    Private Sub ValidateGAIandGlass()
        Dim h As Integer
        Dim oQuestion As Question
        Dim bControlAi As Boolean()
        ' One flag per glass, indexed like glass, so entry h controls glass(h).
        ReDim bControlAi(glass.Count - 1)

        For h = 0 To UBound(bControlAi)
            bControlAi(h) = True
        Next
        ' Every flag starts True, so a glass stays enabled unless the overload turns its flag off.
        ValidateGAIandGlass(bControlAi)
        For h = 0 To glass.Count - 1
            oQuestion = glass(h).Questions("Grille Division Type")
            ' An enabled glass that is still locked, for example one the Else branch forced to
            ' None on an earlier call, gets a real default back: Typical with its standard counts
            ' when Typical is offered, otherwise Custom.
            If bControlAi(h) Then
                If oQuestion.Visible Then
                    If oQuestion.Locked Then
                        If oQuestion.Answers("Typical").Visible Then
                            oQuestion.CurrentAnswer = oQuestion.Answers("Typical")
                            SetStandardNum(h)
                        Else
                            oQuestion.CurrentAnswer = oQuestion.Answers("Custom")
                        End If
                    End If
                    ' Unlocking happens for every visible question of an enabled glass, whether or
                    ' not the default was reapplied.
                    oQuestion.Locked = False
                End If
            Else
                ' A disabled glass is set to None and locked, so it shows no grille division until
                ' a later call enables it again.
                oQuestion.CurrentAnswer = oQuestion.Answers("None")
                oQuestion.Locked = True
            End If
        Next
    End Sub


    '--------------------------------------------------------------------------------------------------
    ' Procedure	: Validate_Questions
    ' DateTime	: 10/21/2011
    ' Purpose   : Validate/setup a standard set of questions based on GrillePatternData
    '               This essentially replaces the INITIALITATION portion of the VBWindow
    '--------------------------------------------------------------------------------------------------
    Private Sub Validate_Questions()
        Dim blnFound As Boolean  'Use a boolean flag to see if there's an issue with the Question List to conform to spec
        Dim nGlassCounter As Integer 'Used to loop through all, or a specific, glass
        Dim oAll As Answer 'Used to quick check for incorrect answers
        Dim oGS As Glass 'Glass Level Variables
        Dim oQstN As Question
        Dim nTemp As Integer

        ' SetupSteps runs only when an engine exists and has no steps yet, so repeat calls leave
        ' an existing step list alone.
        If Not grilleEngine Is Nothing Then 'Only perform this is the grille engine has constructed a Step List
            If grilleEngine.Steps.Count = 0 Then 'If it hasn't been populated, we'll try to populate it here
                grilleEngine.SetupSteps() 'Begins a recursive call to build the steps list off of Paradigm Line answers and questions
            End If
        End If

        Dim i As Integer
        ' A glass with an empty question list forces a full rebuild even after an earlier call set
        ' the flag.
        For nGlassCounter = 0 To window.glass.Count - 1
            If window.glass(nGlassCounter).Questions.Count = 0 Then
                m_Validate_Questions_Called = False
            End If
        Next

        ' When the flag is set and every glass has questions, this whole block is skipped and only
        ' the flag is set again at the end.
        If Not m_Validate_Questions_Called Then
            '----------------------------------
            'Build all the QuestionList Object
            '----------------------------------
            Dim QList As New QuestionList
            ' QtsList is assigned a member without New, so it is a value type; its ArrayList keeps
            ' the question structures in the order the questions will be built.
            Dim QtsList As QtsQuestionList
            QtsList.alQTS = New System.Collections.ArrayList
            'Build a Temp Question QuestionStructure variable for creating the Question objects
            Dim tempQts As QuestionStructure
            '<------------Start of Question List------------>
            '----------------------------Q------------------------  '-----ANS-----  '-Flt-  '---Answer Choices---
            tempQts = CreateQuestionStructure("Grille Division Type", QuestionTypes.YesNo, True)
            ' Only Typical, Custom, None and Custom Specify are visible; the twenty numbered
            ' Typical answers exist but stay hidden.
            AddAnswerToQuestionStructure(tempQts, "Typical", True) '  ' Typical/Per sketch
            For i = 1 To 20                                        '  ' Typical/Per sketch - numbered
                AddAnswerToQuestionStructure(tempQts, "Typical " & i, False)
            Next
            AddAnswerToQuestionStructure(tempQts, "Custom", True)
            AddAnswerToQuestionStructure(tempQts, "None", True)
            AddAnswerToQuestionStructure(tempQts, "Custom Specify", True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Bring Vertical Bars Through", QuestionTypes.YesNo, True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            AddAnswerToQuestionStructure(tempQts, "Custom Aligned", True)
            QtsList.alQTS.Add(tempQts)

            ' Answers 0 to 20 carry a FloatValue equal to their number, so choosing an answer also
            ' sets the count used by CalcNumLites.
            tempQts = CreateQuestionStructure("Number Wide", QuestionTypes.Integer, True)
            For i = 0 To 20
                AddAnswerToQuestionStructure(tempQts, CStr(i), True, CSng(i))
            Next
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Bring Horizontal Bars Through", QuestionTypes.YesNo, True)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Number High", QuestionTypes.Integer, True)
            For i = 0 To 20
                AddAnswerToQuestionStructure(tempQts, CStr(i), True, CSng(i))
            Next
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Grille Bar Spacing", QuestionTypes.Double, True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Horizontal Bar Type", QuestionTypes.YesNo, False)
            AddAnswerToQuestionStructure(tempQts, "Rectangle", True)
            AddAnswerToQuestionStructure(tempQts, "Match Head", True)
            AddAnswerToQuestionStructure(tempQts, "Match Sill", True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("X Pattern Division Height", QuestionTypes.Double, True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Checkrail Orientation", QuestionTypes.YesNo, True)
            AddAnswerToQuestionStructure(tempQts, "Vertical", True)
            AddAnswerToQuestionStructure(tempQts, "N/A", True)
            AddAnswerToQuestionStructure(tempQts, "Horizontal", True)
            QtsList.alQTS.Add(tempQts)

            ' Unlike the counts above, the checkrail bar number starts at 1, so it has 20 answers
            ' rather than 21.
            tempQts = CreateQuestionStructure("Checkrail Bar Number", QuestionTypes.Integer, True)
            For i = 1 To 20
                AddAnswerToQuestionStructure(tempQts, CStr(i), True, CSng(i))
            Next
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Equal Spacing", QuestionTypes.YesNo, False)
            AddAnswerToQuestionStructure(tempQts, "True", True)
            AddAnswerToQuestionStructure(tempQts, "False", True)
            QtsList.alQTS.Add(tempQts)

            ' These questions are created without answers, so their Answers list stays Nothing and
            ' they hold only a float or string value.
            QtsList.alQTS.Add(CreateQuestionStructure("Number of Lites", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("Number of Rectangle Lites", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("Number of Radius Lites", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("Pattern Limitations", QuestionTypes.String, False))


            'Standard Name Questions
            tempQts = CreateQuestionStructure("Standard", QuestionTypes.YesNo, False)
            AddAnswerToQuestionStructure(tempQts, "Yes", True)
            AddAnswerToQuestionStructure(tempQts, "No", True)
            QtsList.alQTS.Add(tempQts)
            QtsList.alQTS.Add(CreateQuestionStructure("Standard Name", QuestionTypes.String, False)) 'Converted from YesNo to String Question Type due to Vinyl plan code being changed

            QtsList.alQTS.Add(CreateQuestionStructure("Standard Number Wide", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("Standard Number High", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("Standard Number of Lites", QuestionTypes.Double, False))
            QtsList.alQTS.Add(CreateQuestionStructure("XLocations", QuestionTypes.String, False))

            tempQts = CreateQuestionStructure("Custom Specify Type", QuestionTypes.YesNo, False)
            AddAnswerToQuestionStructure(tempQts, "Daylight Opening (Left to Right, Top to Bottom)", True)
            AddAnswerToQuestionStructure(tempQts, "Daylight Opening", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from OS Unit (Continuous)", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from OS Unit", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from OS Glass (Continuous)", True)
            AddAnswerToQuestionStructure(tempQts, "CL Coordinates from OS Glass (Baseline)", True)
            AddAnswerToQuestionStructure(tempQts, "Hub(s) Width", False)
            AddAnswerToQuestionStructure(tempQts, "Outside to Outside", True)
            QtsList.alQTS.Add(tempQts)

            tempQts = CreateQuestionStructure("Custom Specify Direction", QuestionTypes.YesNo, False)
            AddAnswerToQuestionStructure(tempQts, "Left to Right, Bottom to Top", True)
            AddAnswerToQuestionStructure(tempQts, "Left to Right, Top to Bottom", True)
            QtsList.alQTS.Add(tempQts)

            ' Adds a position (Double) and a changed marker (String) for each of up to 20 vertical
            ' bars, then for 20 horizontal bars, so 80 questions in all.
            For i = 1 To 20
                QtsList.alQTS.Add(CreateQuestionStructure(("Vertical Specify " & i), QuestionTypes.Double, False))
                QtsList.alQTS.Add(CreateQuestionStructure(("Vertical Changed " & i), QuestionTypes.String, False))
            Next
            For i = 1 To 20
                QtsList.alQTS.Add(CreateQuestionStructure(("Horizontal Specify " & i), QuestionTypes.Double, False))
                QtsList.alQTS.Add(CreateQuestionStructure(("Horizontal Changed " & i), QuestionTypes.String, False))
            Next

            Dim strFlag As String
            'List The 20 Vertical and 20 Horizontal Bars
            For nTemp = 0 To 1
                If nTemp = 0 Then
                    strFlag = "Vertical"
                Else
                    strFlag = "Horizontal"
                End If
                For i = 1 To 20
                    tempQts = CreateQuestionStructure(strFlag & " Applied " & i, QuestionTypes.YesNo, False)
                    AddAnswerToQuestionStructure(tempQts, "Yes", True)
                    AddAnswerToQuestionStructure(tempQts, "No", True)
                    QtsList.alQTS.Add(tempQts)
                Next
            Next
            '<------------End of Question List------------>

            '<------------Populate the Questions------------>
            QList = New QuestionList 'Create a Temporary Question List to Populate
            ' Each structure becomes a Question whose BackendName is its name; the glass lookups
            ' below depend on that name.
            For Each tempQts In QtsList.alQTS
                'Populate Data Members for each particular Question
                oQstN = New Question(tempQts.Name, tempQts.QuestionType, tempQts.Visible, True, True)
                oQstN.BackendName = tempQts.Name
                ' Double and String questions have no answer structures, so they get no Answer
                ' objects.
                If Not tempQts.Answers Is Nothing Then
                    For Each AnsStruct As AnswerStructure In tempQts.Answers
                        With AnsStruct
                            Dim oAnsN As New Answer(.Name)
                            oAnsN.FloatValue = .FloatValue
                            oAnsN.StringValue = .Name
                            oAnsN.Visible = .Visible
                            oQstN.Answers.Add(oAnsN)
                        End With
                    Next
                End If
                QList.Add(oQstN) 'The Question Object has all the answers prepopulated, add it to the Question List
            Next
            ' From here on, Questions holds the freshly built template; each glass receives its
            ' own clone when it needs rebuilding.
            Questions = QList 'Populate the New Question Listing to the Line

            '< ---- Compare Current Visual Window Configuration to the Backend Configuration
            ' If there's a difference, copy the Window Configuration to the Visual Window, otherwise do nothing ------>
            For Each oGS In glass
                blnFound = False
                If oGS.Questions.Count <> QList.Count Then
                    blnFound = True
                Else
                    For Each oQstN In QList
                        If oGS.Questions(oQstN.BackendName) Is Nothing Then
                            blnFound = True
                            Exit For
                        ElseIf oQstN.Answers.Count <> oGS.Questions(oQstN.BackendName).Answers.Count Then
                            'Check to see if there is not the same number of Questions in both
                            blnFound = True
                            Exit For
                        Else
                            ' Answers are matched by BackendName, so a glass with an older answer
                            ' set is caught even when the counts happen to agree.
                            For Each oAll In oQstN.Answers
                                If oGS.Questions(oQstN.BackendName).Answers(oAll.BackendName) Is Nothing Then 'Check to see if the names/library are the same overall
                                    blnFound = True
                                    Exit For
                                End If
                            Next
                            If blnFound Then Exit For
                        End If
                    Next
                End If

                ' Before the glass's questions are replaced, each question's backend name and
                ' current value are saved as text so they can be written back afterwards.
                If blnFound Then 'If this is a brand new line, or an incorrectly set up line
                    'Define a List, used to press the Current Line Information into a form we can reapply to the new Questions
                    Dim dim_ques_list() As String
                    Dim dim_ans_list() As String
                    ' Both arrays start with one empty slot at index 0 that is never filled; the
                    ' Len checks in the restore loop skip it.
                    ReDim dim_ques_list(0)
                    ReDim dim_ans_list(0)

                    'Fill out the array from the Glass Questions at this point
                    For Each oQstN In oGS.Questions
                        ' The arrays grow by one slot per question, so question and answer text
                        ' stay at the same index.
                        ReDim Preserve dim_ques_list(UBound(dim_ques_list) + 1)
                        ReDim Preserve dim_ans_list(UBound(dim_ans_list) + 1)

                        dim_ques_list(UBound(dim_ques_list)) = oQstN.BackendName

                        Select Case oQstN.QuestionType
                            Case QuestionTypes.[Double]
                                dim_ans_list(UBound(dim_ans_list)) = CStr(oQstN.CurrentFloatValue)
                            Case QuestionTypes.[String]
                                dim_ans_list(UBound(dim_ans_list)) = oQstN.CurrentStringValue
                            Case Else
                                ' A choice question with no current answer leaves its slot
                                ' Nothing, and Len treats Nothing as zero length, so it is not
                                ' restored.
                                If Not oQstN.CurrentAnswer Is Nothing Then
                                    dim_ans_list(UBound(dim_ans_list)) = oQstN.CurrentAnswer.BackendName
                                End If
                        End Select
                    Next 'Question in the current glass questions

                    'Validate the Cloned Questions List, s.t. no cross talk modifies them individually
                    oGS.Questions = CType(QList.Clone, QuestionList) 'This is the Validation of the actual Questions
                    ' A glass still marked generic takes the window's type, so later shape-based
                    ' code has a concrete shape.
                    If oGS.GlassShape = WindowTypes.generic Then oGS.GlassShape = window.WindowType

                    'At this point, we run the data defining the glass from the Paradigm line back into the new Questions to reapply them
                    For nTemp = 0 To CInt(UBound(dim_ques_list))
                        If Len(dim_ques_list(nTemp)) > 0 And Len(dim_ans_list(nTemp)) > 0 Then
                            If Not oGS.Questions(dim_ques_list(nTemp)) Is Nothing Then
                                Select Case oGS.Questions(dim_ques_list(nTemp)).QuestionType
                                    Case QuestionTypes.[Double]
                                        ' A float value is restored only if its saved text is
                                        ' still numeric.
                                        If IsNumeric(dim_ans_list(nTemp)) Then
                                            oGS.Questions(dim_ques_list(nTemp)).CurrentFloatValue = CSng(dim_ans_list(nTemp))
                                        End If
                                    Case QuestionTypes.[String]
                                        oGS.Questions(dim_ques_list(nTemp)).CurrentStringValue = dim_ans_list(nTemp)
                                    Case Else
                                        ' A saved choice is applied only if the new question still
                                        ' offers an answer with that backend name; otherwise the
                                        ' clone keeps its default.
                                        If oGS.Questions(dim_ques_list(nTemp)).Answers.Count > 0 Then
                                            If Not oGS.Questions(dim_ques_list(nTemp)).Answers(dim_ans_list(nTemp)) Is Nothing Then
                                                oGS.Questions(dim_ques_list(nTemp)).CurrentAnswer = oGS.Questions(dim_ques_list(nTemp)).Answers(dim_ans_list(nTemp))
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next 'Re-poppulate the answers
                End If

            Next
            ' A second pass checks each glass against Questions as read back through the property,
            ' so a glass is rebuilt again only if that list differs from what the first pass
            ' applied. It uses the same save, clone and restore steps.
            For Each oGS In glass
                blnFound = False
                ' The mismatch rules match the first pass: count, missing question, answer count,
                ' or a missing answer name.
                If oGS.Questions.Count <> Questions.Count Then 'Check to see if there is not the same number of Questions in both
                    blnFound = True
                Else
                    For Each oQstN In Questions
                        If oGS.Questions(oQstN.BackendName) Is Nothing Then
                            blnFound = True
                            Exit For
                        ElseIf oQstN.Answers.Count <> oGS.Questions(oQstN.BackendName).Answers.Count Then 'Check to see if there is not the same number of Answers in both
                            blnFound = True
                            Exit For
                        Else
                            For Each oAll In oQstN.Answers
                                If oGS.Questions(oQstN.BackendName).Answers(oAll.BackendName) Is Nothing Then 'Check to see if the names/library are the same overall
                                    blnFound = True
                                    Exit For
                                End If
                            Next
                            If blnFound Then Exit For
                        End If
                    Next
                End If

                ' Separate arrays are used so no text saved in the first pass can leak into this
                ' restore.
                If blnFound Then 'If this is a brand new line, or an incorrectly set up line
                    Dim dim_ques_list2() As String
                    Dim dim_ans_list2() As String
                    ReDim dim_ques_list2(0)
                    ReDim dim_ans_list2(0)

                    For Each oQstN In oGS.Questions
                        ReDim Preserve dim_ques_list2(UBound(dim_ques_list2) + 1)
                        ReDim Preserve dim_ans_list2(UBound(dim_ans_list2) + 1)

                        dim_ques_list2(UBound(dim_ques_list2)) = oQstN.BackendName

                        Select Case oQstN.QuestionType
                            Case QuestionTypes.[Double]
                                dim_ans_list2(UBound(dim_ans_list2)) = CStr(oQstN.CurrentFloatValue)
                            Case QuestionTypes.[String]
                                dim_ans_list2(UBound(dim_ans_list2)) = oQstN.CurrentStringValue
                            Case Else
                                If Not oQstN.CurrentAnswer Is Nothing Then
                                    dim_ans_list2(UBound(dim_ans_list2)) = oQstN.CurrentAnswer.BackendName
                                End If
                        End Select
                    Next 'Question in the current glass questions

                    'Validate the Cloned Questions List, s.t. no cross talk modifies them individually
                    oGS.Questions = CType(Questions.Clone, QuestionList) 'This is the Validation of the actual Questions

                    ' Applied again because the glass was just replaced with a fresh clone.
                    If oGS.GlassShape = WindowTypes.generic Then oGS.GlassShape = window.WindowType

                    'At this point, we run the data defining the glass from the Paradigm line back into the new Questions to reapply them
                    For nTemp = 0 To CInt(UBound(dim_ques_list2))
                        If Len(dim_ques_list2(nTemp)) > 0 And Len(dim_ans_list2(nTemp)) > 0 Then
                            If Not oGS.Questions(dim_ques_list2(nTemp)) Is Nothing Then
                                Select Case oGS.Questions(dim_ques_list2(nTemp)).QuestionType
                                    Case QuestionTypes.[Double]
                                        If IsNumeric(dim_ans_list2(nTemp)) Then
                                            oGS.Questions(dim_ques_list2(nTemp)).CurrentFloatValue = CSng(dim_ans_list2(nTemp))
                                        End If
                                    Case QuestionTypes.[String]
                                        oGS.Questions(dim_ques_list2(nTemp)).CurrentStringValue = dim_ans_list2(nTemp)
                                    Case Else
                                        If oGS.Questions(dim_ques_list2(nTemp)).Answers.Count > 0 Then
                                            If Not oGS.Questions(dim_ques_list2(nTemp)).Answers(dim_ans_list2(nTemp)) Is Nothing Then
                                                oGS.Questions(dim_ques_list2(nTemp)).CurrentAnswer = oGS.Questions(dim_ques_list2(nTemp)).Answers(dim_ans_list2(nTemp))
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    Next 'Re-poppulate the answers
                End If
            Next 'Each glass in the current window Level/Sash
        End If

        ' The flag is set even when no rebuild ran or no engine exists, so the next call skips the
        ' rebuild unless some glass has an empty question list.
        m_Validate_Questions_Called = True
    End Sub
    ''' <summary>
    ''' Returns a structure with its name, type and visibility set and Answers left Nothing;
    ''' AddAnswerToQuestionStructure creates the list when the first answer is added.
    ''' </summary>
    Public Function CreateQuestionStructure(ByVal strName As String, ByVal eQuestionType As QuestionTypes, _
                                                ByVal bVisible As Boolean) As QuestionStructure
        'Creates a Question
        Dim tempQts As New QuestionStructure
        tempQts.Name = strName
        tempQts.QuestionType = eQuestionType
        tempQts.Visible = bVisible
        Return tempQts

    End Function 'CreateQuestionStructure
    ''' <summary>
    ''' Adds an answer whose FloatValue is 0, as used for answers whose value is only their name.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, ByVal strName As String, ByVal bVis As Boolean)
        AddAnswerToQuestionStructure(tempQts, strName, bVis, 0)
    End Sub
    ''' <summary>
    ''' ByRef lets the Answers list created here reach the caller's variable even if
    ''' QuestionStructure is a value type.
    ''' </summary>
    Private Sub AddAnswerToQuestionStructure(ByRef tempQts As QuestionStructure, ByVal strName As String, ByVal bVis As Boolean, ByVal sFloatValue As Single)
        'Adds an answer to a Question 
        If tempQts.Answers Is Nothing Then tempQts.Answers = New System.Collections.ArrayList
        ' AnswerStructure has fields set without New, so it is a value type and each Add stores
        ' its own copy; reusing the variable cannot change earlier answers.
        Dim tempAnsStruct As AnswerStructure
        tempAnsStruct.Name = strName
        tempAnsStruct.Visible = bVis
        tempAnsStruct.FloatValue = sFloatValue
        tempQts.Answers.Add(tempAnsStruct)

    End Sub

    ''' <summary>
    ''' Works out the total, rectangle and radius lite counts for one glass and writes them into its
    ''' lite-count questions. When TDL lites are counted, the calculation is handed to
    ''' CalcNumLitesTDL; otherwise it uses the pattern type and the wide and high counts.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oglass As Glass)
        Dim blnNoRaded As Boolean                'Used for radius calls
        Dim CompSettings As CompSettings
        Dim arCompSegs() As CompSegment
        Dim NLites As LiteCounts            'Declare as a structure with 4 values tied to it
        Dim intNumHigh As Integer
        Dim intNumWide As Integer
        Dim oQst As Question 'Used to validate the presence of the HBT Question
        Dim oSeg As CompSegment
        Dim arGlassSegs() As CompSegment

        Dim intArchLites As Integer
        Dim intRectLites As Integer
        Dim intTempRectLites As Integer

        'Version 4 Updates:
        If JoineryI.LiteCounterSettings.CountTDLLites Then
            ' NLites is passed in and read afterwards, so in this path the gothic and scallop
            ' counts can come from CalcNumLitesTDL as well.
            CalcNumLitesTDL(Me, oglass, NLites, JoineryI)
        Else
            'Glass
            'N Lites
            intNumWide = CInt(oglass.Questions("Number Wide").CurrentFloatValue)
            ' The counts come from the float values of the chosen answers, which
            ' Validate_Questions set equal to the answer numbers.
            intNumHigh = CInt(oglass.Questions("Number High").CurrentFloatValue)

            ' When the reference is the diamond touch count, CalcNumtouches receives the wide and
            ' high counts and JoineryI before the diamond formula below uses them.
            Select Case JoineryI.WideHighReference
                Case GP25.WideHighReference.DiamondNumberOfTouches
                    CalcNumtouches(intNumWide, intNumHigh, JoineryI)
            End Select

            ' The rectangle and cross formulas read the question values directly rather than the
            ' local counts above.
            If JoineryI.PatternType = GP25.PatternTypes.Rectangle Or JoineryI.PatternType = GP25.PatternTypes.Cross Then 'Otherwise, standard check applies
                ' Counting from the daylight opening, the counts are the lites themselves: 3 wide
                ' by 2 high gives 3 × 2 = 6 lites.
                If JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                    intTempRectLites = CInt(CSng(oglass.Questions("Number Wide").CurrentFloatValue * oglass.Questions("Number High").CurrentFloatValue))
                Else 'If CL to CL
                    ' Counting centreline to centreline, the counts are bars, so each direction
                    ' has one more lite than bars: 3 by 2 gives 4 × 3 = 12 lites.
                    intTempRectLites = CInt(CSng((oglass.Questions("Number Wide").CurrentFloatValue + 1) * (oglass.Questions("Number High").CurrentFloatValue + 1)))
                End If
                intRectLites = intTempRectLites
            ElseIf JoineryI.PatternType = GP25.PatternTypes.Diamond Then
                ' A division type of None means no bars, so the glass is one lite.
                If oglass.Questions("Grille Division Type").CurrentStringValue = "None" Then
                    intTempRectLites = 1
                Else
                    ' For 3 wide by 2 high this gives 2 × 3 × 2 + 3 + 2 = 17 lites, counting the
                    ' part-diamonds along the edges.
                    intTempRectLites = 2 * intNumWide * intNumHigh + intNumWide + intNumHigh
                    If JoineryI.SkipDiamondCornerBars = True Then
                        ' Without corner bars the edge pieces merge, so 3 by 2 gives 3 × 2 + 1 = 7
                        ' lites.
                        intTempRectLites = intNumWide * intNumHigh + 1
                    End If
                End If
                intRectLites = intTempRectLites
            End If

            ' The horizontal bar type decides whether lites are counted as radius lites: with
            ' Match Head or Match Sill, a radius segment on that edge marks the glass as raded.
            oQst = oglass.Questions("Horizontal Bar Type")
            If Not IsNothing(oQst) Then
                If Not IsNothing(oQst.CurrentAnswer) Then
                    arGlassSegs = GetCompSegments(oglass.GlassSegments, oglass.GlassShape, oglass.GlassFacing)
                    If Not IsNothing(arGlassSegs) Then
                        ' The segment lengths are computed only when glass segments were found;
                        ' otherwise the array stays Nothing and the loop is skipped.
                        arCompSegs = CalcCompLengths(arGlassSegs, CompSettings) 'This produces segment lengths for comparison
                    End If
                    If Not IsNothing(arCompSegs) Then
                        For Each oSeg In arCompSegs
                            ' Only Match Head and Match Sill can set the flag; Rectangle never
                            ' does, so its lites stay rectangular.
                            Select Case oQst.CurrentAnswer.BackendName
                                Case "Match Head"
                                    Select Case oSeg.Orientation
                                        Case CSOrientation.Head
                                            If Not IsNothing(oSeg.RadSeg) Then blnNoRaded = True
                                    End Select
                                Case "Match Sill"
                                    Select Case oSeg.Orientation
                                        Case CSOrientation.Sill
                                            If Not IsNothing(oSeg.RadSeg) Then blnNoRaded = True
                                    End Select
                            End Select
                        Next
                    End If
                End If
            End If

            ' When the matched edge is curved, every rectangle lite counts as a radius lite: 6
            ' rectangle lites become 6 radius lites and 0 rectangle lites.
            If blnNoRaded = True Then
                'Remove the half circle lites in this application, it is the inverse of the standard for appling 1/2 circles
                intArchLites = intRectLites
                intRectLites = 0
            End If

            ' On this path the gothic and scallop counts are never set, so they stay at the
            ' structure's default of zero in the total.
            NLites.RadLites = intArchLites
            NLites.RectLites = intRectLites

        End If 'NEW Total Lites Calc in TDL Utility Class

        ' The total is the sum of the four lite kinds, whichever path filled them.
        NLites.TotalLites = NLites.GothicLites + NLites.RadLites + NLites.RectLites + NLites.ScallopLites
        'Now push the results
        Try
            ' An exception while writing, such as a missing lite question, is caught and ignored,
            ' so the remaining counts for that glass are left unwritten.
            oglass.Questions("Number of Lites").CurrentFloatValue = NLites.TotalLites

            oglass.Questions("Number of Rectangle Lites").CurrentFloatValue = NLites.RectLites
            oglass.Questions("Number of Radius Lites").CurrentFloatValue = NLites.RadLites
            oglass.Questions("Number of Lites").Visible = False
            oglass.Questions("Number of Rectangle Lites").Visible = False
            oglass.Questions("Number of Radius Lites").Visible = False
            ' The counts are normally hidden; in debug mode they are shown but locked, so they can
            ' be inspected without being edited.
            If DebugMode = True Then
                oglass.Questions("Number of Lites").Visible = True
                oglass.Questions("Number of Rectangle Lites").Visible = True
                oglass.Questions("Number of Radius Lites").Visible = True
                oglass.Questions("Number of Lites").Locked = True
                oglass.Questions("Number of Rectangle Lites").Locked = True
                oglass.Questions("Number of Radius Lites").Locked = True
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Constructor"
#End Region

End Class 'GP25
