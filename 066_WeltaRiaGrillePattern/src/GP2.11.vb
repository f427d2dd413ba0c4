' Works out how many radius (arch) lites and rectangle lites a glass's grille pattern makes, so
' the glass can be priced, and stores the counts in hidden questions on the glass. CalcNumLites
' first calls GetLadderCount to get a ladder count for each side. It then walks the glass's
' composite segments as a closed ring, adding each segment's lites to the arch total or the
' rectangle total. After the ring it applies corrections for support bars, spokes, half rounds,
' split sill bars and Frank patterns. The other helpers build position labels for the glasses of a
' unit, put those labels in front of question display names, compare glasses by reference and
' check for a surround. Support and pattern settings come from the JoineryI member, which
' CalcNumLites, GetLadderCount and GetGlassDescription all read.
Imports WeltaRia.WindowType
Imports ZALDETIA.Framework.Model
Imports WeltaRia.GlassSchedule
Imports System.Math

Partial Public Class GP2
    Inherits clsGrillePattern

    ''' <summary>
    ''' Sets the "Number of Lites", "Number of Rectangle Lites" and "Number of Radius Lites" answers
    ''' on oglass. Support bar type, spoke purpose, split sill and Frank settings come from
    ''' JoineryI. Sill support and per-side bar purpose come from TempJoinery. ArchLites and
    ''' RectLites accumulate across all segments and corrections; LadderLites is their sum.
    ''' </summary>
    Private Sub CalcNumLites(ByVal oglass As Glass, ByRef TempJoinery As JoineryInfo)
        'Must determine number of lites in a glass to properly calc pricing
        '11/27/07; Modified process to use CompSegment array insead of LadderList collection.
        Dim NoSupportPrice As Boolean
        Dim orientationChangePrice As Boolean
        Dim ArchPrice As Boolean
        Dim NumWide As Integer
        Dim NumHigh As Integer
        Dim GlassWide As Integer
        Dim GlassHigh As Integer
        Dim LadderSegCount As LadderSegs
        Dim CompSegs() As CompSegment
        Dim SegType As WindowTypes
        Dim tmpQuestion As Question
        Dim GlassSegList As SegmentList

        Dim Lites As Integer
        Dim RectLites As Integer
        Dim ArchLites As Integer
        Dim LadderLites As Integer

        Dim CurrentSeg As CompSegment
        Dim previousSeg As CompSegment
        Dim NextSeg As CompSegment
        Dim PrevSegLadderCount As Integer
        Dim i As Integer
        Dim TempLadderCount As Integer
        Dim HeadLadderCount As Integer
        Dim RightLadderCount As Integer
        Dim LeftLadderCount As Integer
        Dim CheckBars As Boolean

        Dim SupportType As SupportBarsValid

        ' The support type is decided from JoineryI, not TempJoinery, so the two joinery objects
        ' can both affect one count.
        SupportType = GetsupportBarType(oglass, JoineryI)
        SegType = oglass.GlassShape

        ' Must run before the segment loop, because NumWide, NumHigh and the support-bar products
        ' all read the per-side counts that this call fills in.
        Call GetLadderCount(oglass, LadderSegCount)
        GlassSegList = oglass.GlassSegments

        CompSegs = GetCompSegments(GlassSegList, oglass.GlassShape, oglass.GlassFacing)

        ' The per-segment flags and per-side support counts are cleared at the top of each pass.
        ' Lites is recomputed for each segment, while ArchLites and RectLites keep growing across
        ' passes.
        For i = 0 To UBound(CompSegs)
            ArchPrice = False
            NoSupportPrice = False
            TempLadderCount = 0
            HeadLadderCount = 0
            RightLadderCount = 0
            LeftLadderCount = 0

            CurrentSeg = CompSegs(i)
            ' The last segment pairs with the first, so the corner where the ring closes is
            ' counted like every other corner.
            If i < UBound(CompSegs) Then
                NextSeg = CompSegs(i + 1)
            Else
                NextSeg = CompSegs(0)
            End If


            ' previousSeg is Nothing on the first pass, so the first segment never starts with
            ' NoSupportPrice set.
            If Not (IsNothing(previousSeg)) AndAlso Not (IsNothing(previousSeg.Seg)) Then
                If previousSeg.Seg.SegmentType = SegmentTypes.Arch1 Then
                    NoSupportPrice = True
                End If
            End If

            If Not (IsNothing(CurrentSeg)) AndAlso Not (IsNothing(NextSeg)) Then
                If Not (IsNothing(CurrentSeg.Seg)) AndAlso Not (IsNothing(NextSeg.Seg)) Then
                    ' A segment is billed as arch when either end of its corner touches an Arch1
                    ' segment.
                    If (CurrentSeg.Seg.SegmentType = SegmentTypes.Arch1 Or NextSeg.Seg.SegmentType = SegmentTypes.Arch1) Then
                        ArchPrice = True
                    End If
                End If
            End If

            ' Shape-specific overrides clear the arch and no-support flags at chosen corners, so
            ' those corners are billed as rectangle lites.
            Select Case SegType
                Case WindowTypes.VerticalSplitCircleTop, WindowTypes.HalfCircle
                    NoSupportPrice = False
                    Select Case CurrentSeg.Orientation
                        Case CSOrientation.LeftSide
                            Select Case NextSeg.Orientation
                                Case CSOrientation.Head
                                    ArchPrice = False
                            End Select
                    End Select

                Case WindowTypes.Vault
                    ' The Vault rules branch on window.Facing, while the composite segments were
                    ' built from oglass.GlassFacing.
                    Select Case window.Facing
                        Case FacingTypes.Out
                            Select Case CurrentSeg.Orientation
                                Case CSOrientation.LeftSide
                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.Head
                                            NoSupportPrice = False
                                            ArchPrice = False
                                    End Select
                                Case CSOrientation.Head
                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.RightSide
                                    End Select
                            End Select
                        Case FacingTypes.InSwing
                            Select Case CurrentSeg.Orientation
                                Case CSOrientation.RightSide
                                    NoSupportPrice = False
                                    ArchPrice = False
                                Case CSOrientation.Head
                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.RightSide
                                    End Select
                            End Select
                    End Select
            End Select
            ' NumWide is the ladder count of the side this segment lies on; any orientation not
            ' listed counts as 1.
            Select Case CurrentSeg.Orientation
                Case CSOrientation.Head, CSOrientation.OctagonHead, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    NumWide = LadderSegCount.Head
                Case CSOrientation.RightSide
                    NumWide = LadderSegCount.RightSide
                Case CSOrientation.LeftSide
                    NumWide = LadderSegCount.LeftSide
                Case CSOrientation.Sill
                    NumWide = LadderSegCount.Sill
                Case Else
                    NumWide = 1
            End Select

            ' NumHigh is taken the same way from the next segment, so NumWide and NumHigh together
            ' describe the corner between the two segments.
            Select Case NextSeg.Orientation
                Case CSOrientation.Head, CSOrientation.OctagonHead, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                    NumHigh = LadderSegCount.Head
                Case CSOrientation.RightSide
                    NumHigh = LadderSegCount.RightSide
                Case CSOrientation.LeftSide
                    NumHigh = LadderSegCount.LeftSide
                Case CSOrientation.Sill
                    NumHigh = LadderSegCount.Sill
                Case Else
                    NumHigh = 1
            End Select
            ' Half rounds and quarter rounds get no ladder lites from segments; they get one arch
            ' lite later instead.
            Select Case oglass.GlassShape
                Case WindowTypes.HalfRound, WindowTypes.QuaterRound
                    NumWide = 0
                    NumHigh = 0
            End Select

            Lites = NumWide
            orientationChangePrice = True
            ' orientationChangePrice is cleared at the corners where these shapes turn from a side
            ' into the head, so those corners add no NumWide × NumHigh cross term.
            Select Case SegType
                Case WindowTypes.VerticalSplitCircleTop, WindowTypes.HalfCircle
                    Select Case CurrentSeg.Orientation
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                            Select Case NextSeg.Orientation
                                Case CSOrientation.Head
                                    orientationChangePrice = False
                            End Select
                        Case CSOrientation.Head
                            Select Case NextSeg.Orientation
                                Case CSOrientation.LeftSide, CSOrientation.RightSide
                                    orientationChangePrice = False
                            End Select
                    End Select
                Case WindowTypes.Vault
                    Select Case window.Facing
                        Case FacingTypes.Out
                            Select Case CurrentSeg.Orientation
                                Case CSOrientation.Head
                                Case CSOrientation.LeftSide

                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.Head
                                            orientationChangePrice = False
                                    End Select
                            End Select
                        Case FacingTypes.InSwing
                            Select Case CurrentSeg.Orientation
                                Case CSOrientation.RightSide
                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.Head
                                            orientationChangePrice = False
                                    End Select
                                Case CSOrientation.Head
                                    Select Case NextSeg.Orientation
                                        Case CSOrientation.RightSide
                                            orientationChangePrice = False
                                    End Select
                            End Select
                    End Select
                Case WindowTypes.HalfRound, WindowTypes.QuaterRound
                    orientationChangePrice = False
            End Select

            ' Example: Head ladder count 2 and next segment RightSide count 3 gives Lites = 2 + 2
            ' × 3 = 8.
            If orientationChangePrice Then
                Lites = Lites + NumWide * NumHigh
            End If

            ' After an Arch1 segment, this segment's NumWide lites are moved out of Lites and into
            ' the arch total. That happens whichever bucket the rest of Lites lands in.
            If NoSupportPrice Then
                PrevSegLadderCount = NumWide
                Lites = Lites - PrevSegLadderCount
                ArchLites = ArchLites + PrevSegLadderCount

            End If

            ' Adds lites for support bars along this side, scaled by the Number Wide (sill, head)
            ' or Number High (sides) answer. Nothing is added when that question is missing.
            Select Case CurrentSeg.Orientation
                Case CSOrientation.Sill
                    tmpQuestion = oglass.Questions("Number Wide")
                    If Not (IsNothing(tmpQuestion)) Then

                        ' With sill support, the sill adds only its ladder count and ignores
                        ' Number Wide and the support type.
                        If TempJoinery.SillSupport Then
                            TempLadderCount = (1 * LadderSegCount.Sill)

                        Else
                            Select Case SupportType

                                Case SupportBarsValid.FullSupports, SupportBarsValid.MidBarSupport, SupportBarsValid.StubSupports, SupportBarsValid.OptionalSupports
                                    Select Case TempJoinery.SupportBarPurpose

                                        Case SupportBarOrientations.AllComponents, SupportBarOrientations.HorizontalComponentsOnly
                                            ' Example: Number Wide 3 and Sill ladder 2 add CInt(3
                                            ' × 2) = 6. CInt rounds half values to the nearest
                                            ' even integer.
                                            TempLadderCount = TempLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.Sill)
                                        Case SupportBarOrientations.SillOnly, SupportBarOrientations.SillAndSides
                                            TempLadderCount = TempLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.Sill)
                                    End Select
                            End Select


                        End If

                        Lites = Lites + TempLadderCount
                    End If

                Case CSOrientation.Head
                    tmpQuestion = oglass.Questions("Number Wide")
                    If Not (IsNothing(tmpQuestion)) Then
                        Select Case SupportType
                            Case SupportBarsValid.FullSupports, SupportBarsValid.MidBarSupport, SupportBarsValid.StubSupports, SupportBarsValid.OptionalSupports
                                Select Case TempJoinery.SupportBarPurpose

                                    Case SupportBarOrientations.AllComponents, SupportBarOrientations.HorizontalComponentsOnly
                                        ' HeadLadderCount is reset at the start of each segment, so
                                        ' each Head segment adds just its own share.
                                        ' TempLadderCount, RightLadderCount and LeftLadderCount
                                        ' behave the same way.
                                        HeadLadderCount = HeadLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.Head)
                                    Case SupportBarOrientations.Headonly
                                        HeadLadderCount = HeadLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.Head)
                                End Select
                        End Select

                        Lites = Lites + HeadLadderCount
                    End If

                Case CSOrientation.RightSide
                    tmpQuestion = oglass.Questions("Number High")
                    If Not (IsNothing(tmpQuestion)) Then
                        Select Case SupportType
                            Case SupportBarsValid.FullSupports, SupportBarsValid.MidBarSupport, SupportBarsValid.StubSupports, SupportBarsValid.OptionalSupports
                                Select Case TempJoinery.SupportBarPurpose

                                    ' The sides count support lites only for purposes that include
                                    ' vertical bars, including SillAndSides.
                                    Case SupportBarOrientations.AllComponents, SupportBarOrientations.VerticalComponentsOnly, SupportBarOrientations.SillAndSides
                                        RightLadderCount = RightLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.RightSide)
                                End Select
                        End Select

                        Lites = Lites + RightLadderCount
                    End If


                Case CSOrientation.LeftSide
                    tmpQuestion = oglass.Questions("Number High")
                    If Not (IsNothing(tmpQuestion)) Then

                        Select Case SupportType
                            Case SupportBarsValid.FullSupports, SupportBarsValid.MidBarSupport, SupportBarsValid.StubSupports, SupportBarsValid.OptionalSupports
                                Select Case TempJoinery.SupportBarPurpose

                                    Case SupportBarOrientations.AllComponents, SupportBarOrientations.VerticalComponentsOnly, SupportBarOrientations.SillAndSides
                                        LeftLadderCount = LeftLadderCount + CInt(tmpQuestion.CurrentFloatValue * LadderSegCount.LeftSide)

                                End Select
                        End Select


                        Lites = Lites + LeftLadderCount
                    End If
            End Select

            ' All of this segment's remaining Lites go into one bucket, chosen by ArchPrice.
            If ArchPrice Then
                ArchLites = ArchLites + Lites
            Else
                RectLites = RectLites + Lites
            End If

            ' Stored so the next pass can check whether it follows an Arch1 segment.
            previousSeg = CurrentSeg
        Next


        ' Corrections for support bars when any arch lites were counted; otherwise the Else branch
        ' prices the bars as a rectangle grid.
        If ArchLites > 0 Then
            Select Case SupportType
                Case SupportBarsValid.FullSupports, SupportBarsValid.OptionalSupports, SupportBarsValid.MidBarSupport
                    CheckBars = True
                    If CheckBars Then
                        GlassWide = oglass.Questions("Number Wide").CurrentFloatValue
                        GlassHigh = oglass.Questions("Number High").CurrentFloatValue
                        ' Only parity matters here: an odd Number Wide or Number High becomes 2
                        ' and an even one becomes 1 after the next two lines.
                        If GlassWide Mod 2 = 1 Then
                            GlassWide = 2
                        Else
                            GlassWide = 0
                        End If
                        If GlassHigh Mod 2 = 1 Then
                            GlassHigh = 2
                        Else
                            GlassHigh = 0
                        End If
                        If GlassWide = 0 Then GlassWide = 1
                        If GlassHigh = 0 Then GlassHigh = 1
                        ' Example: Wide 3 (→2) and High 4 (→1) give 2 pieces. ArchLites gains 1,
                        ' and since GlassHigh is 1 it gains the other 1 too. With both odd, 4
                        ' pieces split 2 arch and 2 rectangle.
                        If GlassWide > 1 Or GlassHigh > 1 Then
                            ' this is pieces per glass
                            TempLadderCount = GlassWide * GlassHigh

                            ArchLites += TempLadderCount / 2

                            If GlassHigh > 1 Then
                                RectLites += TempLadderCount / 2
                            Else
                                ArchLites += TempLadderCount / 2

                            End If

                        Else
                            ArchLites += 1
                        End If
                    End If
                ' Stub supports and types with no supports add a single arch lite.
                Case Else
                    ArchLites += 1
            End Select
        Else
            ' With no arch lites, half rounds and quarter rounds add nothing here, and other
            ' shapes price the support grid as rectangle lites.
            Select Case oglass.GlassShape
                Case WindowTypes.HalfRound, WindowTypes.QuaterRound
                    ' No support bar price for HalfRounds
                Case Else
                    ' And binds tighter than Or here, so FullSupports passes on its own, while
                    ' OptionalSupports also needs the "Full Support" answer.
                    If SupportType = SupportBarsValid.FullSupports Or SupportType = SupportBarsValid.OptionalSupports And (oglass.Questions("Support Bars").CurrentAnswer.BackendName = "Full Support") Then
                        ' Example: Number High 2 and Number Wide 3 add (2 + 1) × (3 + 1) = 12
                        ' rectangle lites.
                        RectLites += (oglass.Questions("Number High").CurrentFloatValue + 1) * (oglass.Questions("Number Wide").CurrentFloatValue + 1)
                    Else
                        RectLites += 1
                    End If
            End Select
        End If



        ' Spokes add arch lites; this step is skipped when the glass has no "Number of Spokes"
        ' question.
        tmpQuestion = oglass.Questions("Number of Spokes")

        ' GlassWide and GlassHigh are refreshed only from visible questions. A hidden question
        ' leaves the value set earlier in this method, which may be the 1 or 2 parity value or 0.
        If oglass.Questions("Number Wide").Visible Then
            GlassWide = oglass.Questions("Number Wide").CurrentFloatValue
        End If

        If oglass.Questions("Number High").Visible Then
            GlassHigh = oglass.Questions("Number High").CurrentFloatValue
        End If
        If Not (IsNothing(tmpQuestion)) Then
            i = tmpQuestion.CurrentFloatValue
            ' Example: 4 spokes with a Head ladder count of 2 add 8 arch lites.
            ArchLites = ArchLites + (i * LadderSegCount.Head)

            Select Case oglass.GlassShape
                Case WindowTypes.CathedralTransom
                    Select Case SupportType
                        Case SupportBarsValid.MidBarSupport
                            ' TempLadderCount is reused as the loop counter. The test matches only
                            ' the middle spoke, and only when the spoke count is odd. For 5
                            ' spokes, Fix(5 / 2) = 2, so the third pass adds one lite.
                            For TempLadderCount = 1 To i
                                If TempLadderCount - 1 = Fix(i / 2) And (i Mod 2) <> 0 Then
                                    ArchLites += 1
                                End If
                            Next
                    End Select

                Case WindowTypes.TraperzoidArchTop, WindowTypes.VerticalSplitCircleTop, WindowTypes.VerticalSplitSemiCircle, WindowTypes.VerticalSplitTopQuarterRound
                    Select Case JoineryI.SupportBarPurpose
                        Case SupportBarOrientations.AllComponents, SupportBarOrientations.Headonly, SupportBarOrientations.HorizontalComponentsOnly
                            ' Same middle-spoke test, but here the lite is taken away, and only
                            ' when GlassWide is odd.
                            For TempLadderCount = 1 To i
                                If TempLadderCount - 1 = Fix(i / 2) And (i Mod 2) <> 0 Then
                                    If GlassWide Mod 2 = 1 Then
                                        ArchLites += -1
                                    End If
                                End If

                            Next
                    End Select
            End Select
        End If

        ' The single arch lite for half rounds and quarter rounds, whose segment lites were zeroed
        ' in the loop.
        Select Case oglass.GlassShape
            Case WindowTypes.HalfRound, WindowTypes.QuaterRound
                ArchLites += 1
        End Select


        ' A split sill bar removes one arch lite.
        If JoineryI.SplitSillBar Then
            ArchLites += -1
        End If

        ' Frank patterns add fixed lites. When arch lites exist, one of them goes to the arch
        ' total and the rest to rectangles; otherwise all of them are rectangle lites.
        If JoineryI.PatternType = PatternTypes.Frank Then
            Select Case JoineryI.FrankSettings.StandardFrankType
                ' LitePattern12 adds 3 lites (1 arch and 2 rectangle, or 3 rectangle), plus 2
                ' rectangle lites for a full horizontal bar.
                Case FLWType.LitePattern12
                    If ArchLites > 0 Then
                        ArchLites = ArchLites + 1
                        RectLites = RectLites + 2
                    Else
                        RectLites = RectLites + 3
                    End If
                    If oglass.Questions("Full Horizontal Bar").CurrentStringValue = "Yes" Then
                        RectLites = RectLites + 2
                    End If
                Case FLWType.LitePattern14
                    If ArchLites > 0 Then
                        ArchLites = ArchLites + 1
                        RectLites = RectLites + 4
                    Else
                        RectLites = RectLites + 5
                    End If
                Case FLWType.Custom
                    ' Custom uses Number Wide + 1 columns. Example: Number Wide 2 with arches adds
                    ' 3 arch and 3 rectangle lites; without arches it adds 6 rectangle lites.
                    GlassWide = oglass.Questions("Number Wide").CurrentFloatValue
                    If ArchLites > 0 Then
                        ArchLites = ArchLites + (GlassWide + 1)
                        RectLites = RectLites + (GlassWide + 1)
                    Else
                        RectLites = RectLites + ((GlassWide + 1) * 2)
                    End If
                    If oglass.Questions("Full Horizontal Bar").CurrentStringValue = "Yes" Then
                        RectLites = RectLites + 2
                    End If
                    If oglass.Questions("Full Vertical Bar").CurrentStringValue = "Yes" Then
                        RectLites = RectLites + (GlassWide + 1)
                        ' With no sill ladder, the full vertical bar adds one lite fewer.
                        If LadderSegCount.Sill = 0 Then
                            RectLites = RectLites - 1
                        End If
                    End If
            End Select

        End If


        'Total up the lites.
        LadderLites = ArchLites + RectLites

        ' Any failure while writing the answers, such as a missing question, is swallowed, so the
        ' counts stay unset and no error reaches the caller.
        Try
            oglass.Questions("Number of Lites").CurrentFloatValue = LadderLites
            oglass.Questions("Number of Rectangle Lites").CurrentFloatValue = RectLites
            oglass.Questions("Number of Radius Lites").CurrentFloatValue = ArchLites
            oglass.Questions("Number of Rectangle Lites").Visible = False
            oglass.Questions("Number of Radius Lites").Visible = False
            oglass.Questions("Number of Lites").Visible = False
            ' The three counts stay hidden unless DebugMode is on, in which case they are shown.
            If DebugMode = True Then
                oglass.Questions("Number of Rectangle Lites").Visible = DebugMode
                oglass.Questions("Number of Radius Lites").Visible = DebugMode
                oglass.Questions("Number of Lites").Visible = DebugMode
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Fills ladders with a count for each side (Head, Sill, LeftSide, RightSide) and LadderCount.
    ''' It does this by searching the Horizontal Bars and Vertical Bars answers for "Top", "Bottom",
    ''' "Center", "Left" and "Right". Because these are substring matches, one answer can turn on
    ''' more than one side.
    ''' </summary>
    Private Sub GetLadderCount(ByVal oglass As Glass, ByRef ladders As LadderSegs)
        Dim VertBarType As String
        Dim HorizBarType As String

        VertBarType = oglass.Questions("Vertical Bars").CurrentStringValue
        HorizBarType = oglass.Questions("Horizontal Bars").CurrentStringValue


        ' Falls back to 1 when the "Ladder Count" question is missing or cannot be read.
        Try
            ladders.LadderCount = oglass.Questions("Ladder Count").CurrentFloatValue
        Catch
            ladders.LadderCount = 1
        End Try

        Dim HorizontalBars As Integer
        Dim VerticalBars As Integer

        ' The Ladder pattern reads a separate question for each side and sets only the sides named
        ' in the answers. Other fields keep the values the caller's LadderSegs already held.
        Select Case JoineryI.PatternType
            Case PatternTypes.Ladder
                If (InStr(HorizBarType, "Top")) > 0 Then
                    ladders.Head = oglass.Questions("Ladder Count Head").CurrentFloatValue
                End If
                If (InStr(HorizBarType, "Bottom")) > 0 Then
                    ladders.Sill = oglass.Questions("Ladder Count Sill").CurrentFloatValue
                End If
                ' A center horizontal bar is counted on the sill, and a center vertical bar on the
                ' left side.
                If (InStr(HorizBarType, "Center")) > 0 Then
                    ladders.Sill = oglass.Questions("Ladder Count Sill").CurrentFloatValue
                End If
                If (InStr(VertBarType, "Left")) > 0 Then
                    ladders.LeftSide = oglass.Questions("Ladder Count Left").CurrentFloatValue
                End If
                If (InStr(VertBarType, "Right")) > 0 Then
                    ladders.RightSide = oglass.Questions("Ladder Count Right").CurrentFloatValue
                End If
                If (InStr(VertBarType, "Center")) > 0 Then
                    ladders.LeftSide = oglass.Questions("Ladder Count Left").CurrentFloatValue
                End If

            ' Other patterns give each named side the shared LadderCount and set unnamed sides to
            ' 0. A "Center" match then overrides Sill or LeftSide with LadderCount.
            Case Else
                If (InStr(HorizBarType, "Top")) > 0 Then
                    ladders.Head = ladders.LadderCount
                Else
                    ladders.Head = 0
                End If
                If (InStr(HorizBarType, "Bottom")) > 0 Then
                    ladders.Sill = ladders.LadderCount
                Else
                    ladders.Sill = 0
                End If
                If (InStr(HorizBarType, "Center")) > 0 Then
                    ladders.Sill = ladders.LadderCount
                End If
                If (InStr(VertBarType, "Left")) > 0 Then
                    ladders.LeftSide = ladders.LadderCount
                Else
                    ladders.LeftSide = 0
                End If
                If (InStr(VertBarType, "Right")) > 0 Then
                    ladders.RightSide = ladders.LadderCount
                Else
                    ladders.RightSide = 0
                End If
                If (InStr(VertBarType, "Center")) > 0 Then
                    ladders.LeftSide = ladders.LadderCount
                End If
                If JoineryI.PatternType <> PatternTypes.Frank Then
                    If Not (JoineryI.SupportBarsValid = SupportBarsValid.StubSupports Or JoineryI.SupportBarsValid = SupportBarsValid.FullSupports Or JoineryI.SupportBarsValid = SupportBarsValid.OptionalSupports Or JoineryI.SupportBarsValid = SupportBarsValid.MidBarSupport) And Not JoineryI.SillSupport Then

                        If ladders.LeftSide > 0 Or ladders.RightSide > 0 Then
                            VerticalBars = ladders.LeftSide + ladders.RightSide + 1

                        End If

                        If ladders.Sill > 0 Or ladders.Head > 0 Then
                            HorizontalBars = ladders.Sill + ladders.Head + 1


                        End If
                    End If
                End If

        End Select


    End Sub
    ''' <summary>
    ''' Returns a label such as "Lower", "Left" or "DLO 3" for oglass, based on how many glasses the
    ''' unit has and where they sit. When no branch matches, the String result is Nothing.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow) As String

        Dim i As Integer
        i = 1
        Dim GlassCount As Integer

        ' The reordered list replaces only this method's ByVal copy of the reference; the caller's
        ' variable still points to the original list.
        If JoineryI.ReorderGlass = True Then
            FullGlassList = ReorderGlass(FullGlassList, True)
        End If
        ' i is the 1-based position of oglass in the list, found by reference. If oglass is not in
        ' the list, i ends at Count + 1.
        For Each tmpglass As Glass In FullGlassList
            If GlassCompare(oglass, tmpglass) = True Then Exit For
            i = i + 1
        Next

        GlassCount = FullGlassList.Count

        ' Only counts of 1 to 4 use geometry or fixed names; larger units fall back to numbered
        ' "DLO" labels.
        Select Case GlassCount
            Case 1
                ' no description requires
            Case 2
                ' Example: glass 0 at DOStartY 0 with DOHeight 40 has its midpoint at 20, which is
                ' below glass 1's DOStartY of 40. So glass 0 is "Lower" and glass 1 is "Upper". If
                ' the glasses overlap vertically, their X positions are compared instead.
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                    If GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                        GetGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                        GetGlassDescription = "Upper"
                    End If
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                    If GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                        GetGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                        GetGlassDescription = "Upper"
                    End If
                ElseIf FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                    If GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                        GetGlassDescription = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                        GetGlassDescription = "Right"
                    End If
                Else
                    ' When neither axis separates the two glasses, neither branch assigns, and the
                    ' result stays Nothing.
                    If FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                        If GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                            GetGlassDescription = "Left"
                        ElseIf GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                            GetGlassDescription = "Right"
                        End If
                    End If
                End If
            ' Only glasses 0 and 1 decide the layout. If they sit side by side, all three are
            ' labelled left to right, or right to left when glass 1 is left of glass 0. Otherwise
            ' they are labelled Lower, Center and Upper in list order.
            Case 3
                Dim VerticalDesc As Boolean
                Dim RightToLeft As Boolean = False
                VerticalDesc = False
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                    ' Not vertical.
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                    ' Not vertical
                Else
                    ' lower and middle DLO questions are on the same plane, so the orientation is vertical if the glasses also lay on the same plane
                    If FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                        ' glasses are on same plane: vertical
                        VerticalDesc = True
                    ElseIf FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                        ' glasses are on same plane: vertical
                        VerticalDesc = True
                        RightToLeft = True
                    End If
                End If

                If VerticalDesc = True Then

                    If GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                        GetGlassDescription = IIf(RightToLeft, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                        GetGlassDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) = True Then
                        GetGlassDescription = IIf(RightToLeft, "Left", "Right")
                    End If

                Else
                    If GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                        GetGlassDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                        GetGlassDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) = True Then
                        GetGlassDescription = "Upper"
                    End If
                End If
            ' Four glasses are named by list position alone, with no geometry check, so the list
            ' order must already run from left to right.
            Case 4
                If GlassCompare(oglass, FullGlassList.Item(0)) = True Then
                    GetGlassDescription = "Left"
                ElseIf GlassCompare(oglass, FullGlassList.Item(1)) = True Then
                    GetGlassDescription = "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(2)) = True Then
                    GetGlassDescription = "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(3)) = True Then
                    GetGlassDescription = "Right"
                End If

            ' Example: the fifth glass of six is labelled "DLO 5".
            Case Else
                GetGlassDescription = "DLO " & i
        End Select

    End Function
    ''' <summary>
    ''' Puts GlassDescription in front of the display names of five grille questions, for example
    ''' "Number Wide" becomes "Lower Number Wide".
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)

        Dim OriginalDisplayName As String
        Dim tmpQuestion As Question
        Dim QuestionNames() As String
        Dim EmptyNames() As String
        Dim CurQuestion As String


        QuestionNames = Split("Grille Division Type,Number Wide,Number High,Horizontal Bars,Vertical Bars", ",")
        EmptyNames = Split("", ",")
        ' Trims the description and adds one trailing space as the separator. A description made
        ' only of spaces becomes a single space.
        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription = GlassDescription + " "
        End If
        ' With an empty description and qVisible true, the display names are reset to the plain
        ' backend names.
        If Len(GlassDescription) > 0 Or qVisible Then
            For Each CurQuestion In QuestionNames
                tmpQuestion = oGlass.Questions(CurQuestion)
                If Not IsNothing(tmpQuestion) Then
                    ' The prefix is built on BackendName, not on the current DisplayName, so
                    ' repeated calls replace the label instead of stacking labels.
                    OriginalDisplayName = tmpQuestion.BackendName
                    tmpQuestion.DisplayName = GlassDescription & OriginalDisplayName
                End If
            Next
        End If
        For Each CurQuestion In EmptyNames
            tmpQuestion = oGlass.Questions(CurQuestion)
            If Not IsNothing(tmpQuestion) Then
                tmpQuestion.Visible = qVisible

            End If
        Next

    End Sub

    ''' <summary>
    ''' Compares by object identity, so two distinct Glass objects with identical data are not
    ''' equal. GetGlassDescription relies on this to find the glass's own position.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        GlassCompare = False
        If Glass1 Is Glass2 Then
            GlassCompare = True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the interior, exterior or internal grilles have a surround, and the
    ''' Boolean default False otherwise. The parameter shadows the JoineryI member, so only the
    ''' argument is checked.
    ''' </summary>
    Private Function UnitHasSurround(ByRef JoineryI As JoineryInfo) As Boolean
        If JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If
        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If
        If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then
            UnitHasSurround = True
        End If

    End Function

End Class
