' Keeps each glass's question set matched to the class-level Questions collection, picks default
' answers, sorts scallop points and counts the lites a grille pattern produces. Validate_Questions
' first makes sure the hidden global and per-column questions exist. It then rebuilds any glass
' whose questions differ from the master set, carrying its old answers over by backend name.
' CalcNumLites reads answers from a glass's questions, together with the joinery info returned by
' GetJoineryTypeForPattern, and writes radius, rectangle, spider and total lite counts back into
' hidden questions on that glass. AddPatternLimitation accumulates messages in the glass's
' "Pattern Limitations" question.
Imports ZALDETIA.CommonLibrary
Imports System.Drawing
Imports ZALDETIA.Interface

Partial Public Class GP15

#Region " *** Question Functions *** "

    ''' <summary>
    ''' Must run before a glass's questions are read, because a glass whose set no longer matches is
    ''' replaced by a fresh clone of Me.Questions here.
    ''' </summary>
    Private Sub Validate_Questions()
        If grilleEngine IsNot Nothing Then
            ' Steps are built only when an engine exists and has none yet, so repeated calls do
            ' not rebuild them.
            If grilleEngine.Steps.Count = 0 Then grilleEngine.SetupSteps()
        End If
        Dim blnSetAnswer As Boolean
        Dim iCount As Integer

        Dim oG As Glass
        Dim oQ As Question
        Dim oA As Answer

        'Global Questions-----------------------------------------------------------'
        If Questions.Item("Standard") Is Nothing Then
            ' Each hidden question below is created only when its name is missing, so calling this
            ' method again adds no duplicates.
            oQ = New Question
            oQ.BackendName = "Standard"
            oQ.DisplayName = oQ.BackendName
            oQ.QuestionType = QuestionTypes.SingleSelectCombo
            oQ.Visible = False

            oA = New Answer
            oA.BackendName = "Yes"
            oA.DisplayName = oA.BackendName
            oA.StringValue = oA.BackendName
            oQ.Answers.Add(oA)

            oA = New Answer
            oA.BackendName = "No"
            oA.DisplayName = oA.BackendName
            oA.StringValue = oA.BackendName
            oQ.Answers.Add(oA)

            Questions.Add(oQ)
        End If

        'Glass Questions-----------------------------------------------------------'
        For iCount = 0 To 1
            ' Pass 0 builds the Vertical questions and pass 1 the Horizontal ones.
            Dim strDirection As String
            If iCount = 0 Then strDirection = "Vertical" Else strDirection = "Horizontal"
            ' Both directions take their count from the answers of "Number Wide", which must
            ' already exist. With 4 answers this yields Vertical Specify 1–4, Vertical Changed 1–4
            ' and the same pair for Horizontal, 16 questions in all.
            For jcount = 1 To Questions.Item("Number Wide").Answers.Count
                If Questions.Item(strDirection & " Specify " & jcount) Is Nothing Then
                    oQ = New Question
                    oQ.BackendName = strDirection & " Specify " & jcount
                    oQ.DisplayName = strDirection & " Specify " & jcount
                    oQ.QuestionType = QuestionTypes.TextBox
                    oQ.Visible = False
                    Questions.Add(oQ)
                End If

                If Questions.Item(strDirection & " Changed " & jcount) Is Nothing Then
                    oQ = New Question
                    oQ.BackendName = strDirection & " Changed " & jcount
                    oQ.DisplayName = strDirection & " Changed " & jcount
                    oQ.QuestionType = QuestionTypes.CheckBox
                    oQ.Visible = False
                    Questions.Add(oQ)
                End If

            Next
        Next

        ' Hidden text boxes for the solid hub size, created on the same only-if-missing rule as
        ' the questions above.
        If Questions.Item("Solid Hub Specify Width") Is Nothing Then
            oQ = New Question
            oQ.BackendName = "Solid Hub Specify Width"
            oQ.DisplayName = "Solid Hub Specify Width"
            oQ.QuestionType = QuestionTypes.TextBox
            oQ.Visible = False
            Questions.Add(oQ)
        End If

        If Questions.Item("Solid Hub Specify Height") Is Nothing Then
            oQ = New Question
            oQ.BackendName = "Solid Hub Specify Height"
            oQ.DisplayName = "Solid Hub Specify Height"
            oQ.QuestionType = QuestionTypes.TextBox
            oQ.Visible = False
            Questions.Add(oQ)
        End If

        ' A glass is rebuilt if its question count differs, a question name is missing, an answer
        ' count differs or an answer name is missing. The first mismatch found ends the checks.
        For Each oG In glass
            blnSetAnswer = False
            If oG.Questions.Count <> Questions.Count Then
                blnSetAnswer = True
            Else
                For Each oQ In Questions
                    If oG.Questions.Item(oQ.BackendName) Is Nothing Then
                        blnSetAnswer = True
                        Exit For
                    Else
                        If oQ.Answers.Count <> oG.Questions.Item(oQ.BackendName).Answers.Count Then
                            blnSetAnswer = True
                            Exit For
                        Else
                            For Each oA In oQ.Answers
                                If oG.Questions.Item(oQ.BackendName).Answers.Item(oA.BackendName) Is Nothing Then
                                    blnSetAnswer = True
                                    Exit For
                                End If
                            Next
                            ' The Exit For inside the answer loop only leaves that loop, so this
                            ' line carries the mismatch out of the question loop as well.
                            If blnSetAnswer = True Then Exit For
                        End If
                    End If
                Next
            End If

            If blnSetAnswer = True Then
                ' Both arrays start with one unused slot at index 0, so real entries begin at
                ' index 1. The restore loop skips slot 0 because its Len is 0.
                Dim sQuestions(0) As String
                Dim sAnswers(0) As String

                For Each oQ In oG.Questions
                    ' Each question grows both arrays by one. ReDim Preserve keeps the entries
                    ' already saved, so names and values stay paired by index.
                    ReDim Preserve sQuestions(UBound(sQuestions) + 1)
                    ReDim Preserve sAnswers(UBound(sAnswers) + 1)
                    sQuestions(UBound(sQuestions)) = oQ.BackendName
                    Select Case oQ.QuestionType
                        Case QuestionTypes.TextBox
                            ' Text boxes save their float as a string, check boxes save their
                            ' string value, and choice questions save the backend name of the
                            ' chosen answer. A choice with no current answer leaves its slot
                            ' empty, and it is not restored.
                            sAnswers(UBound(sAnswers)) = oQ.CurrentFloatValue
                        Case QuestionTypes.CheckBox
                            sAnswers(UBound(sAnswers)) = oQ.CurrentStringValue
                        Case Else
                            If oQ.CurrentAnswer IsNot Nothing Then
                                sAnswers(UBound(sAnswers)) = oQ.CurrentAnswer.BackendName
                            End If
                    End Select
                Next

                'reset Questions object.
                oG.Questions = Me.Questions.Clone()

                'setup glass shape, since we know it.
                If oG.GlassShape = WindowTypes.Unknown Then oG.GlassShape = window.WindowType

                'setup questions and answers - fill in any questions with answers we might know already
                For iCount = 0 To UBound(sQuestions)
                    ' Only pairs with both a name and a value are restored.
                    If Len(sQuestions(iCount)) > 0 And Len(sAnswers(iCount)) > 0 Then
                        ' A saved question that is absent from the new clone is dropped.
                        If oG.Questions.Item(sQuestions(iCount)) IsNot Nothing Then
                            Select Case oG.Questions.Item(sQuestions(iCount)).QuestionType
                                Case QuestionTypes.TextBox
                                    ' Non-numeric text is skipped so that CSng is never called on
                                    ' it.
                                    If IsNumeric(sAnswers(iCount)) Then
                                        oG.Questions.Item(sQuestions(iCount)).CurrentFloatValue = CSng(sAnswers(iCount))
                                    End If
                                Case QuestionTypes.CheckBox
                                    oG.Questions.Item(sQuestions(iCount)).CurrentStringValue = sAnswers(iCount)
                                Case Else
                                    ' A saved choice is restored only if an answer with the same
                                    ' backend name exists in the new set. Otherwise the clone's
                                    ' own current answer is left as it is.
                                    If oG.Questions.Item(sQuestions(iCount)).Answers.Count > 0 Then
                                        If oG.Questions.Item(sQuestions(iCount)).Answers.Item(sAnswers(iCount)) IsNot Nothing Then
                                            oG.Questions.Item(sQuestions(iCount)).CurrentAnswer = oG.Questions.Item(sQuestions(iCount)).Answers.Item(sAnswers(iCount))
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs ValidateCurrentAnswer on every question of the glass. Only single-select questions are
    ''' changed by it.
    ''' </summary>
    Private Sub ValidateCurrentAnswers(ByVal oGlass As Glass)
        For Each oQ As Question In oGlass.Questions
            ValidateCurrentAnswer(oQ)
        Next
    End Sub

    ''' <summary>
    ''' A combo or radio question with no current answer gets the first visible answer in collection
    ''' order. One whose current answer matches a hidden answer by name is moved to the first
    ''' visible answer. If no answer is visible, or the current name is not in the list, the
    ''' question is left unchanged.
    ''' </summary>
    Private Sub ValidateCurrentAnswer(ByVal oQ As Question)
        Select Case oQ.QuestionType
            Case QuestionTypes.SingleSelectCombo, QuestionTypes.SingleSelectRadio
                If oQ.CurrentAnswer Is Nothing Then
                    For Each oA As Answer In oQ.Answers
                        If oA.Visible = True Then
                            oQ.CurrentAnswer = oA
                            Exit For
                        End If
                    Next
                Else
                    For Each oA As Answer In oQ.Answers
                        If oA.BackendName = oQ.CurrentAnswer.BackendName Then
                            If oA.Visible = False Then
                                For Each oA2 As Answer In oQ.Answers
                                    If oA2.Visible = True Then
                                        oQ.CurrentAnswer = oA2
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Stops at the first answer whose name matches, whether or not it was
                            ' replaced.
                            Exit For
                        End If
                    Next
                End If
        End Select
    End Sub

#End Region

#Region " *** Lite Functions *** "

    ''' <summary>
    ''' Sorts elements inLow to inHigh inclusive in ascending Barangle order, using
    ''' partition-exchange quicksort. Swaps move only Barangle, x and y between slots; any other
    ''' members of ScallopPoint stay where they were. The caller must pass bounds that lie inside
    ''' the array.
    ''' </summary>
    Private Sub QuickSortNumbers(ByRef varray() As ScallopPoint, ByVal inLow As Integer, ByVal inHigh As Integer)
        Dim pivot As Single
        Dim tmpSwap As Single
        Dim tmpLow As Integer
        Dim tmpHigh As Integer

        tmpLow = inLow
        tmpHigh = inHigh

        ' The midpoint is a division result rounded to an integer index. With bounds 0 and 3, 1.5
        ' becomes 2; with bounds 0 and 5, 2.5 rounds to even, giving 2.
        pivot = varray((inLow + inHigh) / 2).Barangle

        While (tmpLow <= tmpHigh)
            ' The scans stop at inHigh and inLow, so they cannot run past the range even when
            ' every value is equal to the pivot.
            While ((varray(tmpLow).Barangle < pivot) And (tmpLow < inHigh))
                tmpLow = tmpLow + 1
            End While
            While ((pivot < varray(tmpHigh).Barangle) And (tmpHigh > inLow))
                tmpHigh = tmpHigh - 1
            End While

            ' After a swap both cursors move inward, which guarantees the outer loop ends once
            ' they cross.
            If (tmpLow <= tmpHigh) Then

                tmpSwap = varray(tmpLow).Barangle
                varray(tmpLow).Barangle = varray(tmpHigh).Barangle
                varray(tmpHigh).Barangle = tmpSwap

                tmpSwap = varray(tmpLow).x
                varray(tmpLow).x = varray(tmpHigh).x
                varray(tmpHigh).x = tmpSwap

                tmpSwap = varray(tmpLow).y
                varray(tmpLow).y = varray(tmpHigh).y
                varray(tmpHigh).y = tmpSwap

                tmpLow = tmpLow + 1
                tmpHigh = tmpHigh - 1
            End If
        End While

        ' Recurses on the left and right parts only when each holds more than one element. A
        ' single-element range does nothing.
        If (inLow < tmpHigh) Then QuickSortNumbers(varray, inLow, tmpHigh)
        If (tmpLow < inHigh) Then QuickSortNumbers(varray, tmpLow, inHigh)

    End Sub

    ''' <summary>
    ''' Order matters here. Spoke-by-bar radius lites are computed first, then hub lites are added,
    ''' then the rectangle and spider counts. Hung lites are then subtracted, the DoNotDrawSpokes
    ''' and Rect overrides are applied, and finally spider lites are folded into the radius count.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oGlass As Glass)
        Dim oJInfo As JoineryInfo = GetJoineryTypeForPattern(oGlass)
        Dim numLites As Single = 0
        Dim numRadiusLites As Single = 0
        Dim numRectLites As Single = 0
        Dim numSpiderLites As Single = 0

        ' Once "Number of Lites" exists, questions such as "Number of Spokes", "Hub Type" and the
        ' other result questions are read without checks, so they must exist too.
        If oGlass.Questions.Item("Number of Lites") IsNot Nothing Then
            If oGlass.Questions.Item("Number of Spokes").Visible = True Then
                Dim bothRadii As Boolean
                ' Prairie patterns count spoke-by-bar lites only on LiteOverREct and
                ' DualPrairieQ1100. Ladder patterns count them on LiteOverREct and DoubleArch.
                ' Other patterns count them when "Number of Radius Bars" is visible.
                If oJInfo.PatternTypeInfo = PatternType.Prairie Then
                    Select Case oGlass.GlassShape
                        Case WindowTypes.LiteOverREct, WindowTypes.DualPrairieQ1100
                            bothRadii = True
                    End Select
                ElseIf oJInfo.PatternTypeInfo = PatternType.Ladder Then
                    Select Case oGlass.GlassShape
                        Case WindowTypes.LiteOverREct, WindowTypes.DoubleArch
                            bothRadii = True
                    End Select
                Else
                    If oGlass.Questions.Item("Number of Radius Bars").Visible = True Then
                        bothRadii = True
                    End If
                End If

                If bothRadii = True Then
                    Select Case oGlass.GlassShape
                        Case WindowTypes.DualPrairieQ200, WindowTypes.DualPrairieQ1100
                            ' With 5 spokes and 2 radius bars, the dual prairie shapes give
                            ' 5×2=10, while other shapes give (5+1)×2=12.
                            numRadiusLites = oGlass.Questions.Item("Number of Spokes").CurrentFloatValue * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue
                        Case Else
                            numRadiusLites = (oGlass.Questions.Item("Number of Spokes").CurrentFloatValue + 1) * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue
                    End Select
                End If
            End If

            ' Closed or solid hubs add the spoke count on dual prairie shapes and spokes+1 on
            ' every other shape. Open hubs add 1. Split hubs add 2, or 4 on dual prairie shapes.
            ' Solid split hubs add 2. Any other hub value adds nothing.
            Select Case oGlass.Questions.Item("Hub Type").CurrentStringValue
                Case "Closed Hub", "Solid Hub"
                    Select Case oGlass.GlassShape
                        Case WindowTypes.DualPrairieQ200, WindowTypes.DualPrairieQ1100
                            numRadiusLites += oGlass.Questions.Item("Number of Spokes").CurrentFloatValue
                        Case WindowTypes.DualLadderQ200, WindowTypes.DualLadderQ1100
                            numRadiusLites += oGlass.Questions.Item("Number of Spokes").CurrentFloatValue + 1
                        Case Else
                            numRadiusLites += oGlass.Questions.Item("Number of Spokes").CurrentFloatValue + 1
                    End Select
                Case "Open Hub", "Small Open Hub"
                    numRadiusLites += 1
                Case "Split Hub"
                    numRadiusLites += 2
                    Select Case oGlass.GlassShape
                        Case WindowTypes.DualPrairieQ200, WindowTypes.DualPrairieQ1100
                            numRadiusLites += 2
                    End Select
                Case "Solid Split Hub"
                    numRadiusLites += 2
            End Select

            ' On a non-ladder LiteOverREct, a Ladder Bar springline takes one lite off the
            ' rectangle count before the rectangle lites are added to it.
            If Not IsNothing(oGlass.Questions.Item("Springline Type")) Then
                If oGlass.Questions.Item("Springline Type").CurrentStringValue = "Ladder Bar" Then
                    Select Case oGlass.GlassShape
                        Case WindowTypes.LiteOverREct
                            If Not oJInfo.PatternTypeInfo = PatternType.Ladder Then
                                numRectLites -= 1
                            End If
                    End Select
                End If
            End If

            Select Case oGlass.GlassShape
                Case WindowTypes.DoubleArch, WindowTypes.DoubleArch2, WindowTypes.LiteOverREct, WindowTypes.TallArch, WindowTypes.SquAndInlaidRound, WindowTypes.Egg, WindowTypes.KendalSquare
                    If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        If oJInfo.PatternTypeInfo = PatternType.Ladder Then
                            If oGlass.GlassShape = WindowTypes.LiteOverREct Then
                                ' Ladder LiteOverREct gives 2×High×RadiusBars, plus the bottom row
                                ' when the horizontal bars include "Bottom". For example, High 3,
                                ' bars 2 and Wide 6 by daylight give 12+(6−4)=14.
                                numRectLites = numRectLites + (2 * oGlass.Questions.Item("Number High").CurrentFloatValue)
                                numRectLites = numRectLites * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue
                                If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And oGlass.Questions.Item("Number High").CurrentFloatValue > 1 Then
                                    If oJInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                                        numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue - (2 * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue))
                                    Else
                                        numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue - 1 - (2 * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue))
                                    End If
                                End If
                            Else
                                ' Other ladder shapes give High×RadiusBars plus Wide−RadiusBars
                                ' for a bottom row. Both reference choices below produce the same
                                ' result.
                                numRectLites = numRectLites + oGlass.Questions.Item("Number High").CurrentFloatValue
                                numRectLites = numRectLites * oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue
                                If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And oGlass.Questions.Item("Number High").CurrentFloatValue > 1 Then
                                    If oJInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                                        numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue - oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
                                    Else
                                        numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue - oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
                                    End If
                                End If
                            End If
                        Else
                            ' Non-ladder grids count Wide×High cells by daylight opening,
                            ' otherwise (Wide+1)×High. For example, 3 wide by 2 high gives 6 or 8.
                            If oJInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                                numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue * oGlass.Questions.Item("Number High").CurrentFloatValue)
                            Else
                                numRectLites = numRectLites + ((oGlass.Questions.Item("Number Wide").CurrentFloatValue + 1) * oGlass.Questions.Item("Number High").CurrentFloatValue)
                            End If
                        End If
                    End If
                Case WindowTypes.Rect
                    If oJInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        numRectLites = numRectLites + (oGlass.Questions.Item("Number Wide").CurrentFloatValue * oGlass.Questions.Item("Number High").CurrentFloatValue)
                    Else
                        numRectLites = numRectLites + ((oGlass.Questions.Item("Number Wide").CurrentFloatValue + 1) * oGlass.Questions.Item("Number High").CurrentFloatValue)
                    End If
            End Select


            ' Scallop patterns get one spider lite per spoke on dual prairie shapes, and spokes+1
            ' on other shapes.
            If oJInfo.PatternTypeInfo = PatternType.Scallops Then
                Select Case oGlass.GlassShape
                    Case WindowTypes.DualPrairieQ200, WindowTypes.DualPrairieQ1100
                        numSpiderLites = oGlass.Questions.Item("Number of Spokes").CurrentFloatValue
                    Case Else
                        numSpiderLites = oGlass.Questions.Item("Number of Spokes").CurrentFloatValue + 1
                End Select
            End If

            Dim iNumHungLites As Single

            If Not oGlass.Questions.Item("Spoke Configuration") Is Nothing Then
                If Not oGlass.Questions.Item("Spoke Configuration").CurrentStringValue = "Normal" Then
                    ' Any configuration other than Normal removes half the spokes rounded up, plus
                    ' one. For example, 5 spokes remove 3+1=4 radius lites.
                    iNumHungLites = GeneralMath.Round(oGlass.Questions.Item("Number of Spokes").CurrentFloatValue / 2, 0, GeneralMath.RoundDirection.Up) + 1
                    numRadiusLites -= iNumHungLites
                End If
            End If

            ' These overrides replace every radius count worked out above. Spider lites are still
            ' added afterward.
            If oJInfo.DoNotDrawSpokes = True Then numRadiusLites = 1

            Select Case oGlass.GlassShape
                Case WindowTypes.Rect
                    numRadiusLites = 0
            End Select

            numRadiusLites = numRadiusLites + numSpiderLites

            If Not IsNothing(oGlass.Questions.Item("Number of Radius Lites")) Then
                oGlass.Questions.Item("Number of Radius Lites").CurrentFloatValue = numradiuslites
            End If
            If Not IsNothing(oGlass.Questions.Item("Number of Rectangle Lites")) Then
                oGlass.Questions.Item("Number of Rectangle Lites").CurrentFloatValue = numrectLites
            End If
            If Not IsNothing(oGlass.Questions.Item("Number of Spider Lites")) Then
                oGlass.Questions.Item("Number of Spider Lites").CurrentFloatValue = numSpiderLites
            End If

            ' Spider lites are already inside numRadiusLites, so the total adds only the rectangle
            ' count to it.
            numLites = numRadiusLites + numRectLites
            If Not IsNothing(oGlass.Questions.Item("Number of Lites")) Then
                oGlass.Questions.Item("Number of Lites").CurrentFloatValue = numLites
            End If

            ' The four result questions are hidden unconditionally. In debug mode they are shown
            ' but locked so they cannot be edited.
            oGlass.Questions.Item("Number of Radius Lites").Visible = False
            oGlass.Questions.Item("Number of Rectangle Lites").Visible = False
            oGlass.Questions.Item("Number of Spider Lites").Visible = False
            oGlass.Questions.Item("Number of Lites").Visible = False

            If Me.DebugMode = True Then
                oGlass.Questions.Item("Number of Radius Lites").Visible = Me.DebugMode
                oGlass.Questions.Item("Number of Rectangle Lites").Visible = Me.DebugMode
                oGlass.Questions.Item("Number of Spider Lites").Visible = Me.DebugMode
                oGlass.Questions.Item("Number of Lites").Visible = Me.DebugMode
                oGlass.Questions.Item("Number of Radius Lites").Locked = True
                oGlass.Questions.Item("Number of Rectangle Lites").Locked = True
                oGlass.Questions.Item("Number of Spider Lites").Locked = True
                oGlass.Questions.Item("Number of Lites").Locked = True
            End If
        End If
    End Sub

#End Region

#Region " *** Pattern Limitation Functions *** "

    ''' <summary>
    ''' Each message is appended after a "::" separator. Nothing happens if the glass has no
    ''' "Pattern Limitations" question.
    ''' </summary>
    Private Sub AddPatternLimitation(ByVal oGlass As Glass, ByVal Text As String)
        If Not oGlass.Questions.Item("Pattern Limitations") Is Nothing Then
            oGlass.Questions.Item("Pattern Limitations").CurrentStringValue += "::" & Text
        End If
    End Sub

#End Region

End Class
