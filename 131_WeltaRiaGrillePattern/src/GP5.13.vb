' Helpers for the GP5 grille pattern. They derive ladder segment counts from a pane's question
' answers, name each daylight-opening pane by its place among the unit's panes, and relabel or
' show/hide that pane's grille questions. They also build one JoineryInfo per call with filled-in
' coping offsets and internal-layer settings. The three GetLineGrilleBar overloads use that
' JoineryInfo to build a bar from the main glass. They then overwrite its visible, internal and
' airspace segment lists with bars cut by the surround, spacer and exterior glass. SetLadderCount
' reads the class-level JoineryI, so that value must be set before it runs.
Imports System.math
Imports VB = Microsoft.VisualBasic
Imports System.Object
Imports System.IO
Imports WeltaRia.CommonLibrary
Imports ZALDETIA.Utility.WindowClassLibrary

Partial Public Class GP5
    Inherits clsGrillePattern

    ''' <summary>
    ''' Fills LadderCount from the pane's "Ladder Count ..." questions, then lets the ladder and
    ''' division type override them. In some cases the result is written back into those questions.
    ''' LadderCount is ByRef so the caller receives the instance created here.
    ''' </summary>
    Private Sub SetLadderCount(ByVal oglass As Glass, ByRef LadderCount As GP5.LadderSegs)

        ' A Nothing argument is replaced with a fresh LadderSegs, so callers may pass an
        ' unassigned variable.
        If IsNothing(LadderCount) Then
            LadderCount = New GP5.LadderSegs
        End If

        'Jan 23, 2014 - Corrected segments
        LadderCount.LadderCount = oglass.Questions("Ladder Count").CurrentFloatValue
        LadderCount.Head = oglass.Questions("Ladder Count Head").CurrentFloatValue
        LadderCount.Sill = oglass.Questions("Ladder Count Sill").CurrentFloatValue
        LadderCount.LeftSide = oglass.Questions("Ladder Count Left").CurrentFloatValue
        LadderCount.RightSide = oglass.Questions("Ladder Count Right").CurrentFloatValue

        Dim q As Question
        ' JoineryI is class-level state, not a parameter, so the caller must set it for the
        ' current pane first.
        Select Case JoineryI.LadderType
            Case GrillePattern.GP5.LadderType.TopOnly, LadderType.NewEngland, LadderType.TopOnly_Prairie
                ' Only Prairie division, New England or TopOnly_Prairie take the count from Number
                ' High. A plain TopOnly ladder with another division type keeps the question
                ' values read above.
                If JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.NewEngland Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                    Select Case JoineryI.NumberHighReference
                        Case WideHighReference.Daylight_Opening
                            ' With a daylight-opening reference the count is one less than the
                            ' panes high: Number High 3 gives 2 ladders and Head 2.
                            LadderCount.LadderCount = oglass.Questions("Number High").CurrentFloatValue - 1
                        Case Else
                            LadderCount.LadderCount = oglass.Questions("Number High").CurrentFloatValue
                    End Select
                    LadderCount.Head = LadderCount.LadderCount
                    Try
                        ' Each count is used as an index into that question's answer list, so
                        ' count 2 selects the third answer. An index that does not exist throws,
                        ' the exception is discarded, and any later writes in this block are
                        ' skipped.
                        oglass.Questions("Ladder Count Head").CurrentAnswer = oglass.Questions("Ladder Count Head").Answers(LadderCount.Head)
                        oglass.Questions("Ladder Count Sill").CurrentAnswer = oglass.Questions("Ladder Count Sill").Answers(LadderCount.Sill)
                        oglass.Questions("Ladder Count Left").CurrentAnswer = oglass.Questions("Ladder Count Left").Answers(LadderCount.LeftSide)
                        oglass.Questions("Ladder Count Right").CurrentAnswer = oglass.Questions("Ladder Count Right").Answers(LadderCount.RightSide)
                    Catch ex As Exception
                    End Try
                End If
            Case LadderType.Empress
                LadderCount.Head = oglass.Questions("Ladder Count Head").CurrentFloatValue
                LadderCount.Sill = oglass.Questions("Ladder Count Sill").CurrentFloatValue
                LadderCount.LeftSide = oglass.Questions("Ladder Count Left").CurrentFloatValue
                LadderCount.RightSide = oglass.Questions("Ladder Count Right").CurrentFloatValue
        End Select

        ' VB And binds tighter than Or, so the test reads: (Prairie with TopOnly or NewEngland) or
        ' UpperSashPrairie or TopOnly_Prairie. Those combinations keep the counts set above.
        If JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland) Or JoineryI.LadderType = LadderType.UpperSashPrairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
            'do nothing
        ElseIf JoineryI.DivisionType = DivisionType.Prairie And JoineryI.LadderType <> LadderType.Empress Then
            ' Other Prairie layouts start from zero on every side; the bar position answers then
            ' switch sides on one at a time.
            LadderCount.Head = 0
            LadderCount.LeftSide = 0
            LadderCount.RightSide = 0
            LadderCount.Sill = 0
            q = oglass.Questions("Horizontal Bars")
            If Not IsNothing(q) Then
                ' The answer is matched by substring. "Top and Bottom" sets both Head and Sill to
                ' 1, while "Centered" sets only Sill.
                If InStr(q.CurrentStringValue, "Bottom") > 0 Then
                    LadderCount.Sill = 1
                ElseIf q.CurrentStringValue = "Centered" Then
                    LadderCount.Sill = 1
                End If
                If InStr(q.CurrentStringValue, "Top") > 0 Then
                    LadderCount.Head = 1
                End If
            End If
            q = oglass.Questions("Vertical Bars")
            If Not IsNothing(q) Then
                ' As with the horizontal bars, "Centered" counts as the left side only, and "Left
                ' and Right" sets both sides.
                If InStr(q.CurrentStringValue, "Left") > 0 Then
                    LadderCount.LeftSide = 1
                ElseIf q.CurrentStringValue = "Centered" Then
                    LadderCount.LeftSide = 1
                End If
                If InStr(q.CurrentStringValue, "Right") > 0 Then
                    LadderCount.RightSide = 1
                End If
            End If
            Try
                oglass.Questions("Ladder Count Head").CurrentAnswer = oglass.Questions("Ladder Count Head").Answers(LadderCount.Head)
                oglass.Questions("Ladder Count Sill").CurrentAnswer = oglass.Questions("Ladder Count Sill").Answers(LadderCount.Sill)
                oglass.Questions("Ladder Count Left").CurrentAnswer = oglass.Questions("Ladder Count Left").Answers(LadderCount.LeftSide)
                oglass.Questions("Ladder Count Right").CurrentAnswer = oglass.Questions("Ladder Count Right").Answers(LadderCount.RightSide)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends one line to a fixed text file, opening and closing the writer on every call. Any I/O
    ''' failure is ignored, so callers never see an error.
    ''' </summary>
    Private Sub WriteText(ByVal text As String)
        Try
            Dim w As New StreamWriter("c:\test\DLOSize.txt", True)
            w.WriteLine(text)
            w.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a position name for oglass within the unit's panes, based on the pane count and the
    ''' daylight-opening coordinates of the first panes. It returns Nothing when there is one pane
    ''' or when no rule matches oglass.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow, ByRef Joinery As JoineryInfo) As String
        'Aug 2014 - New naming when there are two grilles.
        'Examples: Lower and Upper (two grilles), Left, Center and Right (three grilles) and Left, Left Center, Right Center and Right (four grilles)
        'The standard sorting routines used elsewhere order the glass.

        If Joinery.ReorderGlass Then
            ' FullGlassList is ByVal, so the reordered list replaces only the local reference; the
            ' caller's variable still points at its own list.
            FullGlassList = ReorderGlass(FullGlassList, True)
        End If

        ' nCount becomes the 1-based position of oglass in the list. If the pane is not in the
        ' list it ends at Count + 1.
        Dim nCount As Integer = 1
        For Each o As Glass In FullGlassList
            If GlassCompare(oglass, o) Then Exit For
            nCount += 1
        Next

        ' Panes are matched by reference through GlassCompare, so oglass must be the same object
        ' that sits in FullGlassList.
        Select Case FullGlassList.Count
            Case 1
                ' A single pane gets no prefix; SetGlassQuestionDescriptions treats Nothing as an
                ' empty description.
                Return Nothing
            Case 2
                ' The panes count as stacked when pane 0's vertical midpoint lies below pane 1's
                ' start. With start 0 and height 30 the midpoint is 15; if pane 1 starts at 32,
                ' pane 0 is "Lower" and pane 1 "Upper". If neither stacking nor side-by-side
                ' holds, the function falls through and returns Nothing.
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        Return "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Upper"
                    End If
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                    If GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) Then
                        Return "Upper"
                    End If
                ElseIf FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        Return "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Right"
                    End If
                ElseIf FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) Then
                        Return "Right"
                    End If
                End If
            Case 3

                ' Only the first two panes are tested. If they are neither stacked nor side by
                ' side, the names fall back to Lower, Center, Upper. In either case the names
                ' follow list order, not each pane's own position, except that panes listed right
                ' to left have Left and Right swapped.
                Dim bLeftRightSame As Boolean = False
                Dim bRightToLeft As Boolean = False

                'Is is first checking up - Top Down?
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                    'Is is first checking up - Bottom Up?
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                Else
                    ' Stacked first panes leave both flags False, so they take the Lower, Center,
                    ' Upper names as well.
                    If FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                        bLeftRightSame = True
                    ElseIf FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                        bLeftRightSame = True
                        bRightToLeft = True
                    End If
                End If
                If bLeftRightSame Then
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        Return IIf(bRightToLeft, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                        Return IIf(bRightToLeft, "Left", "Right")
                    End If
                Else
                    If GlassCompare(oglass, FullGlassList(0)) Then
                        Return "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                        Return "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                        Return "Upper"
                    End If
                End If

            ' Four panes are named purely by list order from Left to Right; no coordinates are
            ' checked.
            Case 4
                'Jan 2, 2014 - Corrected numbering when four grilles are available
                If GlassCompare(oglass, FullGlassList(0)) Then
                    Return "Left"
                ElseIf GlassCompare(oglass, FullGlassList(1)) Then
                    Return "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList(2)) Then
                    Return "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList(3)) Then
                    Return "Right"
                End If

            ' Five or more panes, and an empty list, are numbered. The fifth pane of six gives
            ' "DLO 5", and an empty list gives "DLO 1".
            Case Else

                Return "DLO " & nCount
        End Select

    End Function

    ''' <summary>
    ''' Puts the position name in front of the grille question captions and sets whether the pane's
    ''' division and count questions are visible.
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)

        Dim q As Question
        Dim qName, qBackName As String

        Dim Categories As String() = Split("Grille Division Type,Number Wide,Number High,Horizontal Bars,Vertical Bars", ",")
        Dim CategoriesHideShowOnly As String() = Split("Grille Division Type,Number Wide,Number High", ",")

        ' The description is trimmed and given one trailing space, so "Upper" and Number Wide's
        ' backend name combine into "Upper Number Wide".
        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription &= " "
        End If

        ' Captions are rebuilt from BackendName each time, so prefixes never pile up. With an
        ' empty description and qVisible True, the captions go back to the plain backend names.
        If Len(GlassDescription) > 0 Or qVisible Then
            For Each qName In Categories
                q = oGlass.Questions(qName)
                If Not IsNothing(q) Then
                    qBackName = q.BackendName
                    q.DisplayName = GlassDescription & qBackName
                End If
            Next
        End If

        ' Only the first three categories are shown or hidden; the Horizontal and Vertical Bars
        ' questions keep their visibility.
        For Each qName In CategoriesHideShowOnly
            q = oGlass.Questions(qName)
            If Not IsNothing(q) Then
                q.Visible = qVisible
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reference identity only: two distinct Glass objects with equal dimensions compare False.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        GlassCompare = False
        If Glass1 Is Glass2 Then GlassCompare = True
    End Function

    ''' <summary>
    ''' Builds the JoineryInfo for a pane from GetJoineryType and adjusts it so that
    ''' SyncLayerSettings can rebuild the internal-grille layer on every call.
    ''' </summary>
    Private Function GetPatternJoineryType(Optional ByRef oGlass As Glass = Nothing) As JoineryInfo

        ' oGlass is passed on ByRef, so GetJoineryType can replace the caller's pane reference.
        GetPatternJoineryType = GetJoineryType(oGlass)

        'This settings has to be resetted on every call because the coming function govern this feature
        GetPatternJoineryType.InternalGrilles.BarThickness = -99

        ' A single interior coping offset is spread to head, sill and side only when all three are
        ' zero. An offset of 0.25 with unset sides gives 0.25 on each, while any side already set
        ' leaves all three as they are.
        If GetPatternJoineryType.InteriorGrilles.CopingOffset <> 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetHead = 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetSill = 0 And GetPatternJoineryType.InteriorGrilles.CopingOffsetSide = 0 Then
            GetPatternJoineryType.InteriorGrilles.CopingOffsetHead = GetPatternJoineryType.InteriorGrilles.CopingOffset
            GetPatternJoineryType.InteriorGrilles.CopingOffsetSill = GetPatternJoineryType.InteriorGrilles.CopingOffset
            GetPatternJoineryType.InteriorGrilles.CopingOffsetSide = GetPatternJoineryType.InteriorGrilles.CopingOffset
        End If

        'Experimental added March 8, 2016
        GetPatternJoineryType.InteriorGrilles.BarThickness = GrilleApp.BarThickness

        ' Must run after the -99 reset above: a negative internal bar thickness is what lets
        ' SyncLayerSettings take the internal values again.
        Call SyncLayerSettings(GetPatternJoineryType)

    End Function

    ''' <summary>
    ''' True if any of the interior, exterior or internal layers has a surround; otherwise the
    ''' function's default of False is returned.
    ''' </summary>
    Private Function UnitHasSurround(ByRef JoineryI As JoineryInfo) As Boolean
        If JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then UnitHasSurround = True
        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then UnitHasSurround = True
        If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then UnitHasSurround = True
    End Function

    ''' <summary>
    ''' Copies the unit's internal-spacer values into InternalGrilles and copies the unit surround
    ''' into the interior layer.
    ''' </summary>
    Private Sub SyncLayerSettings(ByRef CustomerJoinery As GP5.JoineryInfo)

        ' Runs when the internal bar thickness is not positive and no coping offset is set: either
        ' CopingOffset is not positive or head, side and sill are all not positive. After the -99
        ' reset in GetPatternJoineryType, the bar thickness test always passes.
        If CustomerJoinery.InternalGrilles.BarThickness <= 0 And (CustomerJoinery.InternalGrilles.CopingOffset <= 0 Or CustomerJoinery.InternalGrilles.CopingOffsetHead <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill <= 0) Then

            ' A non-positive InternalBarThickness leaves InternalGrilles.BarThickness as it was,
            ' -99 after GetPatternJoineryType. GetLineGrilleBar then uses no coping offset and
            ' skips the spacer glass.
            If CustomerJoinery.InternalBarThickness > 0 Then
                CustomerJoinery.InternalGrilles.BarThickness = CustomerJoinery.InternalBarThickness
            End If

            CustomerJoinery.InternalGrilles.DrawToCutLength = CustomerJoinery.InternalDrawn2InsideSpacer

            If CustomerJoinery.InternalInsideSpacerOffset > 0 Then
                CustomerJoinery.InternalGrilles.CopingOffset = CustomerJoinery.InternalInsideSpacerOffset
                ' The offset is spread to head, sill and side as for the interior layer, and only
                ' when all three are zero.
                If CustomerJoinery.InternalGrilles.CopingOffset <> 0 And CustomerJoinery.InternalGrilles.CopingOffsetHead = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide = 0 Then
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = CustomerJoinery.InternalGrilles.CopingOffset
                End If
            End If

            ' Start points other than these two leave CopingStartPoint unchanged.
            Select Case CustomerJoinery.InternalSpacerOffsetPoint
                Case InternalStartPointEnum.Daylight_Opening
                    CustomerJoinery.InternalGrilles.CopingStartPoint = GP5.DivisionStartPointEnum.Daylight_Opening
                Case InternalStartPointEnum.Glass
                    CustomerJoinery.InternalGrilles.CopingStartPoint = GP5.DivisionStartPointEnum.Glass
            End Select

            If CustomerJoinery.InternalBarThickness_Checkrail > 0 Then
                CustomerJoinery.InternalGrilles.CheckRailBarThickness = CustomerJoinery.InternalBarThickness_Checkrail
            End If

        End If

        ' Without a unit surround, the interior layer keeps the surround settings it already had.
        If CustomerJoinery.SurroundSettings.HasSurround Then
            CustomerJoinery.InteriorGrilles.SurroundSettings = CustomerJoinery.SurroundSettings
        End If

    End Sub

    ''' <summary>
    ''' Adds Text to the Pattern Limitations answer with a "::" separator, so two calls give
    ''' "::A::B". Nothing happens when the pane has no such question.
    ''' </summary>
    Private Sub AddPatternLimitation(ByVal oGlass As Glass, ByVal Text As String)
        If Not (oGlass.Questions("Pattern Limitations") Is Nothing) Then
            With oGlass.Questions("Pattern Limitations")
                .CurrentStringValue &= "::" & Text
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds a bar through a point at an angle with no touching bars. The main bar comes from
    ''' oGlass, and each optional glass replaces one of its segment lists only when it produces at
    ''' least one segment.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, _
                                        ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

        ' The internal bar thickness doubles as the coping offset passed to the glass; -1 means no
        ' internal layer.
        Dim CopingOffset As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            CopingOffset = JoineryType.InternalGrilles.BarThickness
            ' A bar whose thickness matches the checkrail within 0.0001 uses the checkrail
            ' internal thickness. BarThickness 1.0 with CheckrailThickness 1.0 and
            ' CheckRailBarThickness 0.75 gives an offset of 0.75.
            If JoineryType.HasCheckrail And Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                CopingOffset = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If CopingOffset > 0 Then
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, CopingOffset)
        Else
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        ' The surround glass is cut at the full bar thickness, and its segments replace the
        ' visible ones.
        If Not oSurroundGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If (tempGrille.GrilleBarSegments.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegments = tempGrille.GrilleBarSegments
            End If
            tempGrille = Nothing
        End If

        ' Internal segments from the spacer glass are taken only when the internal layer is
        ' active, draws to cut length, and a spacer glass is given.
        If CopingOffset > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, CopingOffset)
            If (tempGrille.GrilleBarSegmentsInternal.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegmentsInternal = tempGrille.GrilleBarSegmentsInternal
            End If
            tempGrille = Nothing
        End If

        ' Exterior bars use the exterior thickness and are cut by the exterior glass when drawing
        ' to cut length, otherwise by oGlass. The result goes into the airspace list.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            Dim tempGrille As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tempGrille = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            Else
                tempGrille = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness)
            End If
            If (tempGrille.GrilleBarSegments.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegmentsAirSpace = tempGrille.GrilleBarSegments
            End If
        End If

    End Function

    ''' <summary>
    ''' Same as the plain overload, but the bar ends against TouchObj, at its start when startTouch
    ''' is True and at its end otherwise. It also re-derives the bar type from the angle.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, _
                                    ByVal startTouch As Boolean, ByVal TouchObj As Object, _
                                     ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar

        Dim CopingOffset As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            CopingOffset = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                CopingOffset = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        If CopingOffset > 0 Then
            ' When the internal layer is active, the bar is built again against a clone of
            ' TouchObj whose visible segments are swapped for its internal ones. That second
            ' result replaces the first.
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, CopingOffset)
            Dim TouchOutSide As GrilleBar = New GrilleBar
            Try
                ' A TouchObj that is Nothing or not a GrilleBar throws here; TouchOutSide becomes
                ' Nothing, and the first result is kept.
                TouchOutSide = CType(TouchObj, GrilleBar).CloneMe
                TouchOutSide.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch ex As Exception
                TouchOutSide = Nothing
            End Try
            If Not IsNothing(TouchOutSide) Then
                'Since version 5.591 there is a new parameter which allows internal startouches be touched by another properly.
                GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchOutSide, CopingOffset)
            End If
        Else
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If
        ' Exactly one of the two flags is True, matching the end that touches.
        GetLineGrilleBar.StartTouch = startTouch
        GetLineGrilleBar.EndTouch = Not startTouch

        ' The type is reset only when it disagrees with the drawn line: type 0 with differing X
        ' ends, or type 1 with differing Y ends.
        If GetLineGrilleBar.GrilleBarType = 0 And Abs(GetLineGrilleBar.DrawStartX - GetLineGrilleBar.DrawEndX) > 0.0001 Or GetLineGrilleBar.GrilleBarType = 1 And Abs(GetLineGrilleBar.DrawStartY - GetLineGrilleBar.DrawEndY) > 0.0001 Then
            Dim grillerange As Single = Math.PI / 180
            ' The window is one degree in radians (about 0.01745). Angles near 0, π or 2π give
            ' type 1, angles near π/2 or 3π/2 give type 0, and any other angle gives 2. For
            ' example 0.01 gives 1, and a slightly negative angle gives 2.
            If angle >= 0 And angle < grillerange Or angle < Math.PI + grillerange And angle > Math.PI - grillerange Or angle > Math.PI * 2 - grillerange And angle <= Math.PI * 2 Then
                GetLineGrilleBar.GrilleBarType = 1
            ElseIf angle > Math.PI / 2 - grillerange And angle < Math.PI / 2 + grillerange Or angle < 3 * (Math.PI / 2) + grillerange And angle > 3 * (Math.PI / 2) - grillerange Then
                GetLineGrilleBar.GrilleBarType = 0
            Else
                GetLineGrilleBar.GrilleBarType = 2
            End If
        End If

        ' The surround glass is cut against the original TouchObj, not its internal or airspace
        ' variant.
        If Not oSurroundGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)

            If tempGrille.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegments = tempGrille.GrilleBarSegments
            End If
        End If

        ' The spacer bar is cut first against TouchObj, then again against TouchObj's internal
        ' segments when TouchObj is a usable GrilleBar, so internal bars stop at other internal
        ' bars.
        If CopingOffset > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, CopingOffset)
            Dim TouchOutSide As GrilleBar = New GrilleBar
            Try
                TouchOutSide = CType(TouchObj, GrilleBar).CloneMe
                TouchOutSide.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsInternal
            Catch ex As Exception
                TouchOutSide = Nothing
            End Try
            If Not IsNothing(TouchOutSide) Then
                tempGrille = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchOutSide, CopingOffset)
            End If

            If (tempGrille.GrilleBarSegmentsInternal.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegmentsInternal = tempGrille.GrilleBarSegmentsInternal
            End If
        End If

        ' Exterior bars cut by the exterior glass end against TouchObj's airspace segments when it
        ' can be cloned. Exterior bars cut by oGlass always end against the original TouchObj.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            Dim tempGrille As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tempGrille = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)

                Dim TouchOutSide As GrilleBar = New GrilleBar
                Try
                    TouchOutSide = CType(TouchObj, GrilleBar).CloneMe
                    TouchOutSide.GrilleBarSegments = CType(TouchObj, GrilleBar).GrilleBarSegmentsAirSpace
                Catch ex As Exception
                    TouchOutSide = Nothing
                End Try
                If Not IsNothing(TouchOutSide) Then
                    tempGrille = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchOutSide)
                End If
            Else
                tempGrille = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, TouchObj)
            End If
            If tempGrille.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsAirSpace = tempGrille.GrilleBarSegments
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds a bar that runs between two touching objects. Unlike the single-touch overload, the
    ''' main bar is computed once, and its touch flags and bar type are left as oGlass returns them.
    ''' </summary>
    Public Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, ByVal BarThickness As Single, _
                                     ByVal startTouch As Object, ByVal endTouch As Object, _
                                     ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBar
        Dim CopingOffset As Single = -1
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            CopingOffset = JoineryType.InternalGrilles.BarThickness
            If JoineryType.HasCheckrail And Abs(BarThickness - JoineryType.CheckrailThickness) < 0.0001 And JoineryType.InternalGrilles.CheckRailBarThickness > 0 Then
                CopingOffset = JoineryType.InternalGrilles.CheckRailBarThickness
            End If
        End If

        ' The main bar is cut against the original touches even when the internal layer is active.
        If CopingOffset > 0 Then
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, CopingOffset)
        Else
            GetLineGrilleBar = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)

            If (tempGrille.GrilleBarSegments.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegments = tempGrille.GrilleBarSegments
            End If
        End If

        ' Both touches must clone into GrilleBars with their internal segments in front; if either
        ' fails, both are dropped and the first spacer result is kept.
        If CopingOffset > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            Dim tempGrille As GrilleBar = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, CopingOffset)
            Dim StartGrilleBarOut As GrilleBar = New GrilleBar
            Dim EndGrilleBarOut As GrilleBar = New GrilleBar
            Try
                StartGrilleBarOut = CType(startTouch, GrilleBar).CloneMe
                StartGrilleBarOut.GrilleBarSegments = StartGrilleBarOut.GrilleBarSegmentsInternal
                EndGrilleBarOut = CType(endTouch, GrilleBar).CloneMe
                EndGrilleBarOut.GrilleBarSegments = EndGrilleBarOut.GrilleBarSegmentsInternal
            Catch ex As Exception
                StartGrilleBarOut = Nothing
                EndGrilleBarOut = Nothing
            End Try
            If Not IsNothing(StartGrilleBarOut) And Not IsNothing(EndGrilleBarOut) Then
                tempGrille = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, StartGrilleBarOut, EndGrilleBarOut, CopingOffset)
            End If

            If (tempGrille.GrilleBarSegmentsInternal.Count > 0) Then
                GetLineGrilleBar.GrilleBarSegmentsInternal = tempGrille.GrilleBarSegmentsInternal
            End If
        End If

        ' The exterior layer follows the same pattern, using each touching bar's airspace
        ' segments, so exterior bars stop against exterior bars.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            Dim tempGrille As GrilleBar
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                tempGrille = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
                Dim StartGrilleBarOut As GrilleBar = New GrilleBar
                Dim EndGrilleBarOut As GrilleBar = New GrilleBar
                Try
                    StartGrilleBarOut = CType(startTouch, GrilleBar).CloneMe
                    StartGrilleBarOut.GrilleBarSegments = StartGrilleBarOut.GrilleBarSegmentsAirSpace
                    EndGrilleBarOut = CType(endTouch, GrilleBar).CloneMe
                    EndGrilleBarOut.GrilleBarSegments = EndGrilleBarOut.GrilleBarSegmentsAirSpace
                Catch ex As Exception
                    StartGrilleBarOut = Nothing
                    EndGrilleBarOut = Nothing
                End Try
                If Not IsNothing(StartGrilleBarOut) And Not IsNothing(EndGrilleBarOut) Then
                    tempGrille = JoineryType.ExteriorGrilles.Glass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, StartGrilleBarOut, EndGrilleBarOut)
                End If
            Else
                tempGrille = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, JoineryType.ExteriorGrilles.BarThickness, startTouch, endTouch)
            End If
            If tempGrille.GrilleBarSegments.Count > 0 Then
                GetLineGrilleBar.GrilleBarSegmentsAirSpace = tempGrille.GrilleBarSegments
            End If
        End If
    End Function

End Class
