' Rebuilds the grille bars for every glass pane of the pattern and records whether each pane
' matches a standard layout. ApplyLayout first makes sure the question set exists and is current,
' resolves the joinery settings, and reorders the glass. Then, for each pane, it works out
' horizontal row and vertical column positions, draws ladder bars along the head, sill, left and
' right, and adds short connecting bars, optional surround bars and TDL glass. The results go into
' the shared GrilleBars list. JoineryI is re-read for each pane, so everything in one pass of the
' loop depends on that pane's settings. At the end the joinery is read again without a pane and
' the glass is reordered a second time.
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.[Interface]
Imports WeltaRia.WindowClassLibrary

Partial Public Class GP5
    Inherits clsGrillePattern

    ''' <summary>
    ''' Returns without touching GrilleBars when the guard below fails. Otherwise GrilleBars is
    ''' cleared and refilled from scratch, so calling this twice gives the same bar set rather than
    ''' doubling it.
    ''' </summary>
    Public Overrides Sub ApplyLayout()
        ' Rows taken from other panes when horizontal bars are brought through. They are also what
        ' the equal-spacing check near the end compares against.
        Dim PreviousHorzontalGrillebars As New GrilleBarList
        ' Columns taken from other panes when vertical bars are brought through or custom aligned.
        ' They feed the equal-spacing check the same way.
        Dim PreviousVerticalGrillebars As New GrilleBarList
        ' Declared outside the loops, so after a For Each finishes it still holds the last pane it
        ' visited. The Corner DLO check before the drawing loop relies on this.
        Dim dlo As Glass

        ' Or and OrElse share one precedence level and group left to right. The first three tests
        ' are all evaluated, and DisplayName is only read when that chain is False, which means
        ' Grilleapp is not Nothing by then.
        If glass.Count = 0 Or grilleEngine Is Nothing Or Grilleapp Is Nothing _
        OrElse Grilleapp.DisplayName = "None" Then Exit Sub

        ' An empty question set on the first pane is taken to mean nothing has been built yet, so
        ' Initialize creates it. Otherwise the existing questions are reconciled with
        ' Validate_Questions.
        If glass(0).Questions.Count = 0 Then
            Initialize()
        Else
            Validate_Questions()
        End If

        'check if number of questions was changed due to older version
        For Each dlo In glass
            ' One mismatched pane is enough to run Validate_Questions again. Exit For makes sure
            ' it is called once, however many panes differ.
            If dlo.Questions.Count <> Questions.Count Then
                Validate_Questions()
                Exit For
            End If
        Next

        'Reduced Unit Cost Change 9/29/09
        '***********************************************************
        If Me.glass.Count > 0 Then Me.JoineryI = Me.GetPatternJoineryType(Nothing)
        'End Reduced Unit Cost Change 9/29/09
        '***********************************************************
        OrigWindowGlassList = glass

        ' The same call is made again with True at the very end, after JoineryI has been re-read
        ' without a pane.
        If JoineryI.ReorderGlass Then ReorderGlass(False)
        ValidateGAIandGlass()

        ' Counts panes in glass order, so the number passed to SetStandardNum is the pane's index
        ' in glass.
        Dim DOCounter As Integer = 0
        For Each dlo In glass
            ' Any division type whose text contains "Typical" counts. InStr returns 0 when the
            ' substring is absent, so this is a contains test.
            If InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                SetAnswerVisibility(dlo)
                SetStandardNum(DOCounter)
            End If
            ' Incremented for every pane, not only the Typical ones, so the index stays aligned
            ' with the glass list.
            DOCounter += 1
        Next
        ' Cleared once before the loop. Each pane's bars are appended after they are drawn, so
        ' panes later in the loop see the bars of earlier panes in GrilleBars.
        GrilleBars.Clear()

        ' Repeats the entry guard. The non-short-circuit And is harmless here because both
        ' operands can be evaluated safely, and AndAlso keeps DisplayName from being read on
        ' Nothing.
        If Not Grilleapp Is Nothing And glass.Count > 0 AndAlso Grilleapp.DisplayName <> "None" Then

            ' Default thickness for every bar. The per-row and per-column arrays start from it and
            ' only differ where a check-rail setting replaces entries.
            Dim BarThickness As Single = Grilleapp.BarThickness

            If JoineryI.ShowCornerDLO Then
                ' dlo here is the last pane from the previous loop, so only that pane's Corner DLO
                ' answer decides whether SetCornerDLO runs.
                If Not IsNothing(dlo.Questions("Corner DLO")) Then
                    If dlo.Questions("Corner DLO").CurrentFloatValue > 0 Then SetCornerDLO(dlo)
                End If
            End If

            ' Reset so the same index sequence is used in the drawing loop. It is advanced at the
            ' bottom of each pass and handed to SetStandardNum and GetStandardNum.
            DOCounter = 0
            For Each dlo In glass
                ' Cleared on every pass so limitations are added afresh, for example the bar
                ' spacing limit further down, instead of carrying over from the previous layout.
                If dlo.Questions("Pattern Limitations") IsNot Nothing Then
                    dlo.Questions("Pattern Limitations").CurrentStringValue = Nothing
                End If
                ' Re-resolved per pane. Every JoineryI read in this pass, including flags set on
                ' it such as AlwaysUseCustomSpecify and the zeroed coping offsets, uses the object
                ' returned here.
                JoineryI = GetPatternJoineryType(dlo)
                ' Emptied before TDL glass is possibly generated again from this pane's bars.
                dlo.TDLGlass.Clear()
                ' Collects only this pane's bars. It is appended to GrilleBars after drawing and
                ' is also what the TDL generation and spacing check receive.
                Dim GrilleBarList As New GrilleBarList
                If InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                    SetStandardNum(DOCounter)
                End If

                ' Only the Empress ladder has preparation here. The other listed types fall
                ' through with no action.
                Select Case JoineryI.LadderType
                    Case LadderType.Empress

                        Dim qstn As Question

                        qstn = dlo.Questions("First Bar Spacing")
                        If Not IsNothing(qstn) Then
                            ' A First Bar Spacing below the minimum is raised to
                            ' Prairie_Craftsman_Size, or to 4 when that size is not positive. With
                            ' minimum 3 and size 3.5, an answer of 2 becomes 3.5; with size 0 it
                            ' becomes 4.
                            If qstn.CurrentFloatValue < JoineryI.MinPrairieCraftsmanSize Then
                                If JoineryI.Prairie_Craftsman_Size > 0 Then
                                    qstn.CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                                Else
                                    qstn.CurrentFloatValue = 4
                                End If
                            End If
                        End If
                        qstn = dlo.Questions("Second Bar Spacing")
                        If Not IsNothing(qstn) Then
                            ' Only a negative Second Bar Spacing is corrected. It gets half the
                            ' craftsman size, or 2 (half of the fallback 4) when that size is not
                            ' positive. A size of 3.5 gives 1.75.
                            If qstn.CurrentFloatValue < 0 Then
                                If JoineryI.Prairie_Craftsman_Size > 0 Then
                                    qstn.CurrentFloatValue = JoineryI.Prairie_Craftsman_Size / 2
                                Else
                                    qstn.CurrentFloatValue = 2
                                End If
                            End If
                        End If
                    Case LadderType.Frank
                    Case LadderType.Inverted
                    Case LadderType.UpperSashPrairie
                    Case LadderType.NewEngland
                End Select

                ' Runs after the spacing corrections so visibility reflects the corrected answers.
                SetVisibility(dlo)
                SetAnswerVisibility(dlo)
                Me.GetPatternJoineryType(dlo)

                If dlo.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                    ' Specify options are only validated when a division type is chosen. A pane
                    ' set to "None" skips straight to the count checks and draws no bars.
                    ValidateSpecifyOptions(dlo, Nothing, Nothing)
                End If

                ' Set to True when any "Horizontal Changed n" or "Vertical Changed n" answer reads
                ' TRUE. That in turn forces custom specify coordinates.
                Dim SpecifyListEqual As Boolean
                Dim NumGrilleBars As Single
                'Mark if Specify L's are different
                If InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Or JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                    ' With no vertical bars, the entries to scan are 1 plus the head ladder count
                    ' when "Top" is chosen and the sill ladder count when "Bottom" is chosen. "Top
                    ' & Bottom" with head 2 and sill 1 scans entries 1 to 4.
                    If dlo.Questions("Vertical Bars").CurrentStringValue = "None" Then
                        'get Bar count when Vertical bars are none
                        NumGrilleBars = 1
                        If InStr(dlo.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            NumGrilleBars += CInt(1 * dlo.Questions("Ladder Count Head").CurrentFloatValue)
                        End If
                        If InStr(dlo.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            NumGrilleBars += CInt(1 * dlo.Questions("Ladder Count Sill").CurrentFloatValue)
                        End If
                    Else
                        ' Otherwise the count comes from Number High, one more unless the
                        ' reference is the daylight opening. Number High 4 therefore checks
                        ' entries 1 to 5, or 1 to 4.
                        If JoineryI.NumberHighReference = WideHighReference.Daylight_Opening Then
                            NumGrilleBars = CInt(dlo.Questions("Number High").CurrentFloatValue)
                        Else
                            NumGrilleBars = CInt(dlo.Questions("Number High").CurrentFloatValue) + 1
                        End If
                    End If

                    ' Entries are compared after UCase, so "true" and "True" both count. The loop
                    ' stops at the first changed entry.
                    For L = 1 To CInt(NumGrilleBars)
                        If UCase(dlo.Questions("Horizontal Changed " & L).CurrentStringValue) = "TRUE" Then
                            SpecifyListEqual = True
                            Exit For
                        End If
                    Next L
                End If

                'do same for vertical
                If InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Or JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                    ' Mirror of the horizontal scan. With no horizontal bars the count is 1 plus
                    ' the left and right ladder counts for whichever of "Left" and "Right" appear
                    ' in the Vertical Bars answer.
                    If dlo.Questions("Horizontal Bars").CurrentStringValue = "None" Then
                        'get Bar count when Horizontal bars are none
                        NumGrilleBars = 1
                        If InStr(dlo.Questions("Vertical Bars").CurrentStringValue, "Left") > 0 Then
                            NumGrilleBars += CInt(1 * dlo.Questions("Ladder Count Left").CurrentFloatValue)
                        End If
                        If InStr(dlo.Questions("Vertical Bars").CurrentStringValue, "Right") > 0 Then
                            NumGrilleBars += CInt(1 * dlo.Questions("Ladder Count Right").CurrentFloatValue)
                        End If
                    Else
                        ' As for Number High, the count is one more than Number Wide unless the
                        ' reference is the daylight opening. Number Wide 3 scans entries 1 to 4,
                        ' or 1 to 3.
                        Select Case JoineryI.NumberWideReference
                            Case WideHighReference.Daylight_Opening
                                NumGrilleBars = CInt(dlo.Questions("Number Wide").CurrentFloatValue)
                            Case Else
                                NumGrilleBars = CInt(dlo.Questions("Number Wide").CurrentFloatValue) + 1
                        End Select
                    End If

                    For L = 1 To CInt(NumGrilleBars)
                        If UCase(dlo.Questions("Vertical Changed " & L).CurrentStringValue) = "TRUE" Then
                            SpecifyListEqual = True
                            Exit For
                        End If
                    Next L
                End If
                ' Any changed entry switches the pane to custom specify coordinates. The flag is
                ' only ever set to True here, never cleared.
                If SpecifyListEqual Then JoineryI.AlwaysUseCustomSpecify = True

                ' These stay Nothing unless specify coordinates are requested. When filled,
                ' OffsetY replaces the computed rows, OffsetX the computed columns, and
                ' LineCoordinates the lower New England columns.
                Dim OffsetX() As Single = Nothing
                Dim OffsetY() As Single = Nothing
                Dim LineCoordinates() As Single = Nothing
                If InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 _
                Or JoineryI.AlwaysUseCustomSpecify Then
                    GetSpecifyCoordinates(dlo, OffsetX, OffsetY, LineCoordinates)
                End If

                ' Receives the interior surround bars. They are added to GrilleBars after the
                ' pane's own bars, and only when a bar lies inside this pane's daylight opening.
                Dim LadderBars As New GrilleBarList
                Dim SurroundExists As Boolean
                Dim NumWide, NumHigh As Integer
                Dim StartX, StartY, Width, Height As Single
                Dim OctagonOffset, YOffset, XOffset As Single
                Dim BarsTouch, BarsTouchV As Boolean
                ' Filled by SetLadderCount with the Head, Sill, LeftSide, RightSide and total
                ' ladder counts. These drive which array entries become ladder bars and the
                ' standard check.
                Dim LadderCount As LadderSegs
                ' All bar drawing is inside this test. A pane with division type "None" adds no
                ' bars but still goes through the standard and equal-spacing checks below.
                If dlo.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                    'Draw Surround Grillebars
                    Dim AirSpaceList As New SegmentList
                    Dim SurroundGrillBars As GrilleBarList
                    Dim InternalSurroundGrillBars As GrilleBarList
                    Dim AirSpaceGlass As Glass
                    Dim InternalGlass As Glass
                    ' Decides whether surround bars are built for the exterior, internal and
                    ' interior grilles of this joinery.
                    SurroundExists = UnitHasSurround(JoineryI)
                    If SurroundExists Then
                        ' One segment list is shared by all three DrawSurround calls. Whatever
                        ' segments it holds afterwards define the air-space glass built below.
                        AirSpaceList = New SegmentList

                        ' The exterior coping offsets move into the surround offsets and are then
                        ' set to zero, so the offset is applied once, by the surround. With a
                        ' Glass start point the surround width is added as well: coping 0.5 and
                        ' width 0.75 give an offset of 1.25. A Daylight_Opening start point leaves
                        ' it at 0.5.
                        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then
                            JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetHead
                            JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSide
                            JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSill
                            'code new Copingoffset so surround only represents Offset from start point.
                            'remove lite pattern copingoffset and handle in engine
                            JoineryI.ExteriorGrilles.CopingOffsetSill = 0
                            JoineryI.ExteriorGrilles.CopingOffsetSide = 0
                            JoineryI.ExteriorGrilles.CopingOffsetHead = 0
                            Select Case JoineryI.ExteriorGrilles.CopingStartPoint
                                Case DivisionStartPointEnum.Daylight_Opening
                                Case DivisionStartPointEnum.Glass
                                    JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth
                                    JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth
                                    JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth
                            End Select

                            ' Only the segments of these bars are used later. They are copied into
                            ' the interior bars' air-space segment lists, pairing bars by index.
                            SurroundGrillBars = _
                            DrawSurround(dlo, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, _
                                         JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, _
                                         JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, _
                                         JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth, _
                                         JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth, _
                                         JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth, AirSpaceList, JoineryI.ExteriorGrilles.CopingStartPoint)
                        End If

                        ' Same offset move for the internal grilles. Their surround segments end
                        ' up in the interior bars' internal segment lists.
                        If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then
                            JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetHead
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSide
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSill
                            'code new Copingoffset so surround only represents Offset from start point.
                            'remove lite pattern copingoffset and handle in engine
                            JoineryI.InternalGrilles.CopingOffsetSill = 0
                            JoineryI.InternalGrilles.CopingOffsetSide = 0
                            JoineryI.InternalGrilles.CopingOffsetHead = 0
                            Select Case JoineryI.InternalGrilles.CopingStartPoint
                                Case DivisionStartPointEnum.Daylight_Opening
                                Case DivisionStartPointEnum.Glass
                                    JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth
                                    JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth
                                    JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth
                            End Select

                            InternalSurroundGrillBars = _
                            DrawSurround(dlo, JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO, _
                                         JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO, _
                                         JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, _
                                         JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth, _
                                         JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth, _
                                         JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth, AirSpaceList, JoineryI.InternalGrilles.CopingStartPoint)
                        End If

                        ' Unlike the exterior and internal grilles, the interior offsets are added
                        ' to the existing surround offsets rather than replacing them. This block
                        ' also runs whenever the unit has a surround, without checking the
                        ' interior HasSurround flag.
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetHead
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetSide
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetSill
                        'code new Copingoffset so surround only represents Offset from start point.
                        'remove lite pattern copingoffset and handle in engine
                        JoineryI.InteriorGrilles.CopingOffsetSill = 0
                        JoineryI.InteriorGrilles.CopingOffsetSide = 0
                        JoineryI.InteriorGrilles.CopingOffsetHead = 0
                        Select Case JoineryI.InteriorGrilles.CopingStartPoint
                            Case DivisionStartPointEnum.Daylight_Opening
                            Case DivisionStartPointEnum.Glass
                                JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth
                                JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth
                                JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth
                        End Select

                        ' The first interior draw uses the surround's own StartPoint.
                        LadderBars = DrawSurround(dlo, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, _
                                     JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, _
                                     JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, _
                                     JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, _
                                     JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, _
                                     JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, AirSpaceList, JoineryI.InteriorGrilles.SurroundSettings.StartPoint)
                        ' When interior bars are drawn to cut length, the surround is drawn again
                        ' with the coping start point, and that result replaces the one above.
                        If JoineryI.InteriorGrilles.DrawGrilleBars And JoineryI.InteriorGrilles.DrawToCutLength Then
                            LadderBars = DrawSurround(dlo, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, _
                                         JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, _
                                         JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, _
                                         JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, _
                                         JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, _
                                         JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, AirSpaceList, JoineryI.InteriorGrilles.CopingStartPoint)
                        End If
                        ' Without an interior surround of its own, the interior bars keep their
                        ' entries but lose their own segments. They then only carry the exterior
                        ' and internal segments copied in next.
                        If Not JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then
                            For Each Grillebar As GrilleBar In LadderBars
                                Grillebar.GrilleBarSegments.Clear()
                            Next
                        End If

                        If Not IsNothing(LadderBars) Then

                            If Not IsNothing(SurroundGrillBars) Then
                                ' Segments are copied bar for bar only when both lists have the
                                ' same count. A count mismatch copies nothing rather than pairing
                                ' bars of different sides.
                                If SurroundGrillBars.Count = LadderBars.Count Then
                                    For BarIndex As Integer = 0 To SurroundGrillBars.Count - 1
                                        Dim LadderBar As GrilleBar = LadderBars.Item(BarIndex)
                                        Dim SurroundBar As GrilleBar = SurroundGrillBars.Item(BarIndex)
                                        If Not IsNothing(LadderBar) Then
                                            If Not IsNothing(SurroundBar) Then
                                                LadderBar.GrilleBarSegmentsAirSpace.AddRange(SurroundBar.GrilleBarSegments)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If Not IsNothing(InternalSurroundGrillBars) Then
                                ' Same index pairing for the internal surround, going into the
                                ' internal segment list instead of the air-space one.
                                If InternalSurroundGrillBars.Count = LadderBars.Count Then
                                    For BarIndex As Integer = 0 To InternalSurroundGrillBars.Count - 1
                                        Dim LadderBar As GrilleBar = LadderBars.Item(BarIndex)
                                        Dim SurroundBar As GrilleBar = InternalSurroundGrillBars.Item(BarIndex)
                                        If Not IsNothing(LadderBar) Then
                                            If Not IsNothing(SurroundBar) Then
                                                LadderBar.GrilleBarSegmentsInternal.AddRange(SurroundBar.GrilleBarSegments)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' The air-space pane copies this pane's outline, shape and facing.
                        ' GetOAValues writes its daylight-opening start and size from the bounds
                        ' of the shared segment list. When the list is empty, AirSpaceGlass is not
                        ' assigned here.
                        If AirSpaceList.Count > 0 Then
                            AirSpaceGlass = New Glass
                            GetOAValues(AirSpaceList, AirSpaceGlass.DOStartX, AirSpaceGlass.DOStartY, AirSpaceGlass.DOWidth, AirSpaceGlass.DOHeight)
                            AirSpaceGlass.GlassFacing = dlo.GlassFacing
                            AirSpaceGlass.GlassSegments = dlo.GlassSegments
                            AirSpaceGlass.GlassShape = dlo.GlassShape
                            AirSpaceGlass.Height = dlo.Height
                            AirSpaceGlass.StartX = dlo.StartX
                            AirSpaceGlass.StartY = dlo.StartY
                            AirSpaceGlass.Width = dlo.Width
                            AirSpaceGlass.DOSegments = AirSpaceList
                        End If
                    Else
                        ' Without a surround, interior cut-length glass stands in for the
                        ' air-space glass. GetCutLengthGlass leaves its result in the grille
                        ' settings' Glass property, which is read straight after.
                        If JoineryI.InteriorGrilles.DrawToCutLength Then
                            GetCutLengthGlass(dlo, JoineryI.InteriorGrilles)
                            AirSpaceGlass = JoineryI.InteriorGrilles.Glass
                        End If
                    End If

                    Dim InternalLadderBars As New GrilleBarList
                    ' Internal cut-length glass is only built when internal bars have a thickness
                    ' and are drawn to cut length. Otherwise InternalGlass is not assigned here.
                    If JoineryI.InternalGrilles.BarThickness > 0 And JoineryI.InternalGrilles.DrawToCutLength Then
                        GetCutLengthGlass(dlo, JoineryI.InternalGrilles)
                        InternalGlass = JoineryI.InternalGrilles.Glass
                    End If

                    ' Always computed for the exterior grilles. The result stays in
                    ' JoineryI.ExteriorGrilles.Glass and is not copied to a local.
                    GetCutLengthGlass(dlo, JoineryI.ExteriorGrilles)

                    'check if Bar Count should be forced
                    SetLadderCount(dlo, LadderCount)
                    ' For Empress the division counts are forced from the ladder counts. Left 1
                    ' and right 2 give NumWide 4. The Number Wide and Number High answers are then
                    ' looked up by that number as text, so the answer list must contain it.
                    If JoineryI.LadderType = LadderType.Empress Then
                        'set the Number of Bars to the current ladder count
                        NumWide = LadderCount.LeftSide + LadderCount.RightSide + 1
                        NumHigh = LadderCount.Head + LadderCount.Sill + 1
                        dlo.Questions("Number Wide").CurrentAnswer = dlo.Questions("Number Wide").Answers(CStr(NumWide))
                        dlo.Questions("Number High").CurrentAnswer = dlo.Questions("Number High").Answers(CStr(NumHigh))
                    Else
                        ' The Single answers convert to Integer by rounding to the nearest whole
                        ' number, with halves going to the even number.
                        NumWide = dlo.Questions("Number Wide").CurrentFloatValue
                        NumHigh = dlo.Questions("Number High").CurrentFloatValue
                    End If

                    'Determine Number Of Bars given the Number of Divisions
                    If JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars Then NumWide = NumWide + 1
                    ' When the answers count bars rather than divisions, one is added to each: 3
                    ' bars means 4 divisions. The Wide line above does the same.
                    If JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars Then NumHigh = NumHigh + 1

                    Dim WidthDivisions, HeightDivisions As Integer
                    ' Fills both counts by reference. WidthDivisions sizes the horizontal-bar
                    ' arrays (RowOffset, A) and HeightDivisions the vertical ones (ColumnOffset,
                    ' AA). Each array holds divisions minus one entries.
                    GetDivisionWideHigh(dlo, HeightDivisions, WidthDivisions, 0)
                    ' Emptied per pane so bars brought through from a previous pass are not
                    ' reused.
                    PreviousHorzontalGrillebars = New GrilleBarList
                    PreviousVerticalGrillebars = New GrilleBarList

                    Dim RowOffset() As Single
                    Dim BarThikness() As Single
                    Dim VertBarThikness() As Single
                    Dim yG() As Single
                    Dim xG() As Single
                    Dim DOStartX, DOStartY As Single
                    ' Rows are only computed when there are at least two divisions high. Otherwise
                    ' yG is left empty.
                    If NumHigh > 1 Then
                        ' Sets StartY and Height by reference. This is the vertical span that rows
                        ' are spread over and that the equal-spacing check recomputes against.
                        GetDOHeight(dlo, window, StartY, Height, JoineryI)

                        BarsTouch = False
                        ' Bringing horizontal bars through needs a "Yes" answer, and either the
                        ' question is visible or all panes share the same settings.
                        If dlo.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" And (dlo.Questions("Bring Horizontal Bars Through").Visible = True Or JoineryI.AllDOsSame = True) Then
                            BarsTouch = True
                        End If

                        ' One thickness slot per row, every slot starting at the default bar
                        ' thickness.
                        ReDim RowOffset(WidthDivisions - 2)
                        ReDim BarThikness(UBound(RowOffset))

                        For N = 0 To UBound(BarThikness)
                            BarThikness(N) = BarThickness
                        Next

                        ' With a craftsman check rail, either every row's thickness comes from
                        ' getBarthickness, or only the lowest head ladder row is widened. With 5
                        ' rows and Head 2, that is index 4 - 1 = 3. An index that falls outside
                        ' the array raises an exception, which the empty Catch swallows, leaving
                        ' the thicknesses unchanged.
                        If JoineryI.CraftsmanCheckRail Then
                            If JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                                BarThikness = getBarthickness(dlo, "Horizontal", WidthDivisions, True)
                            Else
                                Try
                                    If JoineryI.CraftsmanCheckRailThickness > 0 Then
                                        BarThikness(UBound(RowOffset) - (LadderCount.Head - 1)) = JoineryI.CraftsmanCheckRailThickness
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        ' Total thickness of all rows. The equal-daylight division subtracts it
                        ' from the height before sharing out the gaps.
                        Dim TotalThickness As Single = 0
                        For N = 0 To UBound(BarThikness)
                            TotalThickness += BarThikness(N)
                        Next


                        ' Rows are copied from the other panes' horizontal bars, and NumHigh
                        ' becomes their count plus one. Frank drops one division. Slots beyond the
                        ' number of bars found stay at zero.
                        If BarsTouch = True Then
                            PreviousHorzontalGrillebars = GetPreviousHorizontalGrilleBars(dlo)
                            NumHigh = PreviousHorzontalGrillebars.Count + 1
                            If JoineryI.LadderType = LadderType.Frank Then WidthDivisions = WidthDivisions - 1
                            ReDim RowOffset(WidthDivisions - 2)
                            For C = 0 To WidthDivisions - 2
                                If PreviousHorzontalGrillebars.Count > C Then RowOffset(C) = PreviousHorzontalGrillebars.Item(C).DrawStartY
                            Next
                        Else
                            SpecifyListEqual = False
                            ' Non-empty custom Y offsets replace the row array outright, whatever
                            ' their length.
                            If OffsetY IsNot Nothing AndAlso UBound(OffsetY) >= 0 Then
                                'Custom Aligned 2
                                RowOffset = OffsetY
                            Else

                                Dim SkipDistribution As Boolean = False
                                ' And binds tighter than Or, so a circle window uses corner rows
                                ' when NumHigh is exactly 3 with ThreeDivsionToCorners, or NumHigh
                                ' is above 2 with DivisionFromCorners.
                                If window.WindowType = WindowTypes.Circle AndAlso (NumHigh = 3 And JoineryI.OctagonDivision = OctagonDivisionType.ThreeDivsionToCorners Or _
                                    NumHigh > 2 And JoineryI.OctagonDivision = OctagonDivisionType.DivisionFromCorners) Then
                                    'Calculate first and Last divisions to the corners
                                    If window.Width > window.Height Then
                                        ' tan(pi/8) times the square's side is the side of a
                                        ' regular octagon fitted in it, so half the leftover is
                                        ' the corner cut. A 24-unit height gives a side of about
                                        ' 9.94 and a cut of about 7.03. The smaller window
                                        ' dimension is used.
                                        OctagonOffset = dlo.DOHeight * Tan(PI / 8)
                                        OctagonOffset = (dlo.DOHeight - OctagonOffset) / 2
                                    Else
                                        OctagonOffset = dlo.DOWidth * Tan(PI / 8)
                                        OctagonOffset = (dlo.DOWidth - OctagonOffset) / 2
                                    End If
                                    ' The two corner rows sit one corner cut inside the opening,
                                    ' moved inward by half a bar so the bar edge meets the corner.
                                    RowOffset(0) = dlo.DOStartY + OctagonOffset + BarThickness / 2
                                    RowOffset(1) = dlo.DOStartY + dlo.DOHeight - OctagonOffset - BarThickness / 2
                                    SkipDistribution = True

                                    ' Remaining rows share the space between the corner rows
                                    ' equally. With corner rows at 10 and 30, bar 1 and NumHigh 4,
                                    ' the gap is (20 - 1 - 1) / 2 = 9 and the extra row lands at
                                    ' 20. These rows are filled after index 1, and the sort below
                                    ' puts them in order.
                                    If NumHigh > 3 And JoineryI.OctagonDivision = OctagonDivisionType.DivisionFromCorners Then
                                        OctagonOffset = (RowOffset(1) - RowOffset(0) - BarThickness - BarThickness * (NumHigh - 3)) / (NumHigh - 2)
                                        RowOffset(2) = RowOffset(0) + OctagonOffset + BarThickness
                                        For N = 3 To UBound(RowOffset)
                                            RowOffset(N) = RowOffset(N - 1) + OctagonOffset + BarThickness
                                        Next N
                                    End If
                                End If
                                If Not SkipDistribution Then
                                    ' Equal daylights: the height minus all bar thicknesses is
                                    ' split into NumHigh equal gaps, and each row centre adds half
                                    ' of the neighbouring thicknesses. Height 30 with two 1-unit
                                    ' bars and NumHigh 3 gives gaps of 28/3, so rows at StartY +
                                    ' 9.83 and + 20.17.
                                    If JoineryI.DivisionType = DivisionType.Equal_Daylights Or JoineryI.DivisionType = DivisionType.Prairie Then
                                        OctagonOffset = (Height - TotalThickness) / NumHigh
                                        RowOffset(0) = StartY + OctagonOffset + BarThikness(0) / 2
                                        For N = 1 To UBound(RowOffset)
                                            RowOffset(N) = RowOffset(N - 1) + OctagonOffset + BarThikness(N - 1) / 2 + BarThikness(N) / 2
                                        Next N
                                    ElseIf JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                        ' Equal centre lines ignore thickness: height 30 and
                                        ' NumHigh 3 give rows at StartY + 10 and + 20.
                                        OctagonOffset = Height / NumHigh
                                        RowOffset(0) = StartY + OctagonOffset
                                        For N = 1 To UBound(RowOffset)
                                            RowOffset(N) = RowOffset(N - 1) + OctagonOffset
                                        Next N
                                    End If
                                End If
                            End If
                        End If

                        ' Rounding only runs when the tolerance converts to integer 0, that is, a
                        ' tolerance below one half. Gaps are measured from the pane's glass start,
                        ' between rows, and up to the glass top.
                        If JoineryI.RoundBarYLocationsfromGlass Then
                            Dim AccuracyTolerance As Single
                            AccuracyTolerance = JoineryI.RoundBarLocationsTolerance
                            If CInt(AccuracyTolerance) = 0 Then
                                'this is acheck to see if Round Bars Automaticically get coordinates from Horizontal Venting
                                Dim VenitingOffsets() As Single
                                ReDim VenitingOffsets(UBound(RowOffset) + 1)
                                For C = 0 To UBound(RowOffset)
                                    If C = 0 Then
                                        VenitingOffsets(C) = RowOffset(C) - dlo.StartY
                                    Else
                                        VenitingOffsets(C) = RowOffset(C) - RowOffset(C - 1)
                                    End If
                                    If C = UBound(RowOffset) Then
                                        VenitingOffsets(C + 1) = dlo.StartY + dlo.Height - RowOffset(C)
                                    End If
                                Next C

                                Dim Remainder As Single = 0
                                ' Only the inner gaps are rounded to the nearest multiple of the
                                ' tolerance. The amount removed is added in equal halves to the
                                ' first and last gaps, so the rows as a whole stay centred.
                                For C = 1 To UBound(VenitingOffsets) - 1

                                    ' Example with tolerance 0.125 and gaps 9.9, 10.06, 10.04: the
                                    ' inner gap becomes 10.0 and the first gap gets 0.03, so the
                                    ' rows move to 9.93 and 19.93 above the glass start.
                                    Remainder += VenitingOffsets(C) - CLng(VenitingOffsets(C) / AccuracyTolerance) * AccuracyTolerance
                                    VenitingOffsets(C) = CLng(VenitingOffsets(C) / AccuracyTolerance) * AccuracyTolerance
                                Next

                                VenitingOffsets(0) += Remainder / 2
                                VenitingOffsets(UBound(VenitingOffsets)) += Remainder / 2

                                ' Rows are rebuilt from the adjusted gaps, starting at the glass
                                ' start. The adjusted last gap is only implied by the final row.
                                For C = 0 To UBound(RowOffset)
                                    If C = 0 Then
                                        RowOffset(C) = dlo.StartY + VenitingOffsets(C)
                                    Else
                                        RowOffset(C) = RowOffset(C - 1) + VenitingOffsets(C)
                                    End If
                                Next C
                            End If
                        End If

                        ' Horizontal bars are laid out through this X with angle 0. Round, fan,
                        ' triangle, octagon and circle shapes use the pane's horizontal centre,
                        ' and other windows use the window's StartX.
                        Select Case window.WindowType
                            Case WindowTypes.Round_Window, WindowTypes.Fan_End_Round_Gable, WindowTypes.Fan_Radius_Top, WindowTypes.Fan_Square_Top, WindowTypes.Triangle, WindowTypes.Octagon, WindowTypes.Round_Top_2, WindowTypes.Circle
                                DOStartX = dlo.StartX + dlo.Width / 2
                            Case Else
                                DOStartX = window.StartX
                        End Select

                        ' Ascending order puts the lowest value at index 0. The sill ladder takes
                        ' the first indices and the head ladder the last.
                        Array.Sort(RowOffset)

                        yG = RowOffset
                    Else
                        ' No rows: yG and the thickness array are empty, so the row loops below do
                        ' nothing.
                        ReDim yG(-1)
                        ReDim BarThikness(UBound(yG))
                        For N = 0 To UBound(BarThikness)
                            BarThikness(N) = BarThickness
                        Next N
                        If JoineryI.CraftsmanCheckRail Then
                            If JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                                BarThikness = getBarthickness(dlo, "Horizontal", WidthDivisions, True)
                            Else
                                Try
                                    If JoineryI.CraftsmanCheckRailThickness > 0 Then
                                        BarThikness(UBound(RowOffset) - (LadderCount.Head - 1)) = JoineryI.CraftsmanCheckRailThickness
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If


                    ' Always called, because StartX and Width are also needed by the lower New
                    ' England columns and the equal-spacing check, even when there are no columns.
                    GetDOWidth(dlo, window, StartX, Width, JoineryI)
                    If NumWide > 1 Then

                        BarsTouchV = False
                        ' Vertical bars come through for "Yes" or "Custom Aligned", but only while
                        ' the question is visible. The horizontal test also accepts AllDOsSame;
                        ' this one does not.
                        If (dlo.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes" Or _
                            dlo.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned") _
                            And dlo.Questions("Bring Vertical Bars Through").Visible = True Then
                            BarsTouchV = True
                        End If

                        ' Column slots are sized from HeightDivisions, one per inner division,
                        ' with every slot starting at the default thickness.
                        Dim ColumnOffset(HeightDivisions - 2) As Single
                        ReDim VertBarThikness(UBound(ColumnOffset))
                        For N = 0 To UBound(VertBarThikness)
                            VertBarThikness(N) = BarThickness
                        Next

                        ' Only the per-bar check-rail setup changes column thicknesses. The single
                        ' check-rail width applies to rows only.
                        If JoineryI.CraftsmanCheckRail AndAlso JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                            VertBarThikness = getBarthickness(dlo, "Vertical", HeightDivisions, True)
                        End If

                        Dim TotalThickness2 As Single = 0
                        For N = 0 To UBound(VertBarThikness)
                            TotalThickness2 += VertBarThikness(N)
                        Next

                        ' Custom Aligned takes previous points through GetPreviousPoints; "Yes"
                        ' takes previous vertical bars. Either way NumWide becomes their count
                        ' plus one.
                        If BarsTouchV Then
                            If dlo.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                                PreviousVerticalGrillebars = GetPreviousPoints(dlo)
                                NumWide = PreviousVerticalGrillebars.Count + 1
                            Else
                                PreviousVerticalGrillebars = GetPreviousVerticalGrilleBars(dlo, True)
                                NumWide = PreviousVerticalGrillebars.Count + 1
                            End If
                            ' X positions of the previous bars are sorted ascending. When their
                            ' count equals the column count they are used directly.
                            Dim xG_Offset(PreviousVerticalGrillebars.Count - 1) As Single
                            For C = 0 To PreviousVerticalGrillebars.Count - 1
                                xG_Offset(C) = PreviousVerticalGrillebars.Item(C).DrawStartX
                            Next C
                            Array.Sort(xG_Offset)
                            If UBound(xG_Offset) = UBound(ColumnOffset) Then
                                ColumnOffset = xG_Offset
                            Else
                                Dim ColumnIndex As Integer = 0

                                ' Otherwise, when the ladder sides add up to the column count, the
                                ' leftmost LeftSide and rightmost RightSide positions are taken.
                                ' Six positions with left 1 and right 2 give slots 0, 5 and 4,
                                ' which the later sort reorders. On any other count the slots stay
                                ' at zero.
                                If LadderCount.LeftSide + LadderCount.RightSide = UBound(ColumnOffset) + 1 Then
                                    For C = 0 To LadderCount.LeftSide - 1
                                        ColumnOffset(ColumnIndex) = xG_Offset(C)
                                        ColumnIndex += 1
                                    Next C

                                    For C = UBound(xG_Offset) To UBound(xG_Offset) - (LadderCount.RightSide - 1) Step -1
                                        ColumnOffset(ColumnIndex) = xG_Offset(C)
                                        ColumnIndex += 1
                                    Next C
                                End If
                            End If
                        Else
                            SpecifyListEqual = False
                            ' Non-empty custom X offsets replace the column array outright.
                            If OffsetX IsNot Nothing AndAlso UBound(OffsetX) >= 0 Then

                                ColumnOffset = OffsetX
                            Else
                                Dim SkipDistribution As Boolean = False
                                ' Same octagon corner rule for columns, using the same count
                                ' conditions with NumWide. The corner cut is still based on the
                                ' smaller window dimension.
                                If window.WindowType = WindowTypes.Circle AndAlso (NumWide = 3 And JoineryI.OctagonDivision = OctagonDivisionType.ThreeDivsionToCorners Or _
                                    NumWide > 2 And JoineryI.OctagonDivision = OctagonDivisionType.DivisionFromCorners) Then
                                    'Calculate first and Last divisions to the corners
                                    If window.Width > window.Height Then
                                        OctagonOffset = dlo.DOHeight * Tan(PI / 8)
                                        OctagonOffset = (dlo.DOHeight - OctagonOffset) / 2
                                    Else
                                        OctagonOffset = dlo.DOWidth * Tan(PI / 8)
                                        OctagonOffset = (dlo.DOWidth - OctagonOffset) / 2
                                    End If
                                    ColumnOffset(0) = dlo.DOStartX + OctagonOffset + BarThickness / 2
                                    ColumnOffset(1) = dlo.DOStartX + dlo.DOWidth - OctagonOffset - BarThickness / 2
                                    SkipDistribution = True

                                    If NumWide > 3 And JoineryI.OctagonDivision = OctagonDivisionType.DivisionFromCorners Then
                                        OctagonOffset = (ColumnOffset(1) - ColumnOffset(0) - BarThickness - BarThickness * (NumWide - 3)) / (NumWide - 2)
                                        ColumnOffset(2) = ColumnOffset(0) + OctagonOffset + BarThickness
                                        For N = 3 To UBound(ColumnOffset)
                                            ColumnOffset(N) = ColumnOffset(N - 1) + OctagonOffset + BarThickness
                                        Next N
                                    End If
                                End If

                                If Not SkipDistribution Then
                                    ' Equal daylights for columns. Width 30, two 1-unit bars and
                                    ' NumWide 3 give columns at StartX + 9.83 and + 20.17.
                                    If JoineryI.DivisionType = DivisionType.Equal_Daylights Or JoineryI.DivisionType = DivisionType.Prairie Then
                                        OctagonOffset = (Width - TotalThickness2) / NumWide
                                        ColumnOffset(0) = StartX + OctagonOffset + VertBarThikness(0) / 2
                                        For N = 1 To UBound(ColumnOffset)
                                            ColumnOffset(N) = ColumnOffset(N - 1) + OctagonOffset + VertBarThikness(N) / 2 + VertBarThikness(N - 1) / 2
                                        Next N
                                    ElseIf JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                        ' Equal centre lines: width 30 and NumWide 3 give columns
                                        ' at StartX + 10 and + 20.
                                        OctagonOffset = Width / NumWide
                                        ColumnOffset(0) = StartX + OctagonOffset
                                        For N = 1 To UBound(ColumnOffset)
                                            ColumnOffset(N) = ColumnOffset(N - 1) + OctagonOffset
                                        Next N
                                    End If
                                End If
                            End If
                        End If

                        ' Same tolerance rounding as for rows, measured from the pane's glass
                        ' StartX and ending at its right edge.
                        If JoineryI.RoundBarXLocationsfromGlass Then
                            Dim AccuracyTolerance As Single
                            AccuracyTolerance = JoineryI.RoundBarLocationsTolerance
                            If CInt(AccuracyTolerance) = 0 Then
                                'this is a check to see if Round Bars Automaticically get coordinates from the Ladder coordinates
                                Dim VenitingOffsets() As Single
                                ReDim VenitingOffsets(UBound(ColumnOffset) + 1)
                                For C = 0 To UBound(ColumnOffset)
                                    If C = 0 Then
                                        VenitingOffsets(C) = ColumnOffset(C) - dlo.StartX
                                    Else
                                        VenitingOffsets(C) = ColumnOffset(C) - ColumnOffset(C - 1)
                                    End If
                                    If C = UBound(ColumnOffset) Then
                                        VenitingOffsets(C + 1) = dlo.StartX + dlo.Width - ColumnOffset(C)
                                    End If
                                Next C

                                Dim Remainder As Single = 0
                                For C = 1 To UBound(VenitingOffsets) - 1

                                    Remainder += VenitingOffsets(C) - CLng(VenitingOffsets(C) / AccuracyTolerance) * AccuracyTolerance
                                    VenitingOffsets(C) = CLng(VenitingOffsets(C) / AccuracyTolerance) * AccuracyTolerance
                                Next

                                VenitingOffsets(0) += Remainder / 2
                                VenitingOffsets(UBound(VenitingOffsets)) += Remainder / 2

                                For C = 0 To UBound(ColumnOffset)
                                    If C = 0 Then
                                        ColumnOffset(C) = dlo.StartX + VenitingOffsets(C)
                                    Else
                                        ColumnOffset(C) = ColumnOffset(C - 1) + VenitingOffsets(C)
                                    End If
                                Next C
                            End If
                        End If

                        ' Vertical bars are laid out through this Y at angle pi/2. A round gable
                        ' fan or a panel with round top uses the vertical middle of the daylight
                        ' opening, and other windows use the window's StartY.
                        Select Case window.WindowType
                            Case WindowTypes.Fan_End_Round_Gable, WindowTypes.Panel_with_Round_Top
                                DOStartY = dlo.DOStartY + dlo.DOHeight / 2
                            Case Else
                                DOStartY = window.StartY
                        End Select


                        ' Sorting puts the leftmost column at index 0. The left ladder takes the
                        ' first indices and the right ladder the last.
                        Array.Sort(ColumnOffset)
                        xG = ColumnOffset
                    Else
                        ' No columns: xG and the column thicknesses are empty, so the column loops
                        ' below do nothing.
                        ReDim xG(-1)
                        ReDim VertBarThikness(UBound(xG))
                        For N = 0 To UBound(VertBarThikness)
                            VertBarThikness(N) = BarThickness
                        Next
                        If JoineryI.CraftsmanCheckRail AndAlso JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                            VertBarThikness = getBarthickness(dlo, "Vertical", HeightDivisions, True)
                        End If
                    End If


                    ' AA holds vertical bars by column and A horizontal bars by row. Slots stay
                    ' Nothing until a ladder bar fills them, and the connecting-bar loops later
                    ' treat a Nothing slot as a row or column still to be joined.
                    Dim AA(HeightDivisions - 2) As GrilleBar
                    Dim A(WidthDivisions - 2) As GrilleBar

                    ' The pane's bar choices are stored in these members. The substring tests that
                    ' follow decide which ladder sides are drawn.
                    HorizontalBars = dlo.Questions("Horizontal Bars").CurrentStringValue
                    VerticalBars = dlo.Questions("Vertical Bars").CurrentStringValue

                    Dim index As Integer = 0
                    Dim SashBar As GrilleBar
                    Dim LeftBar As Object
                    Dim Left As GrilleBar
                    Dim Right As GrilleBar

                    'Start Drawing Lite Bars Here
                    Select Case JoineryI.LadderType
                        ' UpperSashPrairie first draws a full-width bar on the lowest row. Index
                        ' then starts at 1, so a sill ladder is shifted up one row.
                        Case LadderType.UpperSashPrairie
                            SashBar = GetLineGrilleBar(DOStartX, yG(index), 0, BarThickness, dlo, AirSpaceGlass, InternalGlass, JoineryI)

                            A(index) = SashBar
                            GrilleBarList.Add(A(index))
                            index = 1
                        Case Else
                    End Select

                    If InStr(HorizontalBars, "Bottom") > 0 Then
                        ' The loop's end value is fixed once, from the starting index. With index
                        ' 1 and Sill 2, rows 1 and 2 are drawn. Ladder bars span the full opening.
                        For index = index To LadderCount.Sill - 1 + index
                            A(index) = GetLineGrilleBar(DOStartX, yG(index), 0, BarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)

                            GrilleBarList.Add(A(index))
                        Next index
                    End If
                    If InStr(HorizontalBars, "Top") > 0 Then
                        ' The head ladder takes the last Head rows. UBound 4 with Head 2 draws
                        ' rows 3 and 4.
                        For index = UBound(A) - (LadderCount.Head - 1) To UBound(A)
                            A(index) = GetLineGrilleBar(DOStartX, yG(index), 0, BarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)

                            GrilleBarList.Add(A(index))
                        Next index
                    End If
                    If InStr(HorizontalBars, "Center") > 0 Then
                        ' Center uses the same first Sill rows as Bottom.
                        For index = 0 To LadderCount.Sill - 1
                            A(index) = GetLineGrilleBar(DOStartX, yG(index), 0, BarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)

                            GrilleBarList.Add(A(index))
                        Next index
                    End If

                    ' Only UpperSashPrairie has a bar for vertical bars to end against. For other
                    ' types LeftBar is not assigned, and the plain overload is used.
                    Select Case JoineryI.LadderType
                        Case LadderType.UpperSashPrairie
                            LeftBar = SashBar
                        Case Else
                    End Select


                    If InStr(VerticalBars, "Left") > 0 Then
                        For index = 0 To LadderCount.LeftSide - 1
                            ' With a sash bar present, the overload taking a Boolean and a
                            ' reference bar is used. That is the same form used below for bars
                            ' that end at another bar.
                            If Not IsNothing(LeftBar) Then
                                AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), False, LeftBar, dlo, AirSpaceGlass, InternalGlass, JoineryI)
                            Else
                                AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)
                            End If

                            GrilleBarList.Add(AA(index))
                        Next index
                    End If
                    If InStr(VerticalBars, "Right") > 0 Then
                        ' The right ladder takes the last RightSide columns: UBound 3 with
                        ' RightSide 2 draws columns 2 and 3.
                        For index = UBound(AA) - (LadderCount.RightSide - 1) To UBound(AA)
                            AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)
                            If Not IsNothing(LeftBar) Then
                                AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), False, LeftBar, dlo, AirSpaceGlass, InternalGlass, JoineryI)
                            Else
                                AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)
                            End If

                            GrilleBarList.Add(AA(index))
                        Next index
                    End If
                    If InStr(VerticalBars, "Center") > 0 Then
                        ' Center uses the same first LeftSide columns as Left.
                        For index = 0 To LadderCount.LeftSide - 1
                            AA(index) = GetLineGrilleBar(xG(index), DOStartY, PI / 2, VertBarThikness(index), dlo, AirSpaceGlass, InternalGlass, JoineryI)

                            GrilleBarList.Add(AA(index))
                        Next index
                    End If

                    Dim LadderStart As Integer
                    Dim LadderOffset As Integer
                    ' With bars through, LadderStart is -1, which no row index matches, so no
                    ' Frank row is skipped and row 1 takes the full bar. Otherwise row 1 is
                    ' skipped and row 2 may become the full bar.
                    If BarsTouch Then
                        LadderStart = -1
                        LadderOffset = 1
                    Else
                        LadderStart = 1
                        LadderOffset = 2
                    End If
                    'DO YG
                    If yG IsNot Nothing Then
                        'Issue #4574
                        For counter = 0 To UBound(yG)
                            ' Rows not already drawn as ladder bars are joined to the vertical
                            ' ladders instead of running the full width.
                            If UBound(A) >= counter Then
                                If A(counter) Is Nothing Then
                                    'Issue 8110 adding flags to keep crosses intact
                                    If NumWide <= 2 And VerticalBars = "Left & Right" Then
                                        If InStr(VerticalBars, "None") <= 0 Then 'this is to prevent bars when set for Type Prairie
                                            YOffset = yG(counter)
                                            A(counter) = GetLineGrilleBar(DOStartX, YOffset, 0, BarThikness(counter), dlo, AirSpaceGlass, InternalGlass, JoineryI)
                                            GrilleBarList.Add(A(counter))
                                        End If
                                    Else
                                        'Bottom Grillebar
                                        If InStr(VerticalBars, "Left") > 0 Then

                                            ' The left-side case also builds every Frank and
                                            ' Inverted row. The right-side case does nothing for
                                            ' those two types, so each of their rows is made once.
                                            YOffset = yG(counter)

                                            Select Case JoineryI.LadderType
                                                Case LadderType.Frank
                                                    'Issue 8110
                                                    If counter = LadderStart Then
                                                        Exit Select
                                                    ElseIf dlo.Questions("Full Horizontal Bar").CurrentStringValue = "Yes" And counter = LadderOffset Then
                                                        Right = AA(UBound(AA))
                                                        Left = AA(0)
                                                        GrilleBarList.Add(GetLineGrilleBar(DOStartX, YOffset, 0, BarThikness(counter), dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawStartY = YOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawEndY = YOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).StartTouch = True
                                                        GrilleBarList(GrilleBarList.Count - 1).EndTouch = True

                                                        ' Stored in the row array so Frank columns can later
                                                        ' end against this row.
                                                        A(counter) = GrilleBarList(GrilleBarList.Count - 1)
                                                    Else
                                                        Right = AA(UBound(AA))
                                                        Left = AA(0)
                                                        GrilleBarList.Add(GetLineGrilleBar(DOStartX, YOffset, 0, BarThikness(counter), Left, Right, dlo, AirSpaceGlass, InternalGlass, JoineryI))

                                                        GrilleBarList(GrilleBarList.Count - 1).DrawStartX = Left.DrawStartX + BarThickness / 2
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawStartY = YOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawEndX = Right.DrawEndX - BarThickness / 2
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawEndY = YOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                        GrilleBarList(GrilleBarList.Count - 1).EndTouch = False

                                                        A(counter) = GrilleBarList(GrilleBarList.Count - 1)
                                                    End If
                                                ' Inverted joins the outermost vertical bars. When
                                                ' either is missing, a line from the pane's own
                                                ' GetLineGrilleBar at the top or bottom of the span
                                                ' is used in its place.
                                                Case LadderType.Inverted
                                                    If Not IsNothing(AA(UBound(AA))) Then
                                                        Right = AA(UBound(AA))
                                                    Else
                                                        Right = dlo.GetLineGrilleBar(DOStartX, StartY + Height, 0, BarThickness)
                                                    End If
                                                    If Not IsNothing(AA(0)) Then
                                                        Left = AA(0)
                                                    Else
                                                        Left = dlo.GetLineGrilleBar(DOStartX, StartY, 0, BarThickness)
                                                    End If
                                                    GrilleBarList.Add(GetLineGrilleBar(DOStartX, YOffset, 0, BarThickness, Left, Right, dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartX = Left.DrawStartX + BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndX = Right.DrawEndX - BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                    GrilleBarList(GrilleBarList.Count - 1).EndTouch = False

                                                    A(counter) = GrilleBarList(GrilleBarList.Count - 1)
                                                Case Else
                                                    ' Default ladders: a stub starts at the left edge
                                                    ' (StartTouch) and stops half a bar short of the
                                                    ' centre of the innermost left ladder bar.
                                                    GrilleBarList.Add(GetLineGrilleBar(DOStartX, YOffset, 0, BarThikness(counter), True, AA(LadderCount.LeftSide - 1), dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndX = AA(LadderCount.LeftSide - 1).DrawEndX - BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).StartTouch = True
                                                    GrilleBarList(GrilleBarList.Count - 1).EndTouch = False
                                            End Select

                                        End If
                                        'Top Grillebar
                                        If InStr(VerticalBars, "Right") > 0 Then

                                            YOffset = yG(counter)

                                            Select Case JoineryI.LadderType
                                                Case LadderType.Frank

                                                Case LadderType.Inverted
                                                Case Else
                                                    ' Default right stub: it starts at the right face of
                                                    ' the innermost right ladder bar and runs to the
                                                    ' right edge (EndTouch). A row with both ladders
                                                    ' therefore gets two stubs and an open middle.
                                                    GrilleBarList.Add(GetLineGrilleBar(DOStartX, YOffset, 0, BarThikness(counter), False, AA(UBound(AA) - (LadderCount.RightSide - 1)), dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartX = AA(UBound(AA) - (LadderCount.RightSide - 1)).DrawStartX + BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndY = YOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                    GrilleBarList(GrilleBarList.Count - 1).EndTouch = True
                                            End Select

                                        End If
                                        If InStr(VerticalBars, "Centered") > 0 Then

                                        End If

                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Frank columns with "Full Vertical Bar" set to No end against rows 2 and 4,
                    ' or 1 and 3 when bars come through. Indices outside the row array raise an
                    ' exception, which falls back to the first or last row: with 3 rows, index 4
                    ' becomes row 2.
                    Dim YrowIndex As Integer = 4
                    Dim arrayIndex As Integer = 2
                    If BarsTouch Then
                        YrowIndex -= 1
                        arrayIndex -= 1
                    End If
                    If xG IsNot Nothing Then
                        For counter = 0 To UBound(xG)
                            If UBound(AA) >= counter Then
                                If AA(counter) Is Nothing Then
                                    'Issue 8110:
                                    If NumHigh <= 2 And HorizontalBars = "Top & Bottom" Then
                                        If InStr(HorizontalBars, "None") <= 0 Then 'this is to prevent bars when set for Type Prairie
                                            XOffset = xG(counter)
                                            AA(counter) = GetLineGrilleBar(XOffset, DOStartY, PI / 2, BarThickness, dlo, AirSpaceGlass, InternalGlass, JoineryI)
                                            GrilleBarList.Add(AA(counter))
                                        End If
                                    Else
                                        'Bottom Grillebar
                                        If InStr(HorizontalBars, "Bottom") > 0 Then
                                            XOffset = xG(counter)
                                            Select Case JoineryI.LadderType
                                                Case LadderType.Frank
                                                    If dlo.Questions("Full Vertical Bar").CurrentStringValue = "No" Then
                                                        Try
                                                            Left = A(arrayIndex)
                                                        Catch
                                                            Left = A(0)
                                                        End Try
                                                        Try
                                                            Right = A(YrowIndex)
                                                        Catch
                                                            Right = A(UBound(A))
                                                        End Try
                                                    ElseIf dlo.Questions("Full Vertical Bar").CurrentStringValue = "Yes" Then
                                                        ' "Full Vertical Bar" set to Yes bounds the column
                                                        ' by the lowest and highest rows. Either way the bar
                                                        ' runs from the upper face of the lower row to the
                                                        ' lower face of the upper row.
                                                        Left = A(0)
                                                        Right = A(UBound(A))
                                                    End If

                                                    GrilleBarList.Add(GetLineGrilleBar(XOffset, DOStartY, PI / 2, BarThickness, Left, Right, dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartX = XOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartY = Left.DrawStartY + BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndX = XOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndY = Right.DrawEndY - BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                    GrilleBarList(GrilleBarList.Count - 1).EndTouch = False
                                                Case LadderType.Inverted
                                                    ' Inverted columns always run between the first and
                                                    ' last rows, inset by half a bar at each end.
                                                    Left = A(0)
                                                    Right = A(UBound(A))

                                                    GrilleBarList.Add(GetLineGrilleBar(XOffset, DOStartY, PI / 2, BarThickness, Left, Right, dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartX = XOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawStartY = Left.DrawStartY + BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndX = XOffset
                                                    GrilleBarList(GrilleBarList.Count - 1).DrawEndY = Right.DrawEndY - BarThickness / 2
                                                    GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                    GrilleBarList(GrilleBarList.Count - 1).EndTouch = False
                                                Case Else
                                                    ' Default bottom stub: it runs from the bottom edge
                                                    ' up to the lower face of the top sill ladder bar.
                                                    ' It is skipped when there is no sill ladder or that
                                                    ' row was never drawn.
                                                    If LadderCount.Sill - 1 >= 0 AndAlso A(LadderCount.Sill - 1) IsNot Nothing Then
                                                        GrilleBarList.Add(GetLineGrilleBar(XOffset, DOStartY, PI / 2, VertBarThikness(counter), True, A(LadderCount.Sill - 1), dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawStartX = XOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawEndX = XOffset
                                                        GrilleBarList(GrilleBarList.Count - 1).DrawEndY = A(LadderCount.Sill - 1).DrawEndY - BarThikness(LadderCount.Sill - 1) / 2
                                                        GrilleBarList(GrilleBarList.Count - 1).StartTouch = True
                                                        GrilleBarList(GrilleBarList.Count - 1).EndTouch = False
                                                    End If
                                            End Select

                                        End If
                                        'Top Grillebar
                                        If InStr(HorizontalBars, "Top") > 0 Then
                                            XOffset = xG(counter)
                                            Select Case JoineryI.LadderType
                                                Case LadderType.Frank
                                                Case LadderType.Inverted
                                                Case Else
                                                    Dim SkipTopBar As Boolean = False
                                                    ' New England with exactly two panes, one wholly
                                                    ' above the other, gets a full-height column here
                                                    ' instead of a top stub.
                                                    If JoineryI.LadderType = LadderType.NewEngland Then
                                                        If Me.glass.Count = 2 Then
                                                            If Me.glass(0).DOStartY > (Me.glass(1).DOStartY + Me.glass(1).DOHeight) _
                                                            Or Me.glass(1).DOStartY > (Me.glass(0).DOStartY + Me.glass(0).DOHeight) Then
                                                                SkipTopBar = True
                                                            End If
                                                        End If
                                                    End If
                                                    ' Default top stub: it runs from the upper face of
                                                    ' the lowest head ladder bar to the top edge. It is
                                                    ' kept in AA so the lower New England columns can
                                                    ' detect it. Any exception leaves the column without
                                                    ' a top piece.
                                                    Try
                                                        If Not SkipTopBar Then
                                                            GrilleBarList.Add(GetLineGrilleBar(XOffset, DOStartY, PI / 2, VertBarThikness(counter), False, A(UBound(A) - (LadderCount.Head - 1)), dlo, AirSpaceGlass, InternalGlass, JoineryI))

                                                            GrilleBarList(GrilleBarList.Count - 1).DrawStartX = XOffset
                                                            GrilleBarList(GrilleBarList.Count - 1).DrawStartY = A(UBound(A) - (LadderCount.Head - 1)).DrawStartY + BarThikness(UBound(BarThikness) - (LadderCount.Head - 1)) / 2
                                                            GrilleBarList(GrilleBarList.Count - 1).DrawEndX = XOffset
                                                            GrilleBarList(GrilleBarList.Count - 1).StartTouch = False
                                                            GrilleBarList(GrilleBarList.Count - 1).EndTouch = True
                                                            AA(counter) = GrilleBarList(GrilleBarList.Count - 1)
                                                        Else
                                                            AA(counter) = GetLineGrilleBar(XOffset, DOStartY, PI / 2, VertBarThikness(counter), dlo, AirSpaceGlass, InternalGlass, JoineryI)

                                                            GrilleBarList.Add(AA(counter))
                                                        End If
                                                    Catch
                                                    End Try
                                            End Select
                                        End If
                                        'Center Grillebar
                                        If InStr(HorizontalBars, "Centered") > 0 Then

                                        End If

                                    End If
                                End If
                            End If

                        Next
                        ' Lower New England columns are added only when rows exist and "Lower
                        ' Number Wide" is present, and either visible or shared by all panes.
                        If JoineryI.LadderType = LadderType.NewEngland AndAlso UBound(A) >= 0 AndAlso _
                            dlo.Questions("Lower Number Wide") IsNot Nothing AndAlso _
                            (dlo.Questions("Lower Number Wide").Visible = True Or JoineryI.AllDOsSame = True) Then
                            Dim NewGrilleBarList As New GrilleBarList
                            PreviousVerticalGrillebars = Nothing
                            If BarsTouchV Then PreviousVerticalGrillebars = GetPreviousVerticalGrilleBars(dlo, False) 'Custom Aligned 3

                            Dim LowerWide As Integer = dlo.Questions("Lower Number Wide").CurrentFloatValue
                            Dim NewColumnOffset() As Single
                            ' With bars brought through, the lower columns follow the other panes'
                            ' vertical bars, and LowerWide becomes their count plus one.
                            If BarsTouchV AndAlso PreviousVerticalGrillebars IsNot Nothing AndAlso PreviousVerticalGrillebars.Count > 0 Then
                                PreviousVerticalGrillebars = GetPreviousVerticalGrilleBars(dlo, False)
                                LowerWide = PreviousVerticalGrillebars.Count + 1
                                'get locations of Bars(2,3,4...N deep)
                                Dim xG_Offset(PreviousVerticalGrillebars.Count - 1) As Single
                                For C = 0 To PreviousVerticalGrillebars.Count - 1
                                    xG_Offset(C) = PreviousVerticalGrillebars.Item(C).DrawStartX
                                Next C
                                Array.Sort(xG_Offset)
                                NewColumnOffset = xG_Offset
                            ElseIf LineCoordinates IsNot Nothing AndAlso UBound(LineCoordinates) = LowerWide - 2 Then 'Custom Aligned 4
                                NewColumnOffset = LineCoordinates
                            Else
                                ' Otherwise the columns split the width into equal daylights using
                                ' the default thickness. Width 30, LowerWide 3 and bar 1 give
                                ' columns at StartX + 9.83 and + 20.17.
                                If JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars Then LowerWide += 1
                                If LowerWide > 1 Then
                                    ReDim NewColumnOffset(LowerWide - 2)
                                    Dim NewOctagonOffset As Single = (Width - BarThickness * (LowerWide - 1)) / LowerWide
                                    NewColumnOffset(0) = StartX + NewOctagonOffset + BarThickness / 2
                                    For N = 1 To UBound(NewColumnOffset)
                                        NewColumnOffset(N) = NewColumnOffset(N - 1) + BarThickness / 2 + NewOctagonOffset + BarThickness / 2
                                    Next N
                                End If

                            End If

                            'create new bars when connecting to top of existing bars
                            If NewColumnOffset IsNot Nothing AndAlso UBound(NewColumnOffset) >= 0 Then
                                ' Each new column is compared with the vertical bars already in
                                ' AA, within 1/32.
                                For C = 0 To UBound(NewColumnOffset)
                                    'make sure it does not get a grillebar where one already exists
                                    Dim ExistingBarFound As Boolean = False
                                    Dim grillebar As GrilleBar
                                    Dim grillebar2 As GrilleBar
                                    For Each grillebar In AA
                                        If grillebar IsNot Nothing Then
                                            ' The scan stops on a match, so grillebar still refers
                                            ' to the matching bar after the loop.
                                            If Math.Abs(grillebar.DrawStartX - NewColumnOffset(C)) <= 0.03125 Then
                                                ExistingBarFound = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    'dont create new bar
                                    If ExistingBarFound = True And Not grillebar Is Nothing Then
                                        'REmove Grillebar from grillebarlist
                                        For Each grillebar2 In GrilleBarList
                                            If grillebar2 Is grillebar Then Exit For
                                        Next
                                        If grillebar2 Is grillebar Then GrilleBarList.Remove(grillebar2)
                                        NewGrilleBarList.Add(GetLineGrilleBar(NewColumnOffset(C), StartY + BarThickness, PI / 2, BarThickness, dlo, AirSpaceGlass, InternalGlass, JoineryI))
                                    Else
                                        'create new bar
                                        NewGrilleBarList.Add(GetLineGrilleBar(NewColumnOffset(C), StartY + BarThickness, PI / 2, BarThickness, True, A(UBound(A) - (LadderCount.Head - 1)), dlo, AirSpaceGlass, InternalGlass, JoineryI))

                                        NewGrilleBarList(NewGrilleBarList.Count - 1).DrawStartX = NewColumnOffset(C)

                                        NewGrilleBarList(NewGrilleBarList.Count - 1).DrawEndX = NewColumnOffset(C)
                                        NewGrilleBarList(NewGrilleBarList.Count - 1).DrawEndY = A(UBound(A) - (LadderCount.Head - 1)).DrawEndY - BarThickness / 2

                                        NewGrilleBarList(NewGrilleBarList.Count - 1).StartTouch = True
                                        NewGrilleBarList(NewGrilleBarList.Count - 1).EndTouch = False

                                    End If
                                Next C
                                ' New columns are appended in one step after all positions are
                                ' checked, so they never take part in the matching.
                                GrilleBarList.AddRange(NewGrilleBarList)
                            End If
                        End If
                    End If
                End If

                'Draw TDL bars before Drawing surrounds
                Dim TDLBars As ArrayList
                If JoineryI.TDLSettings.HasTDLGlass Then
                    ' TDL glass is generated from this pane's bars only, with the offsets from
                    ' glass and from the centre-line grille taken from the TDL settings.
                    TDLBars = dlo.GenerateTDLGlass(GrilleBarList, JoineryI.TDLSettings.TDLGlassOffsetfromGlass, JoineryI.TDLSettings.TDLGlassOffsetfromCLGrille)
                End If


                ' GrilleBars keeps growing across panes; each pane adds its own list here.
                GrilleBars.AddRange(GrilleBarList)

                'draw Surroundbars here since TDLBars use Daylight Opening
                SurroundExists = UnitHasSurround(JoineryI)
                If SurroundExists Then
                    ' Every bar collected so far, including bars of earlier panes, is tested. The
                    ' first bar whose midpoint lies inside this pane's daylight opening adds the
                    ' interior surround bars once. Triangular shapes never get them.
                    For Each bar As GrilleBar In GrilleBars
                        ' The midpoint is the average of the bar's draw start and end: a bar from
                        ' X 2 to 10 has BarX 6.
                        Dim BarX As Single = bar.DrawStartX + (bar.DrawEndX - bar.DrawStartX) / 2
                        Dim BarY As Single = bar.DrawStartY + (bar.DrawEndY - bar.DrawStartY) / 2
                        If (BarX >= dlo.DOStartX And BarX <= dlo.DOStartX + dlo.DOWidth) AndAlso (BarY >= dlo.DOStartY And BarY <= dlo.DOStartY + dlo.DOHeight) Then
                            Select Case dlo.GlassShape
                                Case WindowTypes.IrregularTriangle, WindowTypes.Triangle
                                Case Else
                                    GrilleBars.AddRange(LadderBars)
                            End Select
                            Exit For
                        End If
                    Next
                End If
                '********************************************************
                SetSpecifyValues(dlo)
                'issue 18130
                Dim LadderCheckOffset As Single = BarThickness * 0.05
                'Find EqVert
                Dim LadderIsVertEq As Boolean = True
                ' The rows are recomputed as perfectly equal positions. Each must lie within 5% of
                ' a bar thickness (0.05 for a 1-unit bar) of some previous horizontal bar. The
                ' first miss ends the check with False.
                If BarsTouch Then
                    If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                        OctagonOffset = Height / NumHigh
                    Else
                        ' Same spacing formulas as the row layout, but with the default thickness
                        ' for every row.
                        OctagonOffset = (Height - BarThickness * (NumHigh - 1)) / NumHigh
                    End If
                    For N = 0 To NumHigh - 2
                        If N = 0 Then
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                YOffset = StartY + OctagonOffset
                            Else
                                YOffset = StartY + OctagonOffset + BarThickness / 2
                            End If
                        Else
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                YOffset += OctagonOffset
                            Else
                                YOffset += OctagonOffset + BarThickness
                            End If
                        End If
                        LadderIsVertEq = False
                        For Each Grillebar In PreviousHorzontalGrillebars
                            If YOffset + LadderCheckOffset > Grillebar.DrawStartY And YOffset - LadderCheckOffset < Grillebar.DrawStartY Then
                                LadderIsVertEq = True
                                Exit For
                            End If
                        Next
                        If LadderIsVertEq = False Then Exit For
                    Next N
                End If
                ' The columns are checked only when vertical bars come through and the rows
                ' passed. With no bars brought through, the result stays True.
                If BarsTouchV And LadderIsVertEq = True Then
                    If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                        OctagonOffset = Width / NumWide
                    Else
                        OctagonOffset = (Width - BarThickness * (NumWide - 1)) / NumWide
                    End If
                    For N = 0 To NumWide - 2
                        If N = 0 Then
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                XOffset = StartX + OctagonOffset
                            Else
                                XOffset = StartX + OctagonOffset + BarThickness / 2
                            End If
                        Else
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                XOffset += OctagonOffset
                            Else
                                XOffset += OctagonOffset + BarThickness
                            End If
                        End If
                        LadderIsVertEq = False
                        For Each Grillebar In PreviousVerticalGrillebars
                            If XOffset + LadderCheckOffset > Grillebar.DrawStartX And XOffset - LadderCheckOffset < Grillebar.DrawStartX Then
                                LadderIsVertEq = True
                                Exit For
                            End If
                        Next
                        If LadderIsVertEq = False Then Exit For
                    Next N
                End If
                ' The answer is looked up by the Boolean converted to text, "True" or "False".
                dlo.Questions("Equal Spacing").CurrentAnswer = _
                dlo.Questions("Equal Spacing").Answers(CStr(LadderIsVertEq))
                '********************************************************

                CalcNumLites(dlo, JoineryI)

                Dim bg As Single = GetGrilleBarSpacingValue(dlo, JoineryI, GrilleBarList, True)
                ' The limitation is recorded only when a positive maximum exists and the spacing
                ' from GetGrilleBarSpacingValue exceeds it.
                If JoineryI.MaxGrilleBarSpacingLimitationValue > 0 Then
                    If bg > JoineryI.MaxGrilleBarSpacingLimitationValue Then AddPatternLimitation(dlo, "ReportLimit--Max Grille Bar Spacing Exceeded")
                End If

                'Add call to standard number for Prairie window
                Dim WideNumbers(1) As Integer
                Dim HighNumbers(1) As Integer
                Dim MatchCounter As Boolean = True
                ' These reference choices are what a standard pane must show. WideNumbers and
                ' HighNumbers receive the allowed counts from GetStandardNum for this pane's
                ' index.
                Dim Horiz As String = "Top & Bottom"
                Dim vert As String = "Left & Right"
                Dim NumbWideMatch As Boolean = False
                Dim NumHighMatch As Boolean = False

                Dim NumsMatch As Boolean = GetStandardNum(DOCounter, WideNumbers, HighNumbers, LadderCount, Horiz, vert)

                ' New England matches the counts alone, then requires the visible bar choices to
                ' be "Left & Right" and "Top & Bottom".
                Select Case JoineryI.LadderType
                    Case LadderType.NewEngland
                        For C = 0 To UBound(WideNumbers)
                            If WideNumbers(C) = dlo.Questions("Number Wide").CurrentFloatValue Then
                                NumbWideMatch = True
                                Exit For
                            End If
                        Next C
                        For C = 0 To UBound(HighNumbers)
                            If HighNumbers(C) = dlo.Questions("Number High").CurrentFloatValue Then
                                NumHighMatch = True
                                Exit For
                            End If
                        Next C
                        Dim q As Question = dlo.Questions("Vertical Bars")
                        If q IsNot Nothing AndAlso q.Visible Then
                            If vert <> q.CurrentStringValue Then
                                MatchCounter = False
                            End If
                        End If
                        q = dlo.Questions("Horizontal Bars")
                        If q IsNot Nothing AndAlso q.Visible Then
                            If Horiz <> q.CurrentStringValue Then
                                MatchCounter = False
                            End If
                        End If
                    Case Else
                        ' Other ladder types need the count and the exact bar choice together,
                        ' whether or not the question is visible.
                        For C = 0 To UBound(WideNumbers)
                            If WideNumbers(C) = dlo.Questions("Number Wide").CurrentFloatValue _
                            And vert = dlo.Questions("Vertical Bars").CurrentStringValue Then
                                NumbWideMatch = True
                                Exit For
                            End If
                        Next C
                        For C = 0 To UBound(HighNumbers)
                            If HighNumbers(C) = dlo.Questions("Number High").CurrentFloatValue _
                            And Horiz = dlo.Questions("Horizontal Bars").CurrentStringValue Then
                                NumHighMatch = True
                                Exit For
                            End If
                        Next C
                End Select

                ' When this pane's question is hidden and all panes share settings, the first
                ' visible copy on any pane is used. If none is visible, the loop ends on the last
                ' pane's copy and no comparison is made.
                Dim q2 As Question = dlo.Questions("Grille Bar Spacing")
                If q2 IsNot Nothing AndAlso Not q2.Visible AndAlso JoineryI.AllDOsSame Then
                    For Each OtherGlass As Glass In glass
                        q2 = OtherGlass.Questions("Grille Bar Spacing")
                        If q2 IsNot Nothing AndAlso q2.Visible Then Exit For

                    Next
                End If
                ' Spacing counts as standard within 1/128 of the craftsman size.
                If q2 IsNot Nothing AndAlso q2.Visible AndAlso Math.Abs(q2.CurrentFloatValue - JoineryI.Prairie_Craftsman_Size) > 1 / 128 Then
                    MatchCounter = False
                End If
                ' Same fallback to another pane's visible question for the bar choices.
                q2 = dlo.Questions("Horizontal Bars")
                If q2 IsNot Nothing AndAlso Not q2.Visible AndAlso JoineryI.AllDOsSame Then
                    For Each OtherGlass As Glass In glass
                        q2 = OtherGlass.Questions("Horizontal Bars")
                        If q2 IsNot Nothing AndAlso q2.Visible Then Exit For
                    Next
                End If
                If q2 IsNot Nothing AndAlso q2.Visible AndAlso q2.CurrentStringValue <> Horiz Then
                    MatchCounter = False
                End If
                q2 = dlo.Questions("Vertical Bars")
                If q2 IsNot Nothing AndAlso Not q2.Visible AndAlso JoineryI.AllDOsSame Then
                    For Each OtherGlass As Glass In glass
                        q2 = OtherGlass.Questions("Vertical Bars")
                        If q2 IsNot Nothing AndAlso q2.Visible Then Exit For
                    Next
                End If
                If q2 IsNot Nothing AndAlso q2.Visible AndAlso q2.CurrentStringValue <> vert Then
                    MatchCounter = False
                End If

                ' The stored ladder count must equal the one SetLadderCount computed.
                If LadderCount.LadderCount <> dlo.Questions("Ladder Count").CurrentFloatValue Then MatchCounter = False
                Select Case JoineryI.LadderType
                    ' Empress also compares each side count. For example, stored head 1 against
                    ' computed head 2 makes the pane non-standard.
                    Case LadderType.Empress
                        Dim tmp As LadderSegs
                        tmp.LadderCount = dlo.Questions("Ladder Count").CurrentFloatValue
                        tmp.Head = dlo.Questions("Ladder Count Head").CurrentFloatValue
                        tmp.Sill = dlo.Questions("Ladder Count Sill").CurrentFloatValue
                        tmp.LeftSide = dlo.Questions("Ladder Count Left").CurrentFloatValue
                        tmp.RightSide = dlo.Questions("Ladder Count Right").CurrentFloatValue

                        If tmp.LadderCount <> LadderCount.LadderCount Then
                            MatchCounter = False
                        End If

                        If tmp.LeftSide <> LadderCount.LeftSide Then
                            MatchCounter = False
                        End If
                        If tmp.RightSide <> LadderCount.RightSide Then
                            MatchCounter = False
                        End If
                        If tmp.Sill <> LadderCount.Sill Then
                            MatchCounter = False
                        End If
                        If tmp.Head <> LadderCount.Head Then
                            MatchCounter = False
                        End If
                End Select

                ' A pane is standard only when both counts matched and no other test failed.
                MatchCounter = NumHighMatch And NumbWideMatch And MatchCounter

                If MatchCounter = True Then
                    ' The answer is looked up by "Yes" or "No", so the Standard question must
                    ' offer both.
                    dlo.Questions("Standard").CurrentAnswer = _
                    dlo.Questions("Standard").Answers("Yes")
                Else
                    dlo.Questions("Standard").CurrentAnswer = _
                    dlo.Questions("Standard").Answers("No")
                End If
                ' Keeps the index passed to GetStandardNum in step with the glass order.
                DOCounter += 1
            Next


        End If

        '***************************************************************************************
        'Call Sub if ReorderGlass needs to make sure Joinery is reset if glass counter has changed
        'Issue 180
        '***************************************************************************************
        JoineryI = Me.GetPatternJoineryType(Nothing)
        ' Runs after the joinery is read without a pane, so the reorder uses the pattern-level
        ' settings rather than those of the last pane drawn.
        If JoineryI.ReorderGlass = True Then ReorderGlass(True)

        'GP RULE
        'GP5 If Specific DO is Locked Make all Locked
        'STK6017
        For Each dlo In glass
            ' Every Typical pane gets its "Bring Horizontal Bars Through" question locked, even
            ' when no grille application is set.
            If Not dlo Is Nothing AndAlso InStr(dlo.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                Dim q1 As Question = dlo.Questions("Bring Horizontal Bars Through")
                q1.Locked = True
            End If
        Next

    End Sub
End Class
