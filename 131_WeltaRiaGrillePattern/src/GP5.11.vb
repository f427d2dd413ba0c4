' Works out where ladder grille bars on one glass must line up with bars already placed elsewhere
' in the same grille run, checks that those positions are far enough apart, and sets up the
' glass's grille questions. GetPreviousVerticalGrilleBars walks the GrilleEngine steps and windows
' to collect vertical positions from earlier glasses, from gaps between glasses and from gaps
' between neighbouring windows, then hands the list to GetCustomPreviousBars.
' ValidatePreviousGrilleBars decides whether such a list can be used, and GetPreviousPoints turns
' selected connection points into the same kind of list. SetStandardNum, the two answer validators
' and ValidateGAIandGlass set question answers and lock state on the glass collection, with
' ValidateGAIandGlass calling SetStandardNum for each included glass whose division question was
' locked and can go back to "Typical".
Imports System.Math
Imports ZALDETIA.DataModels
Imports ZALDETIA.DrawingObjects
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.GrilleUtilities
Imports ZALDETIA.WindowDoorManagement.CoreEntityLayer
Imports ZALDETIA.WindowDoorManagement.ExtendedEntityLayer


Partial Public Class GP5

    Inherits clsGrillePattern

#Region " Private Variables "

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Builds the list of vertical X positions that bars in oGlass should meet. Positions come from
    ''' bars in glasses handled before oGlass in step order, from gaps between glasses of the same
    ''' window and from gaps between grid-adjacent windows. bUpperOnly picks the upper or the lower
    ''' pass for New England ladders. If GrilleEngine is Nothing, the list starts empty and only
    ''' GetCustomPreviousBars can add to it.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass, Optional ByVal bUpperOnly As Boolean = True) As GrilleBarList
        '***************************************************************
        ' 
        ' Purpose -   Gets only the vertical bars that are applicable to the current glass.
        '
        '***************************************************************

        Dim dThis As Single

        Dim oGB As GrilleBar

        Dim oCurrWindow As AWindow

        Dim nIndex As Integer

        Dim bAddMe As Boolean

        Dim oJoinery As AWindow = Nothing

        Dim oGlassLeft, oGlassRight As Glass

        Dim xThisX, xThisWidth As Single

        Dim GBList As New GrilleBarList

        Dim oGlass2 As Glass

        Dim oStep As [Step]

        Dim Include As Boolean

        Dim bFound As Boolean

        Dim GBList2 As New GrilleBarList

        Dim BarThickness As Single

        ' BarThickness is read here and used as the matching tolerance below: two X values closer
        ' than half a bar thickness count as the same bar.
        If GrilleEngine IsNot Nothing Then

            BarThickness = Grilleapp.BarThickness

            ' Steps are scanned in order and the scan stops at the step that holds oGlass, so only
            ' bars placed earlier can contribute.
            For Each oStep In GrilleEngine.Steps

                oCurrWindow = oStep.Window

                If oCurrWindow.Grillepattern IsNot Nothing Then

                    For Each oGlass2 In oCurrWindow.Glass

                        ' Reaching the target glass ends the glass loop, so only glasses that come
                        ' before it in this window are used as sources.
                        If oGlass2 Is oGlass Then
                            Exit For
                        End If

                        xThisX = oCurrWindow.StartX
                        xThisWidth = oCurrWindow.StartX + oCurrWindow.Width

                        For Each oGB In oCurrWindow.Grillepattern.GrilleBars

                            ' Each bar starts accepted and must have its midpoint strictly inside
                            ' this source glass, inset by half a bar thickness on each side, first
                            ' in X and then in Y. For example, a glass spanning X 10 to 40 with
                            ' thickness 1 accepts midpoints between 10.5 and 39.5.
                            bAddMe = True


                            '######################################################################################################

                            dThis = oGB.DrawStartX + (oGB.DrawEndX - oGB.DrawStartX) / 2

                            'if the grille x is between this glass start and end x
                            If Not (dThis > oGlass2.DOStartX + BarThickness / 2 And dThis < (oGlass2.DOStartX + oGlass2.DOWidth - BarThickness / 2)) Then
                                bAddMe = False
                            Else
                                'if the grille y is between this glass start and end y
                                dThis = oGB.DrawStartY + (oGB.DrawEndY - oGB.DrawStartY) / 2
                                If Not (dThis > oGlass2.DOStartY + BarThickness / 2 And dThis < (oGlass2.DOStartY + oGlass2.DOHeight - BarThickness / 2)) Then bAddMe = False
                            End If

                            'Now to give NE the same options as other joineries it is ok to add padding at the head (downstream) end from a vert grille bar that
                            'ends on the same horizontal as the perimeter barlevel of a ladder glass at the head
                            If JoineryI.LadderType = LadderType.NewEngland And GPI = oCurrWindow.Grillepattern.GPI Then
                                ' For a New England joinery with the same GPI, the upper pass
                                ' drops bars that touch only at their start and the lower pass
                                ' drops bars that touch only at their end. If the GPI differs, the
                                ' lower pass drops every bar.
                                If (bUpperOnly And oGB.StartTouch And Not oGB.EndTouch) Or (Not bUpperOnly And Not oGB.StartTouch And oGB.EndTouch) Then
                                    bAddMe = False
                                ElseIf oGB.StartTouch And oGB.EndTouch Then
                                    ' A bar touching at both ends is filtered only when the window
                                    ' has exactly two glasses, one wholly above the other; a
                                    ' larger DOStartY means the higher glass. In every other case
                                    ' the bar is kept.
                                    If oCurrWindow.Glass.Count = 2 AndAlso ((oCurrWindow.glass(0).DOStartY > oCurrWindow.glass(1).DOStartY + oCurrWindow.glass(1).DOHeight) Or _
                                        (oCurrWindow.glass(1).DOStartY > oCurrWindow.glass(0).DOStartY + oCurrWindow.glass(0).DOHeight)) Then

                                        ' Include marks that the source glass is the upper glass.
                                        ' The upper pass keeps only bars from the upper glass, the
                                        ' lower pass keeps only bars from the lower glass, and
                                        ' every other combination is dropped.
                                        Include = False
                                        If oCurrWindow.glass(0).DOStartY > oCurrWindow.glass(1).DOStartY + oCurrWindow.glass(1).DOHeight Then
                                            'glass(0) top, glass(1) lower
                                            If oGlass2 Is oCurrWindow.glass(0) Then Include = True
                                        Else
                                            'glass(1) top, glass(0) lower
                                            If oGlass2 Is oCurrWindow.glass(1) Then Include = True
                                        End If

                                        If Include And bUpperOnly Then

                                        ElseIf Not Include And Not bUpperOnly Then

                                        Else
                                            bAddMe = False
                                        End If

                                    End If
                                End If
                            ElseIf JoineryI.LadderType = LadderType.NewEngland And Not bUpperOnly Then
                                'if the lower is being done and their is only 1 glass do not add bars that are at the tioutch glass lower edge
                                bAddMe = False
                            End If

                            'if this bar spans two or more glasses, make sure it doesn't cross a
                            'cmplete glass.
                            '**************************************************************************************************
                            If bAddMe Then

                                ' Only near-vertical bars are taken, meaning the start and end X
                                ' differ by less than half a bar thickness.
                                If oGB.DrawStartX + BarThickness / 2 > oGB.DrawEndX And oGB.DrawStartX - BarThickness / 2 < oGB.DrawEndX Then
                                    ' The bar must also cross the target glass. Its X must lie
                                    ' strictly between oGlass's left and right edges.
                                    If oGlass.DOStartX < oGB.DrawStartX And _
                                        oGlass.DOStartX + oGlass.DOWidth > oGB.DrawStartX Then
                                        bFound = False
                                        ' Duplicate check: a bar within half a bar thickness of
                                        ' one already collected is treated as the same bar and is
                                        ' not added again.
                                        For Each oGB2 As GrilleBar In GBList2
                                            If oGB2.DrawStartX + BarThickness / 2 > oGB.DrawStartX And oGB2.DrawStartX - BarThickness / 2 < oGB.DrawStartX Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                        If Not bFound Then GBList2.Add(oGB)
                                    End If
                                End If
                            End If

                        Next

                    Next

                End If


                ' If the target glass was reached, no later steps are scanned. Otherwise, once
                ' some bars are collected and the window has more than one glass, extra positions
                ' are added for the gaps between that window's glasses.
                If oGlass2 Is oGlass Then
                    Exit For
                Else


                    'This functionality has been placed here because only custom grillebars can span two glasses
                    'unlike the horizontal that looks like it is based on the division type within the glass.
                    If GBList2.Count > 0 AndAlso oCurrWindow.Glass.Count > 1 Then


                        'Add a bar between each glass on the same level as the ladder glasses divided into many sides
                        For i As Integer = 0 To oCurrWindow.Glass.Count - 1

                            'if it is custom bar to custom bar
                            Include = False

                            ' Each unordered pair of glasses (i, j) is checked once. Include =
                            ' True means no gap bar is made for the pair.
                            For j As Integer = i + 1 To oCurrWindow.Glass.Count - 1

                                Include = False

                                ' The pair is ordered into left and right only if one glass ends
                                ' before the other starts in X. Glasses that overlap in X set
                                ' Include and get no gap bar.
                                If oCurrWindow.Glass(i).DOStartX + oCurrWindow.Glass(i).DOWidth < oCurrWindow.Glass(j).DOStartX Then
                                    oGlassLeft = oCurrWindow.Glass(i)
                                    oGlassRight = oCurrWindow.Glass(j)
                                ElseIf oCurrWindow.Glass(j).DOStartX + oCurrWindow.Glass(j).DOWidth < oCurrWindow.Glass(i).DOStartX Then
                                    oGlassLeft = oCurrWindow.Glass(j)
                                    oGlassRight = oCurrWindow.Glass(i)

                                Else
                                    Include = True
                                End If


                                ' A glass from this pattern's own glass collection that lies
                                ' wholly between the pair blocks the gap bar, so the bar never
                                ' passes across that glass.
                                If Not Include Then
                                    'make sure it doesn't pass a glassvertical
                                    For k As Integer = 0 To glass.Count - 1
                                        If oGlassLeft.DOStartX + oGlassLeft.DOWidth < glass(k).DOStartX And glass(k).DOStartX + glass(k).DOWidth < oGlassRight.DOStartX Then Include = True
                                    Next
                                End If

                                If Not Include Then
                                    ' The gap bar sits midway between the left glass's right edge
                                    ' and the right glass's left edge. For example, a left glass
                                    ' ending at 20 and a right glass starting at 22 give 20 + (22
                                    ' - 20) / 2 = 21.
                                    dThis = oGlassLeft.DOStartX + oGlassLeft.DOWidth + (oGlassRight.DOStartX - (oGlassLeft.DOStartX + oGlassLeft.DOWidth)) / 2

                                    ' A gap midpoint outside the target glass is skipped, and
                                    ' Continue For moves on to the next j.
                                    If Not (dThis > oGlass.DOStartX And dThis < (oGlass.DOStartX + oGlass.DOWidth)) Then Continue For

                                    bFound = False
                                    For Each oGB2 As GrilleBar In GBList2
                                        If oGB2.DrawStartX + BarThickness / 2 > dThis And oGB2.DrawStartX - BarThickness / 2 < dThis Then
                                            bFound = True
                                            Exit For
                                        End If
                                    Next

                                    If Not bFound Then

                                        ' Synthetic bars carry only an X, set as both start and
                                        ' end, and are typed Custom so later code treats them as
                                        ' vertical positions.
                                        oGB = New GrilleBar
                                        oGB.DrawStartX = dThis
                                        oGB.DrawEndX = dThis
                                        oGB.GrilleBarType = GrilleBarTypes.Custom
                                        GBList2.Add(oGB)

                                    End If
                                End If
                            Next

                        Next

                    End If

                End If

            Next

            ' The collected bars from all steps form the start of the result list.
            For Each oGB In GBList2
                GBList.Add(oGB)
            Next

            ' Gaps between windows are added only when at least one bar was already found for this
            ' glass.
            If GBList.Count > 0 Then
                'Add a bar between each grille bar on the same level as the ladder glasses divided into many sides
                nIndex = 1
                '###############################################################################################################
                For Each oCurrWindow In GrilleEngine.Windows

                    ' nIndex always points at the window after oCurrWindow in
                    ' GrilleEngine.Windows. The last window has no successor and is skipped.
                    If nIndex <= GrilleEngine.Windows.Count - 1 Then
                        oJoinery = GrilleEngine.Windows(nIndex)

                        ' Two windows count as neighbours only when the next window's first grid
                        ' position is in the very next column.
                        If oCurrWindow.GridPositions(0).Column + 1 = oJoinery.GridPositions(0).Column Then

                            ' The bar goes midway across the gap between the two windows. For
                            ' example, one window ending at X 50 and the next starting at 54 give
                            ' 50 + (54 - 50) / 2 = 52.
                            dThis = oCurrWindow.StartX + oCurrWindow.Width + (oJoinery.StartX - oCurrWindow.StartX - oCurrWindow.Width) / 2

                            If oGlass.DOStartX < dThis And oGlass.DOStartX + oGlass.DOWidth > dThis Then

                                'if this gb overlaps a gb in the grillebar list then skip
                                'it is adding the bars - that are on the same level and between windows
                                '-the same amount of number of times there are bars for that level between the ladder grilles
                                '################################################################################################
                                bAddMe = False

                                ' Here bAddMe means an existing bar was found near dThis, so a new
                                ' bar is added only when it stays False.
                                For Each oGB In GBList
                                    If oGB.DrawStartX + BarThickness / 2 > dThis And oGB.DrawStartX - BarThickness / 2 < dThis Then
                                        bAddMe = True
                                        Exit For
                                    End If
                                Next

                                If Not bAddMe Then

                                    oGB = New GrilleBar
                                    oGB.DrawStartX = dThis
                                    oGB.DrawEndX = dThis
                                    oGB.GrilleBarType = GrilleBarTypes.Custom
                                    GBList.Add(oGB)

                                End If

                            End If

                        End If

                    End If

                    nIndex += 1
                Next
                '###############################################################################################################
            End If

        End If

        ' The merged list goes through GetCustomPreviousBars, which may replace it with a
        ' customized list.
        GBList = GetCustomPreviousBars(oGlass, GBList, JoineryI)

        Return GBList

    End Function

    ''' <summary>
    ''' Checks whether a list of earlier bar positions can be used for ladders to meet. Every pair
    ''' of positions must be at least Grilleapp.MinDistance apart. For bay or bow windows with
    ''' horizontal bars, each bar must also be that far from both glass edges. An empty list returns
    ''' False, because StandardOK stays at its default False.
    ''' </summary>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByRef oGBs As GrilleBarList) As Boolean
        '***************************************************************
        ' 
        ' Purpose -  Validates whether the previous bars are acceptable for ladders to meet.
        '
        '***************************************************************

        Dim dHeight, dHeightLeft, dWidth, dWidthLeft, dMinDistance, dThisPos, BarThickness As Single

        Dim Counter As Integer

        Dim oNewGB As New GrilleBarList

        Dim oDummyGB, oDummyGB2 As New GrilleBar

        Dim oNewGrilleBar, oOldGrilleBar As GrilleBar

        Dim StandardOK As Boolean

        If oGBs.Count > 0 Then

            'Find out the min distance allowed between ladders
            dMinDistance = Grilleapp.MinDistance

            BarThickness = Grilleapp.BarThickness

            StandardOK = True

            ' The first bar's type sets the axis for the whole list: Horizontal means Y positions
            ' are checked, any other type means X positions.
            If oGBs(0).GrilleBarType = GrilleBarTypes.Horizontal Then

                ' dHeightLeft and dHeight, taken from GetDOHeight, give the bottom offset and
                ' height used by the bay or bow edge test.
                GetDOHeight(oGlass, window, dHeightLeft, dHeight, JoineryI)

                For Each oNewGrilleBar In oGBs

                    'Must be measured from the top
                    dThisPos = oNewGrilleBar.DrawStartY

                    ' For example, with dHeightLeft 0, dHeight 30, thickness 1 and MinDistance 2,
                    ' a bar at Y 2 gives 2 - 0 - 0.5 = 1.5, which is below 2, so the list is
                    ' rejected.
                    If window.WindowType = WindowTypes.Bay_or_Bow Then

                        'for bay and bow walls coming off of them are ok
                        'still nust be touching the top where they meet if not put back it the walls
                        If dThisPos - dHeightLeft - BarThickness / 2 < dMinDistance Or _
                            dHeightLeft + dHeight - dThisPos - BarThickness / 2 < dMinDistance Then StandardOK = False

                    End If

                    ' Pairwise check against every other bar, compared by reference, so a bar is
                    ' never measured against itself. Two distinct bars at the same position fail
                    ' whenever MinDistance is above zero.
                    For Each oOldGrilleBar In oGBs

                        If oOldGrilleBar IsNot oNewGrilleBar Then
                            If System.Math.Abs(dThisPos - oOldGrilleBar.DrawStartY) < dMinDistance Then
                                'See of the space is to small
                                StandardOK = False
                                Exit For
                            End If
                        End If

                    Next

                    ' The first failure ends the scan, since one close pair is enough to reject
                    ' the list.
                    If Not StandardOK Then Exit For
                Next


            Else

                GetDOWidth(oGlass, window, dWidthLeft, dWidth, JoineryI)

                ' Vertical lists get only the pairwise X spacing test. The edges of the glass are
                ' not checked here.
                For Each oNewGrilleBar In oGBs

                    dThisPos = oNewGrilleBar.DrawStartX

                    For Each oOldGrilleBar In oGBs

                        If oOldGrilleBar IsNot oNewGrilleBar Then
                            If System.Math.Abs(dThisPos - oOldGrilleBar.DrawStartX) < dMinDistance Then
                                StandardOK = False
                                Exit For
                            End If
                        End If

                    Next

                    If Not StandardOK Then Exit For
                Next

                If StandardOK Then Counter = oGBs.Count + 1

            End If

        End If

        Return StandardOK

    End Function


    ''' <summary>
    ''' Turns each selected connection point whose X lies strictly inside oGlass into a Custom bar
    ''' with start and end X at that point. Nothing entries are skipped, and only X is set, so the
    ''' result has the same shape as the list from GetPreviousVerticalGrilleBars.
    ''' </summary>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList

        Dim GBList As New GrilleBarList

        Dim oGB As GrilleBar

        For Each oPoint As Point In SelectedConnectionPoints

            If oPoint Is Nothing Then Continue For
            'if the point is between the start and end of the glass then add it
            If oPoint.X > oGlass.DOStartX And oPoint.X < (oGlass.DOStartX + oGlass.DOWidth) Then

                oGB = New GrilleBar
                oGB.DrawStartX = oPoint.X
                oGB.DrawEndX = oPoint.X
                oGB.GrilleBarType = GrilleBarTypes.Custom
                GBList.Add(oGB)

            End If

        Next


        Return GBList

    End Function


    ''' <summary>
    ''' Lets CustomizePreviousBars adjust a non-empty list of earlier bars for this window and
    ''' joinery. Returns the customized list when one comes back, and the original PrevGBList object
    ''' when the input is empty or customization returns Nothing.
    ''' </summary>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, ByVal PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList

        Dim GBList As New GrilleBarList

        Dim tempGBlist, GBListCustom As GrilleBarList

        If PrevGBList.Count > 0 Then
            ' The customization works on a new list holding the same bars, so added or removed
            ' entries do not reach PrevGBList.
            GBList.AddRange(PrevGBList)
            tempGBlist = CustomizePreviousBars(oglass, window, GBList, JoineryI)
            If Not IsNothing(tempGBlist) Then
                GBListCustom = tempGBlist
            End If
        End If

        ' GBListCustom is still Nothing when PrevGBList was empty or CustomizePreviousBars
        ' returned Nothing.
        If IsNothing(GBListCustom) Then
            Return PrevGBList
        Else
            Return GBListCustom
        End If


    End Function

    ''' <summary>
    ''' Sets the grille questions on glass GlassNum from what GetStandardNum reports. A standard
    ''' result hides "Typical" and defaults the bar counts to 2. A custom result sets the bar-side
    ''' answers, the ladder counts per side, the Number Wide and Number High answers, and the
    ''' Prairie spacings.
    ''' </summary>
    Private Sub SetStandardNum(ByVal GlassNum As Integer)
        '****************************************************************************
        '  Purpose - Finds the template that meets the users needs and will set the
        '            question to that val
        '
        '****************************************************************************

        Dim ladder As LadderSegs

        Dim oAnswer As Answer

        Dim oNewQuestion As Question

        Dim SizeHigh, Counter As Integer

        Dim dRot As Single

        Dim oGAXPositions(0 To 1) As Integer

        Dim oGAYPositions(0 To 1) As Integer

        Dim Custom As Boolean

        Dim sRight, [sTop] As String

        'Set the pattern# and get ladder types
        sRight = "Left & Right" 'Do not change this order because they are phrased in the order drawn
        [sTop] = "Top & Bottom"

        ' GetStandardNum runs before the GlassNum check. It fills the position arrays and ladder,
        ' may change the side answer names, and returns whether a custom setup applies.
        Custom = GetStandardNum(GlassNum, oGAXPositions, oGAYPositions, ladder, [sTop], sRight)

        ' A negative GlassNum means there is no glass to update, so nothing is set.
        If GlassNum < 0 Then Exit Sub

        If Not Custom Then

            'Find out the questions
            oNewQuestion = glass(GlassNum).Questions("Grille Division Type")
            ' "Typical" is hidden, and a glass that was on it is moved to "Custom" so its current
            ' answer is never a hidden one.
            oAnswer = oNewQuestion.Answers("Typical")
            'Redmine #383.  USE WS SETTING.
            oAnswer.Visible = False
            If oNewQuestion.CurrentAnswer Is oAnswer Then
                oNewQuestion.CurrentAnswer = oNewQuestion.Answers("Custom")
            End If

            'Do the bars per side if they are not set
            'Find out the questions
            oNewQuestion = glass(GlassNum).Questions("Number Wide")
            ' Bar counts are only defaulted to 2 when unset, so a count the user already chose is
            ' kept.
            If oNewQuestion.CurrentAnswer Is Nothing Then oNewQuestion.CurrentAnswer = oNewQuestion.Answers(CStr(2))

            oNewQuestion = glass(GlassNum).Questions("Number High")

            If oNewQuestion.CurrentAnswer Is Nothing Then oNewQuestion.CurrentAnswer = oNewQuestion.Answers(CStr(2))

            oNewQuestion = Nothing

        Else

            Dim oGlass As Glass = glass(GlassNum)

            If Not IsNothing(oGlass) Then
                oNewQuestion = oGlass.Questions("Grille Division Type")

                'Actually, set the lines
                'If only doing perimeter then the lines do not get displayed
                'If custom then give it vert and horz defaults - just in case
                '*********************************************************************************************************
                If InStr(oNewQuestion.CurrentStringValue, "Perim", CompareMethod.Text) > 0 Then

                    ' DisplayName is tested in the order Lower, Upper, Left, Right, Center,
                    ' case-insensitively, and the first match wins. A name with none of them gets
                    ' bars on all four sides.
                    If Not IsNothing(oNewQuestion) Then
                        'This assumes that all glasses have the same ladder count
                        If InStr(oNewQuestion.DisplayName, "Lower", CompareMethod.Text) > 0 Then

                            'Horz and vertical bars will always be the same as they are on a sash
                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Bottom Only")


                        ElseIf InStr(oNewQuestion.DisplayName, "Upper", CompareMethod.Text) > 0 Then
                            'top and sides

                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top Only")


                        ElseIf InStr(oNewQuestion.DisplayName, "Left", CompareMethod.Text) > 0 Then

                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left Only")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")


                        ElseIf InStr(oNewQuestion.DisplayName, "Right", CompareMethod.Text) > 0 Then

                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Right Only")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

                        ElseIf InStr(oNewQuestion.DisplayName, "Center", CompareMethod.Text) > 0 Then

                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("None")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

                        Else

                            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")

                            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")

                        End If

                    End If
                    '*********************************************************************************************************
                Else

                    ' The side answers from GetStandardNum are used when the question has them.
                    ' Otherwise the code falls back to bars on both sides.
                    If IsNothing(glass(GlassNum).Questions("Horizontal Bars").Answers([sTop])) Then
                        glass(GlassNum).Questions("Horizontal Bars").CurrentAnswer = glass(GlassNum).Questions("Horizontal Bars").Answers("Top & Bottom")
                    Else
                        glass(GlassNum).Questions("Horizontal Bars").CurrentAnswer = glass(GlassNum).Questions("Horizontal Bars").Answers([sTop])
                    End If

                    If IsNothing(glass(GlassNum).Questions("Vertical Bars").Answers(sRight)) Then
                        glass(GlassNum).Questions("Vertical Bars").CurrentAnswer = glass(GlassNum).Questions("Vertical Bars").Answers("Left & Right")
                    Else
                        glass(GlassNum).Questions("Vertical Bars").CurrentAnswer = glass(GlassNum).Questions("Vertical Bars").Answers(sRight)
                    End If


                End If

            End If

            'Set the ladder count question
            For Each oAnswer In glass(GlassNum).Questions("Ladder Count").Answers
                ' The ladder count answer is matched by numeric value. If no answer matches, the
                ' current answer is left unchanged.
                If oAnswer.FloatValue = ladder.LadderCount Then
                    glass(GlassNum).Questions("Ladder Count").CurrentAnswer = oAnswer
                    Exit For
                End If
            Next

            'this is based off the grille struct
            For Counter = 0 To 3
                ' Counter 0 to 3 maps to head, sill, right and left in turn. Each ladder count is
                ' matched by FloatValue the same way as the total.
                If Counter = 0 Then
                    oNewQuestion = glass(GlassNum).Questions("Ladder Count Head")
                    SizeHigh = ladder.Head
                End If

                If Counter = 1 Then
                    oNewQuestion = glass(GlassNum).Questions("Ladder Count Sill")
                    SizeHigh = ladder.Sill
                End If

                If Counter = 2 Then
                    oNewQuestion = glass(GlassNum).Questions("Ladder Count Right")
                    SizeHigh = ladder.RightSide
                End If

                If Counter = 3 Then
                    oNewQuestion = glass(GlassNum).Questions("Ladder Count Left")
                    SizeHigh = ladder.LeftSide
                End If

                For Each oAnswer In oNewQuestion.Answers
                    If oAnswer.FloatValue = SizeHigh Then
                        oNewQuestion.CurrentAnswer = oAnswer
                        Exit For
                    End If
                Next
            Next

            'Find out the questions
            oNewQuestion = glass(GlassNum).Questions("Number Wide")

            ' Only the first entry of each position array is used. The matching "Number Wide"
            ' answer is made visible, since it may have been hidden.
            oAnswer = oNewQuestion.Answers(CStr(oGAXPositions(0)))

            oAnswer.Visible = True

            oNewQuestion.CurrentAnswer = oAnswer

            'Find out the questions
            oNewQuestion = glass(GlassNum).Questions("Number High")

            dRot = 0

            oNewQuestion.CurrentAnswer = oNewQuestion.Answers(CStr(oGAYPositions(0)))

            ' Bar spacing takes the Prairie or Craftsman size for top-only or New England ladders
            ' with Prairie division, and for the top-only Prairie ladder type.
            If ((JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland) And JoineryI.DivisionType = DivisionType.Prairie) Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then _
                glass(GlassNum).Questions("Grille Bar Spacing").CurrentFloatValue = JoineryI.Prairie_Craftsman_Size

            ' The checkrail spacing is set only for the Prairie division type combined with the
            ' upper-sash Prairie ladder type.
            Select Case JoineryI.DivisionType
                Case DivisionType.Prairie

                    Select Case JoineryI.LadderType
                        Case LadderType.UpperSashPrairie
                            glass(GlassNum).Questions("Checkrail Spacing").CurrentFloatValue = JoineryI.StandardCheckrailSpace
                    End Select
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Makes sure every visible pick-list or combo-box question on the glass has a visible current
    ''' answer. Other question types and hidden questions are left alone.
    ''' </summary>
    Private Sub ValidateCurrentAnswers(ByVal oGlass As Glass)

        Dim oAnswer, oAnswer2 As Answer

        Dim oNewQuestion As Question

        For Each oNewQuestion In oGlass.Questions

            If oNewQuestion.Visible = True Then

                'If question is visible
                Select Case oNewQuestion.QuestionType
                    Case QuestionTypes.PickList, QuestionTypes.ComboBox

                        ' An unanswered question takes its first visible answer. If no answer is
                        ' visible, it stays unanswered.
                        If oNewQuestion.CurrentAnswer Is Nothing Then

                            'Get the answer
                            For Each oAnswer In oNewQuestion.Answers

                                If oAnswer.Visible Then
                                    oNewQuestion.CurrentAnswer = oAnswer
                                    Exit For
                                End If

                            Next

                        Else

                            ' The current answer is looked up by BackendName, not by reference. If
                            ' it is hidden, the first visible answer replaces it. If no answer has
                            ' that name, nothing changes.
                            For Each oAnswer In oNewQuestion.Answers

                                If oAnswer.BackendName = oNewQuestion.CurrentAnswer.BackendName Then
                                    If oAnswer.Visible Then
                                        'great that current answer works
                                        Exit For
                                    Else
                                        'The current answer does not work so find the first one that does
                                        For Each oAnswer2 In oNewQuestion.Answers

                                            If oAnswer2.Visible Then
                                                oNewQuestion.CurrentAnswer = oAnswer2
                                                Exit For
                                            End If

                                        Next

                                        Exit For
                                    End If

                                End If

                            Next

                        End If

                End Select


            End If

        Next


    End Sub

    ''' <summary>
    ''' Does the same check as ValidateCurrentAnswers, but for the single question oQ only.
    ''' </summary>
    Private Sub ValidateCurrentAnswer(ByVal oGlass As Glass, ByVal oQ As Question)

        Dim oAnswer, oAnswer2 As Answer

        Dim oNewQuestion As Question = oQ

        If oNewQuestion.Visible = True Then

            'If question is visible
            Select Case oNewQuestion.QuestionType
                Case QuestionTypes.PickList, QuestionTypes.ComboBox

                    If oNewQuestion.CurrentAnswer Is Nothing Then

                        'Get the answer
                        For Each oAnswer In oNewQuestion.Answers

                            If oAnswer.Visible Then
                                oNewQuestion.CurrentAnswer = oAnswer
                                Exit For
                            End If

                        Next

                    Else

                        For Each oAnswer In oNewQuestion.Answers

                            If oAnswer.BackendName = oNewQuestion.CurrentAnswer.BackendName Then
                                If oAnswer.Visible Then
                                    'great that current answer works
                                    Exit For
                                Else
                                    'The current answer does not work so find the first one that does
                                    For Each oAnswer2 In oNewQuestion.Answers

                                        If oAnswer2.Visible Then
                                            oNewQuestion.CurrentAnswer = oAnswer2
                                            Exit For
                                        End If

                                    Next

                                    ' Leaving the sub here stops the outer answer scan once the
                                    ' current answer has been replaced.
                                    Exit Sub
                                End If

                            End If

                        Next

                    End If

            End Select


        End If


    End Sub

    ''' <summary>
    ''' Decides which glasses can carry this grille, starting with every glass included and letting
    ''' the overload clear entries. Included glasses are unlocked, and a glass whose division
    ''' question was locked is moved back to "Typical" when it is visible, or to "Custom" otherwise.
    ''' Excluded glasses are set to "None" and locked.
    ''' </summary>
    Private Sub ValidateGAIandGlass()

        Dim oNewQuestion As Question

        Dim i As Integer

        ' There is one flag per glass, indexed like the glass collection. With no glasses the
        ' array is empty and both loops do nothing.
        Dim Include(glass.Count - 1) As Boolean

        For i = 0 To UBound(Include)
            Include(i) = True
        Next

        ' The array is passed by reference to the overload, so any flag it clears is seen by the
        ' loop below.
        ValidateGAIandGlass(Include)

        For i = 0 To glass.Count - 1

            oNewQuestion = glass(i).Questions("Grille Division Type")

            If Include(i) Then
                ' A locked question here means the glass was disabled earlier. Re-enabling it
                ' restores a division type, and SetStandardNum then fills in the standard answers
                ' for "Typical".
                If oNewQuestion.Locked Then
                    If oNewQuestion.Answers("Typical").Visible Then
                        oNewQuestion.CurrentAnswer = oNewQuestion.Answers("Typical")
                        SetStandardNum(i)
                    Else
                        oNewQuestion.CurrentAnswer = oNewQuestion.Answers("Custom")
                    End If
                End If
                oNewQuestion.Locked = False
            Else
                'Disable the glass
                oNewQuestion.CurrentAnswer = oNewQuestion.Answers("None")
                ' Locking both marks the glass as disabled and tells a later run that the glass
                ' needs its division type restored.
                oNewQuestion.Locked = True
            End If

        Next

    End Sub

#End Region

End Class
