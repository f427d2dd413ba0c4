' Limits which answers a glass pane's grille questions offer, so that only section and bar counts
' that fit the daylight opening, the ladder settings and the company limits can be picked.
' SetAnswerVisibility measures the opening per axis with GetDOWidth and GetDOHeight and finds the
' first count whose sections fall below a minimum size. It then hides answers at or above that
' limit and below the ladder minimum, and keeps the Prairie, New England and Empress ladder
' questions in step with Number Wide and Number High. Every change is made to the Questions and
' Answers of the pane passed in and is read through JoineryI. ValidateCurrentAnswers runs only
' after all hiding is done, and the call for the last pane in glass also reconciles Number High on
' glass(0).
Option Explicit On
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports ZALDETIA.Interface
Imports ZALDETIA.Interface.clsInterface
Imports ZALDETIA.Interface.Windows
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.ClassLibrary.PartsList
Imports ZALDETIA.ClassLibrary.Cache
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.GlobalVariables
Imports ZALDETIA.CommonLibrary.ValueConverters
Imports ZALDETIA.CommonLibrary.Math
Imports ZALDETIA.RenderControl
Imports ZALDETIA.RenderControl.clsRenderControl
Imports ZALDETIA.RenderControl.RenderedBar
Imports objVariables = ZALDETIA.ClassLibrary.ZALDETIAVariables
Imports glass = ZALDETIA.ClassLibrary.Glass
Imports grilleLibrary = ZALDETIA.ClassLibrary.GrilleLibrary
Imports ZALDETIA.OpeningLibrary
Imports ZALDETIA.ApplicationLibrary
Imports ZALDETIA.CommonLibrary.Dimensions.AttributeListTypes
Imports ZALDETIA.CommonLibrary.ZALDETIAArrayList2
Imports ZALDETIA.CommonLibrary.ZALDETIAArrayList3
Imports Microsoft.Office
Imports Grilleapp = ZALDETIA.ApplicationLibrary.clsGrilleApp

Partial Public Class GP5
    Inherits clsGrillePattern

#Region "Variable Declarations and Properties"
#Region "Properties"
#Region "JoineryInfo"
    'This handles the joinery table information.


#End Region
#End Region
#End Region
#Region "Public Module Properties"


#End Region

#Region "Rendering Functions"

#Region "GrilleRepresentationDataBase Rendering Functions"

#Region "Directly Called from Window Rendering Functions"
    'This function is only called from the function SetUpJoineryBasedAnswers
    Private Sub SetAnswerVisibility(ByVal oGlass As glass)
        'This sub makes sure the number of deltas step is also set if necessary.
        Dim MinDistance As Single
        Dim AnswerList As AnswerList
        'Added 11/26/07 for Empress and other bar configurations
        Dim i As Integer, iCurrentWide As Integer, iCurrentHigh As Integer
        Dim iMinWidth As Single, iMinHeight As Single
        Dim dTotalRequiredGlassBarSpacing As Single
        Dim CurrentAnswer As Answer
        Dim LadderAnswer As Answer
        Dim oQuestionHigh As Question, WideHighQuestion As Question
        Dim iMaxWide As Integer, iCompMaxWide As Integer, iCompMaxHigh As Integer
        Dim iCompMinWide As Integer, iCompMinHigh As Integer
        Dim sBarsString As String
        Dim sVerticalBarsString As String
        Dim iLadderCount As Integer
        Dim dLeft As Single
        Dim dTop As Single
        Dim dSectionSize As Single
        Dim dVReference As Single
        Dim WideHighType As String
        Dim iX As Integer
        Dim BarQuestion As Question
        'Modified 09/19/08 for case 13112 and 13418
        Dim dGlassBarSpacing As Single
        ' Section counts that the Prairie block derives from the left/right and head/sill ladder
        ' counts when the crossing bars are "None".
        Dim iHandCount As Integer, iVandCount As Integer
        Dim iCounter As Integer
        Dim iDivisionsWide As Integer, iDivisionsHigh As Integer

        'This gets the vertical & horizontal bar numbers directly from the DataBase in inches
        'and store them in the appropriate variables.
        GetDivisionWideHigh(oGlass, iDivisionsWide, iDivisionsHigh, 0)
        ' Pass 0 works across the width (Number Wide, with Vertical Bars as its own bar question)
        ' and pass 1 down the height (Number High, with Horizontal Bars). oQuestionHigh always
        ' holds the other axis's bar question and is read only by the Prairie ladder check.
        For iX = 0 To 1
            If iX = 0 Then
                Select Case JoineryI.LadderType
                End Select
                WideHighQuestion = oGlass.Questions("Number Wide")
                WideHighQuestion = oGlass.Questions("Number Wide")
                oQuestionHigh = oGlass.Questions("Horizontal Bars")
                BarQuestion = oGlass.Questions("Vertical Bars")
                ' The span that all sections across must share comes back in
                ' dTotalRequiredGlassBarSpacing. The section loop below divides it among the bars.
                GetDOWidth(oGlass, window, dLeft, dTotalRequiredGlassBarSpacing, JoineryI)
            Else
                Select Case JoineryI.LadderType
                End Select
                WideHighQuestion = oGlass.Questions("Number High")
                WideHighQuestion = oGlass.Questions("Number High")
                oQuestionHigh = oGlass.Questions("Vertical Bars")
                BarQuestion = oGlass.Questions("Horizontal Bars")
                'Modified 09/19/08 for case 13112 and 13418, modified 12/21/2009 for case 14975
                '************************************************************
                '**  ALL minimum grille spacing values are in MM and the widths
                '   and heights are stored INTERNALLY as INCHES.
                '*************************************************************
                If JoineryI.MinGrilleBarSpacing > 0 Then
                    Dim dGlassBarSpacingQuestion As Question
                    dGlassBarSpacingQuestion = oGlass.Questions("Grille Bar Spacing")
                    If Not IsNothing(dGlassBarSpacingQuestion) Then
                        ' dGlassBarSpacing keeps the value read before it is raised to the
                        ' minimum, so the MinDistance test below sees the entered spacing. It
                        ' stays 0 through the width pass because it is only read here.
                        dGlassBarSpacing = dGlassBarSpacingQuestion.CurrentFloatValue
                        If dGlassBarSpacing < JoineryI.MinGrilleBarSpacing Then
                            dGlassBarSpacingQuestion.CurrentFloatValue = JoineryI.MinGrilleBarSpacing
                        End If
                    End If
                End If
                ' The height is measured after the spacing is raised, so the stored Grille Bar
                ' Spacing that the Prairie branch reads below is never under the joinery minimum.
                GetDOHeight(oGlass, window, dTop, dTotalRequiredGlassBarSpacing, JoineryI)
                ' For top-only Prairie layouts the height span is not the opening itself but the
                ' Grille Bar Spacing answer, cut down by the offsets that apply to the chosen
                ' start and end points.
                If ((JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland)) Or _
                   JoineryI.LadderType = LadderType.TopOnly_Prairie) AndAlso (oGlass.Questions("Grille Bar Spacing").Visible Or _
                   ((Not oGlass.Questions("Grille Bar Spacing").Visible) And JoineryI.AllDOsSame)) Then
                    If JoineryI.Prairie_Craftsman_StartEndPoint = Prairie_Craftsman_StartEndPoints.OutsideUnit_CenterOfBar Then
                        ' The subtracted term is the gap between the bottom of the daylight
                        ' opening and the bottom of the window. Example: spacing 5, window StartY
                        ' 0 and height 40, DOStartY 2 and DOHeight 36 give a gap of 2, so with a
                        ' bar thickness of 0.75 the span is 5 - 2 - 0.375 = 2.625.
                        dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - (window.StartY + window.Height - oGlass.DOStartY - oGlass.DOHeight) - Grilleapp.BarThickness / 2
                    ElseIf JoineryI.Prairie_Craftsman_StartEndPoint = Prairie_Craftsman_StartEndPoints.DaylightOpening_DaylightOpening Then
                        dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue
                    ElseIf JoineryI.Prairie_Craftsman_StartEndPoint = Prairie_Craftsman_StartEndPoints.DaylightOpening_CenterOfBar Then
                        dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - Grilleapp.BarThickness / 2
                    ElseIf JoineryI.Prairie_Craftsman_StartEndPoint = Prairie_Craftsman_StartEndPoints.ActualGlass_CenterOfBar Then
                        ' (oGlass.Height - oGlass.DOHeight) / 2 is the glass margin on one side of
                        ' the opening. Example: glass 38 high with a 36 opening takes off 1 before
                        ' the half bar.
                        dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - (oGlass.Height - oGlass.DOHeight) / 2 - Grilleapp.BarThickness / 2
                    End If
                    Select Case JoineryI.Prairie_Craftsman_StartEndPoint
                        Case Prairie_Craftsman_StartEndPoints.OutsideUnit_CenterOfBar
                            dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - (window.StartY + window.Height - oGlass.DOStartY - oGlass.DOHeight) - Grilleapp.BarThickness / 2
                        Case Prairie_Craftsman_StartEndPoints.DaylightOpening_DaylightOpening
                            dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue
                        Case Prairie_Craftsman_StartEndPoints.DaylightOpening_CenterOfBar
                            dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - Grilleapp.BarThickness / 2
                        Case Prairie_Craftsman_StartEndPoints.ActualGlass_CenterOfBar
                            dTotalRequiredGlassBarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - (oGlass.Height - oGlass.DOHeight) / 2 - Grilleapp.BarThickness / 2
                    End Select
                End If
            End If

            'This determines the start & end of the window in terms of clear space minus the known beginnings of the window.
            MinDistance = Grilleapp.MinDistance
            ' Precedence for the smallest allowed section: Grilleapp.MinDistance by default,
            ' replaced by a positive MinDLODistance, and then by MinGrilleBarSpacing when the
            ' entered spacing was positive but under Grilleapp.MinDistance. The last rule that
            ' applies wins.
            If JoineryI.MinDLODistance > 0 Then
                MinDistance = JoineryI.MinDLODistance
            End If
            If dGlassBarSpacing > 0 And dGlassBarSpacing < Grilleapp.MinDistance And JoineryI.MinGrilleBarSpacing > 0 Then
                MinDistance = JoineryI.MinGrilleBarSpacing
            End If
            AnswerList = WideHighQuestion.Answers
            ' With i sections there are i - 1 bars. Example: span 30 and bar thickness 1 give a
            ' 4-section size of (30 - 3) / 4 = 6.75, so with a minimum of 7 the limit becomes 4.
            ' If no size drops below the minimum, i leaves the loop as AnswerList.Count + 1.
            For i = 1 To AnswerList.Count
                dSectionSize = (dTotalRequiredGlassBarSpacing - Grilleapp.BarThickness * (i - 1)) / i
                ' When the corners are validated, two corner widths come off the span before
                ' dividing. These are the Corner DLO answer when it is positive, or else
                ' Prairie_Craftsman_Size.
                If JoineryI.DivisionType = DivisionType.Prairie AndAlso JoineryI.ValidateCorner AndAlso Not IsNothing(oGlass.Questions("Corner DLO")) Then
                    If oGlass.Questions("Corner DLO").CurrentFloatValue > 0 Then
                        dSectionSize = (dTotalRequiredGlassBarSpacing - oGlass.Questions("Corner DLO").CurrentFloatValue * 2 - (Grilleapp.BarThickness * (i - 1))) / i
                    Else
                        dSectionSize = (dTotalRequiredGlassBarSpacing - JoineryI.Prairie_Craftsman_Size * 2 - (Grilleapp.BarThickness * (i - 1))) / i
                    End If
                End If
                If dSectionSize < MinDistance Then
                    If iX = 0 Then
                        iMinWidth = i
                        Exit For
                    Else
                        iMinHeight = i
                        Exit For
                    End If
                End If
            Next i
            ' A bar count needs one more section than its value, so it stops one step lower.
            Dim iBarStep As Integer = 1
            If (JoineryI.NumberWideReference = WideHighReference.Daylight_Opening And iX = 0) Or _
               (JoineryI.NumberHighReference = WideHighReference.Daylight_Opening And iX = 1) Then iBarStep = 0
            'ADDED 9/27/2011 FOR HEADER/SILL NOT TO GO BELOW STANDARD FOR 45 AND UP GLASS
            If i > 10 Then
                ' When the current answer is above 9, i is set just high enough to keep it shown
                ' under the rule below. Example: current 12 as a bar count gives i = 14, and 12 +
                ' 1 < 14 keeps it shown. Otherwise i walks down to the nearest count that has an
                ' answer keyed by that number.
                If WideHighQuestion.CurrentFloatValue > 9 Then
                    i = WideHighQuestion.CurrentFloatValue + 1 + iBarStep
                Else
                    Do Until WideHighQuestion.Answers(CStr(i)) IsNot Nothing
                        i = i - 1
                    Loop
                End If
            End If


            'If the Ladder in Prairie Center Horizontal (i.e. the center is Top and bottom numbers) is beginning
            '   to over lap the corners, then we should
            'modified 2/15/2011 to make water dam tilds terms for ladder and renamed questions to Watertable or Water Damm
            If JoineryI.LadderType = LadderType.Ladder And JoineryI.DivisionType = DivisionType.Prairie Then
                'This happens when they have a lot of vertical bars or they
                '   start to go to the corner of the glass.
                '   Since there is not enough room or the are at the corner,
                '   then we need to limit them.
                ' To check to see if we are in a situation where we need to limit
                '   the number of grille sections in brick mold check the "Horizontal Bars"
                '   answers.  There are two it uses:
                '   1.  Centered; and
                '   2.  Left & Right.

                If oQuestionHigh.Visible Then    'We need to see if we have enabled the questions.
                    ' A visible "Centered" answer on the other axis's bar question caps the count
                    ' at 4. The cap becomes 3 when this axis's bar answer has no "&" (a single
                    ' side) and 2 when it is "None".
                    If Not IsNothing(oQuestionHigh.Answers("Centered")) Then
                        If oQuestionHigh.Answers("Centered").Visible = True Then
                            i = 4
                            'Removed Missile Grilles and Brickmold for case 15460
                            If InStr(BarQuestion.CurrentAnswer.StringValue, "&") = 0 Then
                                i = i - 1
                                If BarQuestion.CurrentStringValue = "None" Then
                                    i = 2
                                End If
                            End If
                        End If
                    End If
                End If

                'Modified code to check for the Answer object being Visible instead of the mere presence of it. Case 10253
                If BarQuestion.Visible Then
                    ' A visible "Centered" answer on this axis's own bar question sets the limit
                    ' to 3 and overrides the cap above.
                    If Not IsNothing(BarQuestion.Answers("Centered")) Then
                        If BarQuestion.Answers("Centered").Visible = True Then
                            i = 3
                        End If
                    End If
                End If
            End If

            'Inserted 1/6/2011 for case 11386
            If iX = 0 Then
                ' This second write replaces the value stored in the section loop. The Empress
                ' block later reads the final limit, after the ladder caps.
                iMinWidth = i
            Else
                iMinHeight = i
            End If
            'This removes the answers that are not wide enough...
            'The check for a bar is necessary since sometimes the names may look
            '   the same but they really could be different.
            'Modified 7/19/07 for resolution issue for Case 9691, modified 7/8/08 for case 13247
            For iCounter = 0 To AnswerList.Count
                If AnswerList.Item(CStr(iCounter)) IsNot Nothing Then
                    If AnswerList.Item(CStr(iCounter)).FloatValue = 0 Then
                        AnswerList.Item(CStr(iCounter)).Visible = False
                    Else
                        AnswerList.Item(CStr(iCounter)).Visible = False

                        If (JoineryI.NumberWideReference = WideHighReference.Daylight_Opening And iX = 0) Or _
                           (JoineryI.NumberHighReference = WideHighReference.Daylight_Opening And iX = 1) Then
                            If AnswerList.Item(CStr(iCounter)).FloatValue < i Then
                                AnswerList.Item(CStr(iCounter)).Visible = True
                            End If
                        ElseIf AnswerList.Item(CStr(iCounter)).FloatValue + 1 < i Then
                            AnswerList.Item(CStr(iCounter)).Visible = True
                        End If
                        'If the careful selection of the answer set it by the percent tolerance get reset, then change to the maximum
                        '    size per tolerance.   We only want to do this sometimes, however.  We still want to give the option of choosing
                        '   less than the maximum for resolution; though.
                        If Not AnswerList.Item(CStr(iCounter)).Visible Then
                            ' A current selection that just became hidden because it reached the
                            ' limit is moved to the answer keyed i - 1, or i - 2 for bars. Example:
                            ' limit 5 and current 6 select "4".
                            If WideHighQuestion.CurrentFloatValue = AnswerList.Item(CStr(iCounter)).FloatValue Then
                                ' With bars the step is two. Example: limit 5 and current 4 select
                                ' "3", since 4 + 1 >= 5. A hidden current answer below that
                                ' threshold is left selected here and is dealt with by the
                                ' validation further down.
                                If AnswerList.Item(CStr(iCounter)).FloatValue + iBarStep >= i Then
                                    WideHighQuestion.CurrentAnswer = WideHighQuestion.Answers(CStr(i - 1 - iBarStep))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next iX

        ' The second pass sets a minimum count from the ladder, where the first pass set a maximum
        ' from the opening size.
        iLadderCount = oGlass.Questions("Ladder Count").CurrentFloatValue
        For iX = 0 To 1
            If iX = 0 Then
                WideHighQuestion = oGlass.Questions("Number Wide")
                WideHighType = "Vertical"
            Else
                WideHighQuestion = oGlass.Questions("Number High")
                WideHighType = "Horizontal"
            End If
            ' Paired bars (an answer containing "&") use a ladder on both sides. Example: Ladder
            ' Count 2 with "Left & Right" needs at least 5 sections, one side needs 3, and "None"
            ' needs 1.
            If InStr(oGlass.Questions(WideHighType & " Bars").CurrentStringValue, "&") > 0 Then
                iMaxWide = iLadderCount * 2 + 1
            ElseIf oGlass.Questions(WideHighType & " Bars").CurrentStringValue = "None" Then
                iMaxWide = 1
            Else
                iMaxWide = iLadderCount + 1
            End If
            'This is a kludge to correct some boundary problems.
            If JoineryI.LadderType = LadderType.NewEngland And WideHighType = "Horizontal" AndAlso glass.Count = 2 Then
                ' For New England heights with exactly two panes in glass whose openings don't
                ' overlap vertically, the minimum falls back to a single section.
                If glass(0).DOStartY > glass(1).DOStartY + glass(1).DOHeight Or _
                    glass(1).DOStartY > glass(0).DOStartY + glass(0).DOHeight Then
                    iMaxWide = 1
                End If
            End If
            'End kludge
            If (iX = 0 And JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars) Or _
                (iX = 1 And JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars) Then
                ' A bar-count reference is one lower than the section count it stands for.
                iMaxWide = iMaxWide - 1
            End If
            AnswerList = WideHighQuestion.Answers
            ' Answers keyed 0 to iMaxWide - 1 are hidden. A current answer among them moves to the
            ' answer keyed iMaxWide, so the selection lands on the smallest allowed count.
            For i = 0 To iMaxWide - 1
                If AnswerList.Item(CStr(i)) IsNot Nothing Then
                    AnswerList.Item(CStr(i)).Visible = False
                    If WideHighQuestion.CurrentFloatValue = i Then
                        WideHighQuestion.CurrentAnswer = WideHighQuestion.Answers(CStr(iMaxWide))
                    End If
                End If
            Next
        Next
        'Changed 1/20/2011 for case 11228
        'This is used to handle those situations where the visibility should be
        '   automatically toggled.  The "Centered" answers can be hand selected,
        '   no problem, that still works.
        Select Case JoineryI.DivisionType

            ' For Prairie ladders other than TopOnly and NewEngland, a "None" crossing bar fixes
            ' the section count from the ladder counts alone. Exactly one matching answer stays
            ' visible, and it is selected.
            Case DivisionType.Prairie
                Select Case JoineryI.LadderType
                    Case LadderType.TopOnly, LadderType.NewEngland
                    Case Else
                        If oGlass.Questions("Horizontal Bars").CurrentStringValue = "None" Then
                            ' Example: Ladder Count Left 1 and Right 2 give 1 + 2 + 1 = 4, so only
                            ' the Number Wide answer valued 4 stays shown.
                            iHandCount = CInt(oGlass.Questions("Ladder Count Left").CurrentFloatValue + _
                                        oGlass.Questions("Ladder Count Right").CurrentFloatValue) + 1
                            If iHandCount > 0 Then
                                For Each LadderAnswer In oGlass.Questions("Number Wide").Answers
                                    If LadderAnswer.FloatValue <> iHandCount Then
                                        LadderAnswer.Visible = False
                                    Else
                                        LadderAnswer.Visible = True
                                        oGlass.Questions("Number Wide").CurrentAnswer = LadderAnswer
                                    End If
                                Next
                            End If
                        End If
                        If oGlass.Questions("Vertical Bars").CurrentStringValue = "None" Then
                            iVandCount = CInt(oGlass.Questions("Ladder Count Head").CurrentFloatValue + _
                            oGlass.Questions("Ladder Count Sill").CurrentFloatValue) + 1
                            Select Case JoineryI.LadderType
                                Case LadderType.UpperSashPrairie
                                    ' UpperSashPrairie adds one more section down the height than
                                    ' the head and sill ladders account for.
                                    iVandCount = iVandCount + 1
                            End Select
                            If iVandCount > 0 Then
                                For Each LadderAnswer In oGlass.Questions("Number High").Answers
                                    If LadderAnswer.FloatValue <> iVandCount Then
                                        LadderAnswer.Visible = False
                                    Else
                                        LadderAnswer.Visible = True
                                        oGlass.Questions("Number High").CurrentAnswer = LadderAnswer
                                    End If
                                Next
                            End If
                        End If
                End Select
        End Select
        'Modified 12/7/09 for case 15301
        If (JoineryI.LadderType = LadderType.NewEngland) AndAlso oGlass.Questions("Lower Number Wide") IsNot Nothing Then
            ' Lower Number Wide offers the same values as the visible Number Wide answers, matched
            ' by BackendName, except for the smallest and the largest. Example: Number Wide
            ' showing 2 to 5 leaves 3 and 4 below.
            oGlass.Questions("Lower Number Wide").HideAllAnswers()
            For Each CurrentAnswer In oGlass.Questions("Number Wide").Answers
                If CurrentAnswer.Visible Then
                    If oGlass.Questions("Lower Number Wide").Answers(CurrentAnswer.BackendName) IsNot Nothing Then
                        oGlass.Questions("Lower Number Wide").Answers(CurrentAnswer.BackendName).Visible = True
                    End If
                End If
            Next
            Dim bBottom As Boolean = False
            ' bBottom makes sure only the first visible match is hidden. CurrentAnswer is left
            ' holding the last visible Number Wide answer, which is hidden just after.
            For i = 0 To oGlass.Questions("Number Wide").Answers.Count - 1
                If Not bBottom AndAlso oGlass.Questions("Number Wide").Answers(i).Visible AndAlso _
                   oGlass.Questions("Lower Number Wide").Answers(oGlass.Questions("Number Wide").Answers(i).BackendName) IsNot Nothing Then
                    oGlass.Questions("Lower Number Wide").Answers(oGlass.Questions("Number Wide").Answers(i).BackendName).Visible = False
                    bBottom = True
                End If
                If oGlass.Questions("Number Wide").Answers(i).Visible Then
                    CurrentAnswer = oGlass.Questions("Number Wide").Answers(i)
                End If
            Next
            If CurrentAnswer IsNot Nothing AndAlso CurrentAnswer.Visible AndAlso _
               oGlass.Questions("Lower Number Wide").Answers(CurrentAnswer.BackendName) IsNot Nothing Then
                oGlass.Questions("Lower Number Wide").Answers(CurrentAnswer.BackendName).Visible = False
            End If
        End If
        ' -1 means no company limit. GetCompanyMinMaximums replaces only the values that apply to
        ' this pane.
        iCompMaxWide = -1
        iCompMinWide = -1
        iCompMaxHigh = -1
        iCompMinHigh = -1
        GetCompanyMinMaximums(oGlass, iCompMaxWide, iCompMinWide, iCompMaxHigh, iCompMinHigh)
        ' Counts below iCompMaxWide and above iCompMinWide are hidden, and the same holds for the
        ' high pair. Example: 2 and 6 leave answers 2 to 6.
        If iCompMaxWide >= 0 Then
            For Each CurrentAnswer In oGlass.Questions("Number Wide").Answers
                If CurrentAnswer.FloatValue < iCompMaxWide Then
                    CurrentAnswer.Visible = False
                End If
            Next
        End If
        If iCompMinWide >= 0 Then
            For Each CurrentAnswer In oGlass.Questions("Number Wide").Answers
                If CurrentAnswer.FloatValue > iCompMinWide Then
                    CurrentAnswer.Visible = False
                End If
            Next
        End If
        If iCompMaxHigh >= 0 Then
            For Each CurrentAnswer In oGlass.Questions("Number High").Answers
                If CurrentAnswer.FloatValue < iCompMaxHigh Then
                    CurrentAnswer.Visible = False
                End If
            Next
        End If
        If iCompMinHigh >= 0 Then
            For Each CurrentAnswer In oGlass.Questions("Number High").Answers
                If CurrentAnswer.FloatValue > iCompMinHigh Then
                    CurrentAnswer.Visible = False
                End If
            Next
        End If
        'Modified 9/12/2012 for case 16501, Return as ladder should be like Center Horizontal for the inner most ladder bars
        If JoineryI.LadderType = LadderType.Empress Then
            sBarsString = oGlass.Questions("Horizontal Bars").CurrentStringValue
            ' Empress splits the spare sections, the limit less the center section and one more,
            ' between head and sill. Example: iMinHeight 8 gives (8 - 2) / 2 = 3 ladder answers on
            ' each.
            dVReference = (iMinHeight - 2) / 2
            dVReference = GeneralMath.Round(dVReference, 0, GeneralMath.RoundDirection.Nearest)
            ' A result of 0 means paired top and bottom ladders don't fit, so that answer is
            ' hidden and the current choice revalidated. The unrounded (iMinHeight - 1) / 2 is
            ' then used.
            If dVReference = 0 Then
                'Modified 04/20/07 to see if the vertical & bars could go in the center
                If Not IsNothing(oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")) Then
                    'Hide that answer
                    oGlass.Questions("Horizontal Bars").Answers("Top & Bottom").Visible = False
                    'Validate that a current answer is visible and not something that is being hidden
                    ValidateCurrentAnswer(oGlass, oGlass.Questions("Horizontal Bars"))
                    dVReference = (iMinHeight - 1) / 2
                    If dVReference < 1 Then
                    End If
                End If
            End If
            Select Case sBarsString
                Case "Top & Bottom"
                    For iCounter = 0 To 1
                        If iCounter = 0 Then
                            WideHighQuestion = oGlass.Questions("Ladder Count Head")
                        End If
                        If iCounter = 1 Then
                            WideHighQuestion = oGlass.Questions("Ladder Count Sill")
                        End If
                        WideHighQuestion.Answers.HideAllAnswers()
                        ' Answers are shown by index from 1 up to dVReference. The exception
                        ' raised by an index past the end of the list ends the loop early instead
                        ' of failing the call.
                        For i = 1 To dVReference
                            Try
                                WideHighQuestion.Answers(i).Visible = True
                            Catch
                                Exit For
                            End Try

                        Next
                        ' If the current ladder count was hidden, the first visible answer in list
                        ' order becomes current. The loop stops at the end of the list even if
                        ' none is visible.
                        If Not WideHighQuestion.CurrentAnswer.Visible Then
                            For i = 1 To dVReference
                                Try
                                    WideHighQuestion.Answers(i).Visible = True
                                Catch
                                    Exit For
                                End Try

                            Next
                            i = 0
                            Do Until WideHighQuestion.CurrentAnswer.Visible
                                If i >= WideHighQuestion.Answers.Count Then Exit Do
                                If WideHighQuestion.Answers(i).Visible Then
                                    WideHighQuestion.CurrentAnswer = WideHighQuestion.Answers(i)
                                End If
                                i += 1
                            Loop
                        End If

                    Next iCounter
                Case Else
                    ' A single-sided ladder gets all the spare sections, iMinHeight - 2. Answers
                    ' containing "Top" use the head ladder, and any other answer uses the sill.
                    dVReference = iMinHeight - 2
                    If InStr(sBarsString, "Top") > 0 Then
                        WideHighQuestion = oGlass.Questions("Ladder Count Head")
                    Else
                        WideHighQuestion = oGlass.Questions("Ladder Count Sill")
                    End If
                    WideHighQuestion.Answers.HideAllAnswers()
                    For i = 1 To dVReference
                        Try
                            WideHighQuestion.Answers(i).Visible = True
                        Catch
                            Exit For
                        End Try

                    Next
            End Select

            ' The same split is made across the width with iMinWidth, for the left and right
            ' ladders.
            dVReference = (iMinWidth - 2) / 2
            dVReference = GeneralMath.Round(dVReference, 0, GeneralMath.RoundDirection.Nearest)
            If dVReference = 0 Then
                oGlass.Questions("Vertical Bars").Answers("Left & Right").Visible = False
                ValidateCurrentAnswer(oGlass, oGlass.Questions("Vertical Bars"))
                dVReference = (iMinWidth - 1) / 2
            End If
            If dVReference < 1 Then
            End If
            ' The vertical answer is read after its validation above, so the Select sees any
            ' replacement made there.
            sVerticalBarsString = oGlass.Questions("Vertical Bars").CurrentStringValue
            Select Case sVerticalBarsString
                Case "Left & Right"
                    For iCounter = 0 To 1
                        If iCounter = 0 Then
                            WideHighQuestion = oGlass.Questions("Ladder Count Left")
                        End If
                        If iCounter = 1 Then
                            WideHighQuestion = oGlass.Questions("Ladder Count Right")
                        End If
                        WideHighQuestion.Answers.HideAllAnswers()
                        For i = 1 To dVReference
                            Try
                                WideHighQuestion.Answers(i).Visible = True
                            Catch
                                Exit For
                            End Try

                        Next
                    Next iCounter
                Case Else
                    dVReference = iMinWidth - 2
                    If InStr(sVerticalBarsString, "Right") > 0 Then
                        WideHighQuestion = oGlass.Questions("Ladder Count Right")
                    Else
                        WideHighQuestion = oGlass.Questions("Ladder Count Left")
                    End If
                    WideHighQuestion.Answers.HideAllAnswers()
                    For i = 1 To dVReference
                        Try
                            WideHighQuestion.Answers(i).Visible = True
                        Catch
                            Exit For
                        End Try

                    Next
            End Select
            'This adjusts for the whole grille count based on the center ladder plus the left and right
            iCurrentWide = oGlass.Questions("Ladder Count Left").CurrentFloatValue + _
                            oGlass.Questions("Ladder Count Right").CurrentFloatValue + 1
            iCurrentHigh = oGlass.Questions("Ladder Count Sill").CurrentFloatValue + _
                            oGlass.Questions("Ladder Count Head").CurrentFloatValue + 1
            ' The keys are built from the ladder counts plus the center section. Example: left 2
            ' and right 1 select Number Wide "4".
            oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(CStr(iCurrentWide))
            oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(CStr(iCurrentHigh))
        End If
        ' For UpperSashPrairie the Typical Perimeter division is offered only when the joinery
        ' allows a perimeter.
        If JoineryI.LadderType = LadderType.UpperSashPrairie Then
            If JoineryI.PerimeterValid Then
                oGlass.Questions("Grille Division Type").Answers("Typical Perimeter").Visible = True
            Else
                oGlass.Questions("Grille Division Type").Answers("Typical Perimeter").Visible = False
            End If
            If oGlass.Questions("Grille Division Type").CurrentStringValue = "Typical Perimeter" Then
                ' At this point WideHighQuestion still holds the Number High question from the
                ' minimum pass, so its display name picks the bar layout. Matching ignores case
                ' and the first name found wins, checked in the order Lower, Upper, Left, Right,
                ' Center.
                If InStr(WideHighQuestion.DisplayName, "Lower", CompareMethod.Text) > 0 Then
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Bottom Only")
                ElseIf InStr(WideHighQuestion.DisplayName, "Upper", CompareMethod.Text) > 0 Then
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top Only")
                ElseIf InStr(WideHighQuestion.DisplayName, "Left", CompareMethod.Text) > 0 Then
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left Only")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")
                ElseIf InStr(WideHighQuestion.DisplayName, "Right", CompareMethod.Text) > 0 Then
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Right Only")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")
                ElseIf InStr(WideHighQuestion.DisplayName, "Center", CompareMethod.Text) > 0 Then
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("None")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")
                Else
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                    oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")
                End If
            End If
        End If

        ' Every current answer is validated only after all the hiding above, so no selection is
        ' left on an answer hidden by a later step.
        ValidateCurrentAnswers(oGlass)
        If JoineryI.LadderType = LadderType.Frank Then
        End If
        If JoineryI.CraftsmanCheckRail AndAlso JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
            i = 1
            ' With a check rail chosen per bar, each interior bar has its own question. Example:
            ' iDivisionsHigh 3 reopens "Horizontal Applied 1" and "Horizontal Applied 2", and a
            ' name with no question is skipped.
            Do While i < iDivisionsHigh
                If Not IsNothing(oGlass.Questions("Horizontal Applied " & i)) Then
                    WideHighQuestion = oGlass.Questions("Horizontal Applied " & i)
                    If Not IsNothing(WideHighQuestion) Then
                        WideHighQuestion.ShowAllAnswers()
                        ValidateCurrentAnswer(oGlass, WideHighQuestion)
                    End If
                End If
                i = i + 1
            Loop
            i = 1
            Do While i < iDivisionsWide
                If Not IsNothing(oGlass.Questions("Vertical Applied " & i)) Then
                    WideHighQuestion = oGlass.Questions("Vertical Applied " & i)
                    If Not IsNothing(WideHighQuestion) Then
                        WideHighQuestion.ShowAllAnswers()
                        ValidateCurrentAnswer(oGlass, WideHighQuestion)
                    End If
                End If
                i = i + 1
            Loop
        End If
        ' Runs once, on the last pane, after every pane has been processed. A Number High answer
        ' on glass(0) stays shown only if no other pane has hidden its match. The current answer
        ' is then validated on glass(0).
        If JoineryI.AllDOsSame And glass.Count > 1 AndAlso oGlass Is glass(glass.Count - 1) Then
            For i = 1 To glass.Count - 1
                For Each CurrentAnswer In glass.Item(0).Questions("Number High").Answers
                    If CurrentAnswer.Visible Then
                        ' An answer that another pane doesn't have at all leaves glass(0)'s answer
                        ' unchanged. Only an existing but hidden match hides it.
                        If glass.Item(i).Questions("Number High").Answers(CurrentAnswer.BackendName) IsNot Nothing AndAlso _
                           glass.Item(i).Questions("Number High").Answers(CurrentAnswer.BackendName).Visible = False Then
                            CurrentAnswer.Visible = False
                        End If
                    End If
                Next
            Next
            ValidateCurrentAnswer(glass.Item(0), glass.Item(0).Questions("Number High"))
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
