' Builds and maintains a grille pattern in which each pane gets pairs of parallel vertical and
' horizontal bars near its edges or centre, and the pattern keeps the pane questions that describe
' those bars in step. Initialize sets up the panes and their default answers. QuestionChangeLogic
' spreads a changed value to the other panes and windows. ApplyLayout turns the current answers
' into GrilleBars, writes bar positions back into "Specify" questions and sets the lite count and
' "Standard" answers. All three refresh JoineryI from GetJoineryType before using it, and they
' call ReorderGlass at set points.
Partial Public Class GP3
    Inherits clsGrillePattern
    ''' <summary>
    ''' Joinery settings for this pattern, read again from GetJoineryType in each public method.
    ''' They decide pane reordering, surround and internal spacer drawing, and where bar divisions
    ''' start and end.
    ''' </summary>
    Public JoineryI As JoineryInfo

    ''' <summary>
    ''' Prepares a fresh pattern: makes sure panes exist, fills in missing shapes, picks the first
    ''' division type answer for each pane, hides the window-level questions and then lays the bars
    ''' out.
    ''' </summary>
    Public Overrides Sub Initialize()

        ' With no panes, DrawMe is asked to draw the window, and the count is checked again
        ' afterwards; if there are still no panes, nothing else is done.
        If glass.Count <= 0 Then
            window.DrawMe()
        End If

        If glass.Count = 0 Then
            Exit Sub
        End If

        If glass.Count > 0 Then
            ' JoineryI has to be current before the reorder test below reads it.
            JoineryI = GetJoineryType()
        End If

        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If

        Validate_Questions()

        Dim newglass As Glass
        Dim q As Question

        ' A pane with no shape takes the window's type, and if that is also NotSet it falls back
        ' to RectangleDoubleLite, so GetVerticalBarLoc always gets a shape it handles.
        For Each newglass In glass
            If newglass.GlassShape = WindowTypes.NotSet Then
                newglass.GlassShape = window.WindowType
                If newglass.GlassShape = WindowTypes.NotSet Then
                    newglass.GlassShape = WindowTypes.RectangleDoubleLite
                End If
            End If
        Next

        ' Each pane starts on the first answer of its "Grille Division Type" question, so
        ' ApplyLayout has a value to test for "Custom" and to match the display name against.
        For Each newglass In glass
            q = newglass.Questions.Item("Grille Division Type")
            q.CurrentAnswer = q.Answers.Item(0)
        Next

        ' Only the window-level questions are hidden here; the per-pane questions keep their
        ' visibility.
        For Each q In Questions
            q.Visible = False
        Next

        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If
        ' Each ReorderGlass call swaps a two-pane list, and ApplyLayout reorders again at its
        ' start and end, so the final pane order depends on how many of these calls run.
        ApplyLayout()

    End Sub


    ''' <summary>
    ''' Reacts to one changed question by copying its value to matching questions on other panes or
    ''' windows, and for "Bar to Bar Daylight Opening" it rejects a value no larger than the bar
    ''' thickness.
    ''' </summary>
    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        Dim istartglass As Integer
        Dim qglass As Glass
        Dim thisglass As Glass
        Dim q As Question

        Dim changedquestionisfirstshared As Boolean

        If glass.Count = 0 Then
            Exit Sub
        End If

        Validate_Questions()

        If glass.Count > 0 Then
            JoineryI = GetJoineryType()
        End If

        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If

        istartglass = 0


        ' The loop finds the pane that owns the changed question, comparing by reference. The flag
        ' stays True only when that pane is the first one, and after an early exit thisglass is
        ' left pointing at the owning pane.
        changedquestionisfirstshared = True
        For Each thisglass In glass
            If changedquestion Is thisglass.Questions.Item(changedquestion.BackendName) Then
                Exit For
            Else
                changedquestionisfirstshared = False
            End If
            istartglass = istartglass + 1
        Next

        ' Both sides go through UCase, so this match ignores case, while the two Select blocks
        ' further down compare backend names exactly.
        Select Case UCase(changedquestion.BackendName)
            Case UCase("Grille Division Type")
                If InStr(changedquestion.CurrentStringValue, "Typical", CompareMethod.Text) <= 0 Then
                    If UCase(changedquestion.CurrentStringValue) = UCase("None") Then
                    End If
                End If

            Case UCase("Vertical Bar Daylight Opening")
                ' A new vertical bar daylight opening is also written to the horizontal one on the
                ' same pane, so both offsets stay equal.
                thisglass.Questions.Item("Horizontal Bar Daylight Opening").CurrentFloatValue = changedquestion.CurrentFloatValue

        End Select


        'Set the value of shared questions in previous glass shapes to the values of this glass
        If changedquestionisfirstshared Then

            ' Runs only when the change came from the first pane; that pane's division type is
            ' then pushed to every later pane.
            Select Case changedquestion.BackendName
                Case "Grille Division Type"

                    For Each thisglass In glass
                        ' The flag is still True on the first pass, which skips the first pane
                        ' itself, and is cleared at the end of each pass so every later pane is
                        ' updated.
                        If changedquestionisfirstshared = False Then
                            q = thisglass.Questions.Item(changedquestion.BackendName)
                            ' Pick and custom questions get the answer with the same backend name,
                            ' and a "None" choice is not copied to them; float questions and all
                            ' other types copy the raw value instead.
                            If q.QuestionType = QuestionTypes.CustomAnswer Or q.QuestionType = QuestionTypes.PickAnswer Then
                                If changedquestion.CurrentStringValue <> "None" Then
                                    q.CurrentAnswer = q.Answers.Item(changedquestion.CurrentAnswer.BackendName)
                                End If
                            ElseIf q.QuestionType = QuestionTypes.FloatValue Then
                                q.CurrentFloatValue = changedquestion.CurrentFloatValue
                            Else
                                q.CurrentStringValue = changedquestion.CurrentStringValue
                            End If
                        End If
                        changedquestionisfirstshared = False
                    Next

                Case Else

            End Select

        End If


        Select Case changedquestion.BackendName

            ' The three spacing values are copied to every pane whose start point differs from
            ' thisglass, so panes at the same position are left as they are.
            Case "Horizontal Bar Daylight Opening", "Vertical Bar Daylight Opening", "Grille Bar Spacing"
                For Each qglass In glass
                    If ((qglass.StartX = thisglass.StartX) And (qglass.StartY = thisglass.StartY)) = False Then
                        q = qglass.Questions.Item(changedquestion.BackendName)
                        q.CurrentFloatValue = changedquestion.CurrentFloatValue
                        If q.Visible = True Then
                        End If
                    End If
                Next

                ' When the question is visible, the spacing values of thisglass are also copied to
                ' every pane of this window and of each window that follows it in
                ' grilleEngine.Windows. The flag turns on at this window and stays on, and panes
                ' lacking a question are skipped by the Nothing checks.
                If changedquestion.Visible = True Then
                    Dim RW As Window
                    Dim allshareq As Boolean
                    allshareq = False
                    For Each RW In grilleEngine.Windows
                        If RW Is window Then
                            allshareq = True
                        End If

                        If allshareq = True Then
                            For Each qglass In RW.glass
                                If qglass.Questions.Item("Horizontal Bar Daylight Opening") Is Nothing = False Then
                                    qglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = thisglass.Questions.Item("Horizontal Bar Daylight Opening").CurrentFloatValue
                                End If
                                If qglass.Questions.Item("Vertical Bar Daylight Opening") Is Nothing = False Then
                                    qglass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue = thisglass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue
                                End If
                                If qglass.Questions.Item("Grille Bar Spacing") Is Nothing = False Then
                                    qglass.Questions("Grille Bar Spacing").CurrentFloatValue = thisglass.Questions("Grille Bar Spacing").CurrentFloatValue
                                End If
                            Next
                        End If
                    Next
                End If

            Case "Bar to Bar Daylight Opening"
                'Make sure this value is good
                Dim oldvalue As Single
                Dim RW As Window
                ' The value is read back from the pane that owns the question, which holds the new
                ' value the user entered.
                oldvalue = thisglass.Questions.Item("Bar to Bar Daylight Opening").CurrentFloatValue


                ' With a bar thickness of 0.75, an entry of 1.0 is copied to every pane of every
                ' window whose pattern has the same GPI, while 0.5 or 0.75 is rejected.
                If oldvalue > Grilleapp.BarThickness Then
                    'Set all other values for bar daylight opening to equal the new values 
                    For Each RW In grilleEngine.Windows
                        If RW.Grillepattern Is Nothing = False Then
                            If RW.Grillepattern.GPI = GPI Then
                                For Each qglass In RW.glass
                                    qglass.Questions.Item("Bar to Bar Daylight Opening").CurrentFloatValue = oldvalue
                                Next
                            End If
                        End If
                    Next
                Else
                    ' A rejected value is put back to the one held by origquestion.
                    changedquestion.CurrentFloatValue = origquestion.CurrentFloatValue
                End If
        End Select

        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds GrilleBars from the current pane answers. For each pane it places the bars,
    ''' optionally adds surround bars, and writes bar positions back to the "Specify" questions; it
    ''' then sets the lite count and the "Standard" answer for each pane.
    ''' </summary>
    Public Overrides Sub ApplyLayout()
        Dim GrilleBarI As GrilleBar
        Dim XLoc As Single
        Dim YLoc As Single
        Dim LSO As Glass
        Dim tempglass2 As Glass = Nothing
        Dim tempglass As Glass = Nothing
        Dim TempAry As GrilleBarList = New GrilleBarList

        Dim vertbarstr As String
        Dim horzbarstr As String
        Dim specbar As Boolean

        ' Layout needs both panes and an engine; without either, the current bars are left as they
        ' are.
        If glass.Count = 0 Or grilleEngine Is Nothing Then
            Exit Sub
        End If


        ' Panes without questions have never been initialised. Initialize sets them up and ends by
        ' calling ApplyLayout itself, so this call stops here.
        If glass.Item(0).Questions.Count = 0 Then
            Initialize()
            Exit Sub
        Else
            Validate_Questions()
        End If

        ' Bars are always rebuilt from scratch, so no bar from an earlier layout survives.
        GrilleBars.Clear()

        If glass.Count > 0 Then
            JoineryI = GetJoineryType()
        End If

        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If

        ' Any pane whose division type contains "Custom" (a case-sensitive match) stops
        ' SetStandardPrairieNum from running for the whole window.
        specbar = False
        For Each LSO In glass
            If InStr(LSO.Questions.Item("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                specbar = True
            End If
        Next

        ' The loop only makes sure at least one pane exists, and calls SetStandardPrairieNum once
        ' at most.
        For Each LSO In glass
            If specbar = False Then
                SetStandardPrairieNum()
                Exit For
            End If
        Next

        ' Only the glass check is called here; bars are produced only when Grilleapp is set, since
        ' the bar thickness is read from it.
        ValidateGAIandGlass()
        If Grilleapp Is Nothing = False Then

            Dim vertnl, hornl, qcount As Integer
            Dim locang As Double
            ' Counters restart for each pane, and each pane collects its own bars in bars1Heading
            ' before they are added to GrilleBars.
            For Each LSO In glass
                hornl = 0
                vertnl = 0
                Dim bars1Heading As GrilleBarList = New GrilleBarList
                SetVisibility()

                'Get the inside surround
                With (LSO)
                    Dim gbtemp As GrilleBarList = New GrilleBarList
                    ' When the joinery has a surround, the surround bars are drawn with the sill,
                    ' side and head offsets and widths, and their outline is returned through
                    ' surroundsegments.
                    If JoineryI.SurroundSettings.HasSurround Then
                        Dim surroundsegments As SegmentList = New SegmentList
                        'Add Grille Bar surround 
                        gbtemp = DrawSurround(LSO, JoineryI.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.SurroundSettings.SurroundSillWidth, JoineryI.SurroundSettings.SurroundSideWidth, JoineryI.SurroundSettings.SurroundHeadWidth, surroundsegments)
                        If surroundsegments.Count > 0 Then
                            tempglass = New Glass
                            ' tempglass copies the pane's size, position, shape and facing, but
                            ' takes its daylight opening from the surround outline;
                            ' GetLineGrilleBar receives it together with the pane.
                            GetOAValues(surroundsegments, tempglass.DOStartX, tempglass.DOStartY, tempglass.DOWidth, tempglass.DOHeight)
                            tempglass.GlassFacing = LSO.GlassFacing
                            tempglass.GlassSegments = LSO.GlassSegments
                            tempglass.GlassShape = LSO.GlassShape
                            tempglass.Height = LSO.Height
                            tempglass.StartX = LSO.StartX
                            tempglass.StartY = LSO.StartY
                            tempglass.Width = LSO.Width
                            tempglass.DOSegments = surroundsegments
                        End If
                    End If

                    'Add Grille Bar Surround for the Grille Bars between the pieces
                    Dim gbtemp2 As GrilleBarList = New GrilleBarList

                    ' A second outline is built only when internal bars have a thickness and are
                    ' drawn to the inside spacer. Its offset is measured from the daylight opening
                    ' segments or from the glass segments, depending on InternalSpacerOffsetPoint.
                    If JoineryI.InternalBarThickness > 0 And JoineryI.InternalDrawn2InsideSpacer Then
                        Dim surroundsegments2 As SegmentList = New SegmentList
                        Select Case JoineryI.InternalSpacerOffsetPoint
                            Case InternalStartPointEnum.Based_From_DaylightOpening
                                gbtemp2 = DrawSurround(LSO.DOSegments, LSO.GlassShape, JoineryI.InternalInsideSpacerOffset, JoineryI.InternalInsideSpacerOffset, JoineryI.InternalInsideSpacerOffset, 0, 0, 0, surroundsegments2)
                            Case Else
                                gbtemp2 = DrawSurround(LSO.GlassSegments, LSO.GlassShape, JoineryI.InternalInsideSpacerOffset, JoineryI.InternalInsideSpacerOffset, JoineryI.InternalInsideSpacerOffset, 0, 0, 0, surroundsegments2)
                        End Select

                        If surroundsegments2.Count > 0 Then
                            tempglass2 = New Glass
                            GetOAValues(surroundsegments2, tempglass2.DOStartX, tempglass2.DOStartY, tempglass2.DOWidth, tempglass2.DOHeight)
                            tempglass2.GlassFacing = LSO.GlassFacing
                            tempglass2.GlassSegments = LSO.GlassSegments
                            tempglass2.GlassShape = LSO.GlassShape
                            tempglass2.Height = LSO.Height
                            tempglass2.StartX = LSO.StartX
                            tempglass2.StartY = LSO.StartY
                            tempglass2.Width = LSO.Width
                            tempglass2.DOSegments = surroundsegments2
                        End If
                    End If

                    ' The answers to "Vertical Bars" and "Horizontal Bars" select which bar pairs
                    ' GetBarLocs builds.
                    vertbarstr = LSO.Questions.Item("Vertical Bars").CurrentStringValue
                    horzbarstr = LSO.Questions.Item("Horizontal Bars").CurrentStringValue
                    TempAry = GetBarLocs(vertbarstr, horzbarstr, LSO)

                    If TempAry Is Nothing = False Then
                        For Each GrilleBarI In TempAry
                            Dim x1 As Single
                            Dim y1 As Single
                            ' GetLineGrilleBar works from the midpoint of the bar, its angle and
                            ' the bar thickness. For example, a bar from (10,0) to (10,40) gives
                            ' the midpoint (10,20).
                            x1 = GrilleBarI.DrawStartX + (GrilleBarI.DrawEndX - GrilleBarI.DrawStartX) / 2
                            y1 = GrilleBarI.DrawStartY + (GrilleBarI.DrawEndY - GrilleBarI.DrawStartY) / 2

                            ' 2π/360 radians is one degree, so a bar counts as horizontal within
                            ' one degree of 0 and as vertical within one degree of π/2. Bars at
                            ' other angles are drawn but do not fill any Specify question.
                            locang = GetAngle(GrilleBarI.DrawStartX, GrilleBarI.DrawStartY, GrilleBarI.DrawEndX, GrilleBarI.DrawEndY)
                            bars1Heading.Add(GetLineGrilleBar(x1, y1, CSng(locang), Grilleapp.BarThickness, LSO, tempglass, tempglass2, JoineryI))

                            'Check if horizontal or vertical bar, and then check if there is a question to define it
                            If locang + 2 * Math.PI / 360 > 0 And locang - 2 * Math.PI / 360 < 0 Then
                                ' hornl and vertnl restart for each pane, so "Horizontal
                                ' Specify n" and "Vertical Specify n" numbering starts at 1
                                ' in every pane. The stored positions are measured from
                                ' the window's StartY and StartX, not the pane's.
                                hornl = hornl + 1
                                If LSO.Questions.Item("Horizontal Specify " & hornl) Is Nothing = False Then
                                    LSO.Questions.Item("Horizontal Specify " & hornl).CurrentFloatValue = bars1Heading.Item(bars1Heading.Count - 1).DrawStartY - window.StartY
                                End If
                            ElseIf locang + 2 * Math.PI / 360 > Math.PI / 2 And locang - 2 * Math.PI / 360 < Math.PI / 2 Then
                                vertnl = vertnl + 1
                                If LSO.Questions.Item("Vertical Specify " & vertnl) Is Nothing = False Then
                                    LSO.Questions.Item("Vertical Specify " & vertnl).CurrentFloatValue = bars1Heading.Item(bars1Heading.Count - 1).DrawStartX - window.StartX
                                End If
                            End If

                        Next
                    End If

                    ' The pane's bars are added before any surround bars, so they come first in
                    ' GrilleBars.
                    GrilleBars.AddRange(bars1Heading)

                    ' The surround bars are added once per pane, as soon as any bar midpoint falls
                    ' inside the pane's daylight opening rectangle, edges included; if no midpoint
                    ' does, the surround is left out.
                    If JoineryI.SurroundSettings.HasSurround Then
                        For Each thisGrilleBar As GrilleBar In bars1Heading
                            XLoc = thisGrilleBar.DrawStartX + (thisGrilleBar.DrawEndX - thisGrilleBar.DrawStartX) / 2
                            YLoc = thisGrilleBar.DrawStartY + (thisGrilleBar.DrawEndY - thisGrilleBar.DrawStartY) / 2

                            If (XLoc >= LSO.DOStartX And XLoc <= LSO.DOStartX + LSO.DOWidth) AndAlso (YLoc >= LSO.DOStartY And YLoc <= LSO.DOStartY + LSO.DOHeight) Then
                                'we want to add to the sur poly
                                GrilleBars.AddRange(gbtemp)

                                Exit For
                            End If
                        Next
                    End If
                End With

            Next

            'Set the number of lites
            For Each LSO In glass
                ' Each bar position adds a pair of bars, which cuts two more lites. For example,
                ' "Left & Right" with "Top Only" gives 5 × 3 = 15 lites, and "None" with "None"
                ' gives 1.
                Select Case LSO.Questions.Item("Vertical Bars").CurrentStringValue
                    Case "Left & Right" : vertnl = 5
                    Case "None" : vertnl = 1
                    Case Else 'Left Only, Right Only, Center Only
                        vertnl = 3
                End Select

                Select Case LSO.Questions.Item("Horizontal Bars").CurrentStringValue
                    Case "Top & Bottom" : hornl = 5
                    Case "None" : hornl = 1
                    Case Else 'Top or Bottom Only
                        hornl = 3
                End Select
                qcount = vertnl * hornl
                LSO.Questions.Item("Number of Lites").CurrentFloatValue = vertnl * hornl
                LSO.Questions.Item("Number of Rectangle Lites").CurrentFloatValue = vertnl * hornl
                Dim standard As Boolean = False
                LSO.Questions.Item("Standard").CurrentAnswer = LSO.Questions.Item("Standard").Answers.Item("No")
                ' A 3 × 3 layout, with one pair of bars each way, is always standard. Any other
                ' layout is standard only if it matches the division type's display name.
                If vertnl = 3 And hornl = 3 Then
                    LSO.Questions.Item("Standard").CurrentAnswer = LSO.Questions.Item("Standard").Answers.Item("Yes")
                Else
                    'Find the 'Division Type' question
                    Dim dtquestion As Question
                    dtquestion = LSO.Questions.Item("Grille Division Type")
                    standard = False

                    ' The display name is tested for "Lower", "Upper", "Left", "Right" and
                    ' "Center" in that order, ignoring case, and the first word found decides. A
                    ' name with none of them needs "Left & Right" with "Top & Bottom".
                    If InStr(dtquestion.DisplayName, "Lower", CompareMethod.Text) > 0 Then
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "Left & Right" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Bottom Only" Then
                            standard = True
                        End If
                    ElseIf InStr(dtquestion.DisplayName, "Upper", CompareMethod.Text) > 0 Then
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "Left & Right" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Top Only" Then
                            standard = True
                        End If
                    ElseIf InStr(dtquestion.DisplayName, "Left", CompareMethod.Text) > 0 Then
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "Left Only" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Top & Bottom" Then
                            standard = True
                        End If
                    ElseIf InStr(dtquestion.DisplayName, "Right", CompareMethod.Text) > 0 Then
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "Right Only" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Top & Bottom" Then
                            standard = True
                        End If
                    ElseIf InStr(dtquestion.DisplayName, "Center", CompareMethod.Text) > 0 Then
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "None" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Top & Bottom" Then
                            standard = True
                        End If
                    Else
                        If LSO.Questions.Item("Vertical Bars").CurrentStringValue = "Left & Right" And _
                            LSO.Questions.Item("Horizontal Bars").CurrentStringValue = "Top & Bottom" Then
                            standard = True
                        End If
                    End If

                    If standard Then
                        LSO.Questions.Item("Standard").CurrentAnswer = LSO.Questions.Item("Standard").Answers.Item("Yes")
                    Else
                        LSO.Questions.Item("Standard").CurrentAnswer = LSO.Questions.Item("Standard").Answers.Item("No")
                    End If
                End If
            Next
        End If

        ' A final reorder, so the pane order after layout follows the same swap rule as the other
        ' public methods.
        If JoineryI.ReorderGlass = True Then
            ReorderGlass()
        End If

    End Sub

    'Note: this is a reordering of glasss for GP3 only
    Sub ReorderGlass()
        Dim reorderedglass As New GlassList
        Dim iglastprocessed As Integer
        ' The count is taken from window.glass, while the swap reads the pattern's own glass list.
        ' Both are then set to the same new list, which makes them one shared list again.
        iglastprocessed = window.glass.Count


        ' Only a window with exactly two panes is swapped, and each call swaps it again, so two
        ' calls in a row restore the first order. Any other count leaves the order unchanged.
        If iglastprocessed = 2 Then

            reorderedglass.Add(glass.Item(1))
            reorderedglass.Add(glass.Item(0))
            glass = reorderedglass
            window.glass = reorderedglass
        End If

    End Sub


    ''' <summary>
    ''' Gathers a pane's vertical bars and then its horizontal ones. When freshly computed bars
    ''' exist and the stored bars from an earlier layout pass ValidatePreviousGrilleBars, the stored
    ''' bars are used in their place, so bars kept from an earlier layout are not reset.
    ''' </summary>
    Private Function GetBarLocs(ByVal VertStr As String, ByVal HorStr As String, ByVal oGlass As Glass) As GrilleBarList
        Dim GrilleBars As New GrilleBarList, tmpGrilleBars As GrilleBarList
        Dim bardur As Single
        Dim vertb As GrilleBarList
        Dim horzb As GrilleBarList


        If VertStr <> "None" Then
            vertb = GetVerticalBarLoc(VertStr, oGlass)
            If vertb.Count > 0 Then
                ' Stored bars are looked up only when the new layout would have at least one
                ' vertical bar.
                tmpGrilleBars = GetPreviousVerticalGrilleBars(oGlass)
                If ValidatePreviousGrilleBars(oGlass, tmpGrilleBars) Then
                    vertb = tmpGrilleBars
                End If
            End If

            If vertb.Count > 0 Then
                GrilleBars.AddRange(vertb)
            End If
        End If

        If HorStr <> "None" Then
            horzb = GetHorizontalBarLoc(HorStr, oGlass)
            If horzb.Count > 0 Then

                bardur = oGlass.Questions.Item("Horizontal Bar Daylight Opening").CurrentFloatValue / 2

                tmpGrilleBars = GetPreviousHorizontalGrilleBars(oGlass)
                If ValidatePreviousGrilleBars(oGlass, tmpGrilleBars) Then
                    horzb = tmpGrilleBars
                End If
            End If
            If horzb.Count > 0 Then
                GrilleBars.AddRange(horzb)
            End If
        End If

        ' A "None" side adds nothing, so "None" on both sides gives an empty list.
        GetBarLocs = GrilleBars

    End Function

    ''' <summary>
    ''' Places the vertical bar pairs for a pane. The offsets come from the pane's "Vertical Bar
    ''' Daylight Opening" and "Bar to Bar Daylight Opening" answers and from the bar thickness.
    ''' </summary>
    Private Function GetVerticalBarLoc(ByVal BarOrientation As String, ByVal oGlass As Glass) As GrilleBarList
        Dim i As Integer
        Dim GrilleBar As GrilleBar
        Dim tx As String

        Dim VertBarList As New GrilleBarList
        Dim damt As Single
        Dim startx, starty, w, a, h As Single

        ' Positions are measured from either the daylight opening or the whole glass, depending on
        ' where the joinery says divisions start.
        Select Case JoineryI.DivisionStartPoint
            Case DivisionStartPointEnum.Based_From_DaylightOpening
                startx = oGlass.DOStartX
                starty = oGlass.DOStartY
                w = oGlass.DOWidth
                h = oGlass.DOHeight
            Case Else
                startx = oGlass.StartX
                starty = oGlass.StartY
                w = oGlass.Width
                h = oGlass.Height
        End Select

        Dim vbardo As Single
        vbardo = oGlass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue

        damt = oGlass.Questions.Item("Bar to Bar Daylight Opening").CurrentFloatValue

        ' Only the listed shapes produce bars; for any other shape an empty list is returned.
        Select Case oGlass.GlassShape
            Case WindowTypes.NotSet, WindowTypes.RectangleDoubleLite, WindowTypes.RectangleSingleLite, WindowTypes.TrapezoidSingleLite, WindowTypes.TrapezoidDoubleLite, WindowTypes.RadiusShapeSingleLite, WindowTypes.RadiusShapeDoubleLite, WindowTypes.TriangleShape
                ' Each of "Left", "Right" and "Center" found in the answer, ignoring case, adds a
                ' pair of bars, so "Left & Right" gives four bars and "Right Only" gives two.
                For i = 0 To 2
                    If i = 0 Then
                        tx = "Left"
                    ElseIf i = 1 Then
                        tx = "Right"
                    Else
                        tx = "Center"
                    End If

                    If InStr(BarOrientation, tx, CompareMethod.Text) > 0 Then

                        Dim innerside As Integer
                        ' The first bar sits vbardo in from the edge, and the second sits a
                        ' further bar thickness plus the bar-to-bar gap in. For example, with
                        ' vbardo 2, thickness 0.5 and gap 1, left bars land at offsets 2 and 3.5,
                        ' plus 0.25 each when divisions end at the daylight opening.
                        For innerside = 0 To 1

                            GrilleBar = New GrilleBar
                            If innerside = 0 Then
                                a = vbardo
                            Else
                                a = vbardo + Grilleapp.BarThickness + damt
                            End If

                            If i = 0 Then
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    GrilleBar.DrawStartX = startx + JoineryI.LightSpeedWidthOffset + a + Grilleapp.BarThickness / 2
                                Else
                                    GrilleBar.DrawStartX = startx + JoineryI.LightSpeedWidthOffset + a
                                End If
                            ElseIf i = 1 Then
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    GrilleBar.DrawStartX = startx + w - JoineryI.LightSpeedWidthOffset - a - Grilleapp.BarThickness / 2
                                Else
                                    GrilleBar.DrawStartX = startx + w - JoineryI.LightSpeedWidthOffset - a
                                End If
                            Else
                                ' A centre pair is placed half the gap either side of the middle.
                                ' For example, w = 30 with gap 1 gives 14.5 and 15.5 from startx,
                                ' each moved out a further half thickness for daylight opening
                                ' ends. The vbardo offset is not used here.
                                If innerside = 0 Then
                                    If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                        GrilleBar.DrawStartX = startx + w / 2 - damt / 2 - Grilleapp.BarThickness / 2
                                    Else
                                        GrilleBar.DrawStartX = startx + w / 2 - damt / 2
                                    End If
                                Else
                                    If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                        GrilleBar.DrawStartX = startx + w / 2 + damt / 2 + Grilleapp.BarThickness / 2
                                    Else
                                        GrilleBar.DrawStartX = startx + w / 2 + damt / 2
                                    End If
                                End If
                            End If

                            ' Bars always start at the daylight opening top, whichever start point
                            ' was used for X.
                            GrilleBar.DrawStartY = oGlass.DOStartY

                            GrilleBar.DrawEndX = GrilleBar.DrawStartX
                            ' The end Y is set here only for RectangleDoubleLite panes, where it
                            ' is the bottom of the daylight opening.
                            If oGlass.GlassShape = WindowTypes.RectangleDoubleLite Then
                                GrilleBar.DrawEndY = oGlass.DOStartY + oGlass.DOHeight
                            End If

                            GrilleBar.GrilleBarType = GrilleBarTypes.NotSet

                            VertBarList.Add(GrilleBar)
                        Next
                    End If
                Next

        End Select


        ' Bars are returned in Left, Right, Center order, with the inner pair member after the
        ' outer one.
        GetVerticalBarLoc = VertBarList

    End Function

End Class
