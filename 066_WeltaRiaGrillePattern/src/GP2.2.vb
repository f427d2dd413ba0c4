' Works out where ladder-style grille bars sit along each edge of a glass pane, and builds the
' inner outline used to draw a pane at cut length. GetOffsets first reads the pane's
' daylight-opening answers as four edge gaps. It may then replace those gaps with distances
' measured from horizontal or vertical bars brought through from earlier panes. Finally it turns
' the gaps, bar spacing and bar thickness into head, sill, left and right offset arrays plus
' support bar positions. Along the way it can write the Grille Bar Spacing answer and change
' muntin bars' DrawStartY. GetCutLengthGlass builds surround bars with DrawSurround and, from the
' outline that call leaves in its segment list, a new Glass whose daylight opening matches that
' outline.
Imports System.Math
Imports ZALDETIA.Utilities.GlobalRoutines
Imports ZALDETIA.Utilities.Graphics
Imports ZALDETIA.SunGraphicsService
Imports ZALDETIA.Interface
Imports ZALDETIA.Interface.Constants
Imports ZALDETIA.ClassLibrary

Partial Public Class GP2
        Inherits clsGrillePattern
        
#Region " Member Variables "

#End Region

#Region " Functions and Calls "

#Region " Helper Functions and Calls "

    ''' <summary>
    ''' Fills Offsets with one array per edge, each sized by the matching Ladders count, and fills
    ''' SupportBarLoc with the X positions of vertical bars brought through on side-gable shapes.
    ''' Inside, SpaceAtTop holds the left-edge gap, SideOffset the right-edge gap, CLO_SpaceAtTop
    ''' the head gap and SpaceAtBottom the sill gap. These are seeded from question answers,
    ''' possibly replaced by measurements from earlier panes, and possibly forced to match before
    ''' the arrays are built.
    ''' </summary>
    Private Sub GetOffsets( _
    ByVal oglass As Glass, _
    ByVal DLOSegList As SegmentList, _
    ByVal Ladders As GP2.LadderSegs, _
    ByVal DivStartPoint As GP2.DivisionStartPointEnum, _
    ByVal divEndPoint As GP2.DivisionType, _
    ByRef Offsets As GP2.Offsets, _
    ByRef SupportBarLoc() As Double)

        Dim i As Integer

        Dim SandwichHeight, SandwichWidth As Single
        Dim GlassHeight As Single
        Dim GlassWidth As Single, StartY As Single, StartX As Single
        ' PrevBarsBroughtThroughBottom collects the Y positions of earlier panes' horizontal bars
        ' and is sorted low to high before the gaps are measured from it.
        Dim PrevBarsBroughtThroughBottom() As Single, GBCenter As Single
        Dim HeadOffset() As Single, SillOffset() As Single, BarThickness As Single
        Dim LeftOffset() As Single, RightOffset() As Single
        Dim BarSpacing As Single, RadiusSegOnDLO As RadiusSegment
        Dim SpaceAtTop As Single = 0, SpaceAtBottom As Single = 0, CLO_SpaceAtTop As Single
        Dim SideOffset As Single
        Dim HGBList As GrilleBarList, VGBList As GrilleBarList
        Dim SmallestBarSpacingTop As Single, SmallestBarSpacingBottom As Single
        Dim NumUpperHBar As Integer = 0, NumLowerHBar As Integer = 0, GrilleBarListTop As GrilleBarList
        Dim GrilleBarListBottom As GrilleBarList
        Dim BarArraytoSort() As Single
        Dim SuppPosition As Integer, UB As Integer, SuppCntr As Integer
        Dim CntrPlcmt, StartXOffset As Single
        Dim VertBarOffsetFromRight As Single
        Dim MatchOffsets As Boolean
        Dim glss As Glass
        Dim brthru As Boolean 'Bring Horizontal Bars Through
        Dim vBarVis As Boolean 'Is the 'Bring Vertical Bars Through' question visible?
        ' offst adds JoineryI.upperGlassVertOffset to the left and right gaps when the pane is the
        ' upper one of a two-pane window.
        Dim offst As Boolean = False
        Dim otherglss As Glass

        Dim VligntWdth As Single
        Dim HligntHt As Single

        If window.glass.Count = 2 Then
            glss = window.glass(0)
            otherglss = window.glass(1)
            ' Is compares object references, so only the second glass in the window can qualify.
            ' It must also sit above the first, or below it with JoineryI.ReorderGlass set.
            If oglass Is otherglss And (oglass.StartY > glss.StartY Or (oglass.StartY < glss.StartY And JoineryI.ReorderGlass)) Then
                offst = True
            End If
        End If
        BarThickness = Grilleapp.BarThickness

        ' SandwichWidth, VertBarOffsetFromRight, SandwichHeight and VligntWdth are read after
        ' these calls as the reference coordinates that earlier bars' positions are measured
        ' against.
        GetDOWidth(oglass, window, SandwichWidth, VertBarOffsetFromRight, JoineryI)
        GetDOHeight(oglass, window, SandwichHeight, VligntWdth, JoineryI)

        GlassHeight = oglass.Height
        StartY = oglass.StartY
        ' With Based_From_DaylightOpening the daylight-opening size replaces the glass size;
        ' GlassHeight and GlassWidth are used later only when centring the sill or left ladder.
        If DivStartPoint = GP2.DivisionStartPointEnum.Based_From_DaylightOpening Then
            GlassHeight = oglass.DOHeight
            StartY = oglass.DOStartY
        End If

        GlassWidth = oglass.Width
        StartX = oglass.StartX
        If DivStartPoint = GP2.DivisionStartPointEnum.Based_From_DaylightOpening Then
            GlassWidth = oglass.DOWidth
            StartX = oglass.DOStartX
        End If

        ' If the outline holds more than one arc, the last one found is kept.
        If Not IsNothing(DLOSegList) Then
            For Each seg As ISegment In DLOSegList
                If seg.SegmentType = SegmentTypes.Arc Then RadiusSegOnDLO = seg
            Next seg
        End If

        Dim VBars As String
        Dim HBars As String
        VBars = oglass.Questions("Vertical Bars").CurrentStringValue
        HBars = oglass.Questions("Horizontal Bars").CurrentStringValue
        ' For the listed gable, quadrant and quarter-circle shapes the head gap starts from the
        ' vertical-bar answer; every other shape takes it from the horizontal-bar answer.
        Select Case oglass.GlassShape
            Case WindowTypes.Gable_Side, WindowTypes.Quadrant_Bottom_Left, WindowTypes.Gable_End, WindowTypes.Quadrant_Top_Left_Hand, WindowTypes.Radius_Gable_Side, WindowTypes.Quarter_Circle_Bottom_Right, WindowTypes.Quarter_Circle_Bottom_Left, WindowTypes.Quarter_Circle_Top_Left, WindowTypes.Quadrant_Bottom_Right_Hand, WindowTypes.Quadrant_Top_Right
                CLO_SpaceAtTop = oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
            Case Else
                CLO_SpaceAtTop = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
        End Select
        ' The vertical-bar answer seeds both side gaps, and the horizontal-bar answer below seeds
        ' the sill gap.
        HligntHt = oglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
        If offst Then
            SpaceAtTop = HligntHt + JoineryI.upperGlassVertOffset
            SideOffset = HligntHt + JoineryI.upperGlassVertOffset
        Else
            SpaceAtTop = HligntHt
            SideOffset = HligntHt
        End If
        SpaceAtBottom = oglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue

        ' The question may not exist, so Nothing is checked before its properties are read; a
        ' hidden question counts as not bringing bars through.
        brthru = False
        If Not (oglass.Questions("Bring Horizontal Bars Through") Is Nothing) Then
            If (oglass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes") And (oglass.Questions("Bring Horizontal Bars Through").Visible = True) Then
                brthru = True
            End If
        End If

        If brthru Then

            ' A plain horizontal bar contributes its Y only if it touches at both ends, while a
            ' muntin always contributes.
            HGBList = GetPreviousHorizontalGrilleBars(oglass)
            ReDim PrevBarsBroughtThroughBottom(HGBList.Count - 1)
            i = 0
            For UB = 0 To (HGBList.Count - 1)
                If HGBList(UB).GrilleBarType = GrilleBarTypes.Horizontal Then
                    If HGBList(UB).StartTouch And HGBList(UB).EndTouch Then
                        ReDim Preserve PrevBarsBroughtThroughBottom(i)
                        PrevBarsBroughtThroughBottom(i) = HGBList(UB).DrawStartY
                        i += 1
                    End If
                ElseIf HGBList(UB).GrilleBarType = GrilleBarTypes.Horizontal_Muntin Then
                    ReDim Preserve PrevBarsBroughtThroughBottom(i)
                    ' For a muntin the higher end is taken and written back into the bar's
                    ' DrawStartY, so the bar object itself changes and the top/bottom split below
                    ' sees that higher end.
                    If HGBList(UB).DrawEndY > HGBList(UB).DrawStartY Then 'What we want here is the upper bar end, assuming that this is at a higher
                        HGBList(UB).DrawStartY = HGBList(UB).DrawEndY 'elevation than the lower one.
                    End If
                    PrevBarsBroughtThroughBottom(i) = HGBList(UB).DrawStartY
                    i += 1
                End If

            Next UB
            GrilleBarListTop = New GrilleBarList()
            GrilleBarListBottom = New GrilleBarList()

            ' Bars are split at the pane's mid-height after making each bar's Y relative to
            ' window.StartY; every bar in HGBList is split, whatever its type or touch state.
            GBCenter = oglass.StartY + (oglass.Height / 2)
            For Each Bar As GrilleBar In HGBList
                If (Bar.DrawStartY - window.StartY) <= GBCenter Then
                    NumLowerHBar += 1
                    GrilleBarListBottom.Add(Bar)
                ElseIf (Bar.DrawStartY - window.StartY) > GBCenter Then
                    NumUpperHBar += 1
                    GrilleBarListTop.Add(Bar)
                End If
            Next Bar

            ' Once sorted, element 0 is the lowest bar and the last element the highest, so the
            ' sill gap is measured from the lowest and the head gap from the highest.
            System.Array.Sort(PrevBarsBroughtThroughBottom)
            'IF ONLY ONE BAR IS BEING BROUGHT THROUGH, THEN THERE IS NO BAR SPACING 
            If NumLowerHBar > 0 Then
                ' Example: lowest bar at 12 with SandwichHeight 2 gives a sill gap of 10.
                SpaceAtBottom = PrevBarsBroughtThroughBottom(0) - SandwichHeight
            End If
            If NumUpperHBar > 0 Then
                ' The head gap runs from the highest bar up to SandwichHeight + VligntWdth. If
                ' that bar is a muntin and the outline has an arc, the arc radius minus the
                ' muntin's radius is used instead.
                CLO_SpaceAtTop = SandwichHeight + VligntWdth - PrevBarsBroughtThroughBottom(UBound(PrevBarsBroughtThroughBottom))
                For Each GrillBar As GrilleBar In GrilleBarListTop
                    If GrillBar.DrawStartY = PrevBarsBroughtThroughBottom(UBound(PrevBarsBroughtThroughBottom)) Then
                        If GrillBar.GrilleBarType = GrilleBarTypes.Horizontal_Muntin Then
                            If Not IsNothing(RadiusSegOnDLO) Then CLO_SpaceAtTop = RadiusSegOnDLO.Radius - GrillBar.Radius
                        End If
                    End If
                Next GrillBar
            End If

            ' Gaps are measured to bar centres, so DaylightOpening removes half a bar thickness
            ' from each measured gap, while CenterLine keeps them as measured.
            Select Case divEndPoint
                Case DivisionType.CenterLine
                Case DivisionType.DaylightOpening
                    If NumLowerHBar > 0 Then SpaceAtBottom = SpaceAtBottom - (BarThickness / 2)
                    If NumUpperHBar > 0 Then CLO_SpaceAtTop = CLO_SpaceAtTop - (BarThickness / 2)
            End Select


            ' Example: height 40, head gap 25, sill gap 8; the head gap exceeds 20 and the sill
            ' gap doesn't, so the head gap becomes 8.
            GBCenter = (oglass.Height / 2)
            'If the top of the glass is smaller than bottom,
            'then for display purposes, we want the top and bottom to match
            'the way the bar layout would normally look on the half of the HO
            'with the smaller space between the muntin and opening
            If CLO_SpaceAtTop > GBCenter Then
                If SpaceAtBottom < GBCenter Then CLO_SpaceAtTop = SpaceAtBottom
            ElseIf SpaceAtBottom > GBCenter Then
                If CLO_SpaceAtTop < GBCenter Then SpaceAtBottom = CLO_SpaceAtTop
            End If

            'Find Top Bar Spacing
            SmallestBarSpacingTop = 999
            ' 999 stands for "no spacing found". Only one half is measured: the upper list if it
            ' has two or more bars, otherwise the lower list, taking the smallest gap between
            ' neighbours in list order.
            SmallestBarSpacingBottom = 999
            If NumUpperHBar > 1 Then
                For SuppCntr = 0 To GrilleBarListTop.Count - 2
                    If Math.Abs(GrilleBarListTop(SuppCntr + 1).DrawStartY - GrilleBarListTop(SuppCntr).DrawStartY) < SmallestBarSpacingTop Then
                        SmallestBarSpacingTop = Math.Abs(GrilleBarListTop(SuppCntr + 1).DrawStartY - GrilleBarListTop(SuppCntr).DrawStartY)
                    End If
                Next SuppCntr
            ElseIf NumLowerHBar > 1 Then
                For SuppCntr = 0 To GrilleBarListBottom.Count - 2
                    If Math.Abs(GrilleBarListBottom(SuppCntr + 1).DrawStartY - GrilleBarListBottom(SuppCntr).DrawStartY) < SmallestBarSpacingBottom Then
                        SmallestBarSpacingBottom = Math.Abs(GrilleBarListBottom(SuppCntr + 1).DrawStartY - GrilleBarListBottom(SuppCntr).DrawStartY)
                    End If
                Next SuppCntr
            Else
                'Single Bar Being Pulled Through From First Glass, looking into third
            End If
            ' If neither half was measured, both stay 999 and BarSpacing keeps its default of
            ' zero. The thickness subtraction then makes it negative, so the answer isn't written.
            ' Example: upper bars at 10 and 14 with thickness 0.75 give 4 - 0.75 = 3.25.
            If SmallestBarSpacingBottom > SmallestBarSpacingTop Then
                BarSpacing = SmallestBarSpacingTop
            ElseIf SmallestBarSpacingTop > SmallestBarSpacingBottom Then
                BarSpacing = SmallestBarSpacingBottom
            Else
                'No Bar Spacing
            End If
            'Subtract out the bar thickness
            BarSpacing = BarSpacing - BarThickness
            ' Only these two pattern types take the measured spacing; for other patterns the
            ' Grille Bar Spacing answer keeps its value.
            Select Case JoineryI.PatternType
                Case PatternTypes.DblPrairie, PatternTypes.Ladder
                    If BarSpacing > 0 And BarSpacing < 99 Then 'Just set the bar question to the value.
                        oglass.Questions("Grille Bar Spacing").CurrentFloatValue = BarSpacing
                    End If
            End Select
        End If

        'Is the Vertical bars brought through question visible?
        vBarVis = False
        If Not (oglass.Questions("Bring Vertical Bars Through") Is Nothing) Then
            If ((oglass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes") Or (oglass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned")) And (oglass.Questions("Bring Vertical Bars Through").Visible = True) Then
                vBarVis = True
            End If
        End If

        If vBarVis Then
            ' Custom Aligned also counts as bringing vertical bars through, but takes its
            ' positions from GetPreviousPoints rather than from earlier vertical bars.
            If oglass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                VGBList = GetPreviousPoints(oglass)
            Else
                VGBList = GetPreviousVerticalGrilleBars(oglass)
            End If

            ' Only DrawStartX is used; after sorting, element 0 is the leftmost bar and the last
            ' element the rightmost.
            ReDim BarArraytoSort(VGBList.Count - 1)

            For i = 0 To VGBList.Count - 1
                BarArraytoSort(i) = VGBList(i).DrawStartX
            Next

            Array.Sort(BarArraytoSort) 'Puts array from lowest to highest.

            'Set Left Offset And Side Offset.
            If BarArraytoSort.Length > 0 Then

                ' How the X positions become gaps depends on shape. Side gables derive the head
                ' gap from an arc and record support positions. The quadrant shapes here pick one
                ' end by facing. Every other shape measures both side gaps.
                Select Case oglass.GlassShape
                    Case WindowTypes.Gable_Side, WindowTypes.Radius_Gable_Side, WindowTypes.Triangle_Side
                        For Each seg As ISegment In DLOSegList
                            If seg.SegmentType = SegmentTypes.Arc Then
                                RadiusSegOnDLO = seg
                            End If
                        Next seg
                        If Not IsNothing(RadiusSegOnDLO) Then
                            ' The head gap is the arc radius minus the distance from the arc
                            ' centre to the point at the leftmost bar X and SandwichHeight.
                            ' Example: radius 30, centre at 0,0, point at 18,20: the distance is
                            ' about 26.9, giving a gap of about 3.1.
                            CLO_SpaceAtTop = RadiusSegOnDLO.Radius - Sqrt((RadiusSegOnDLO.CenterX - BarArraytoSort(0)) ^ 2 + (SandwichHeight - RadiusSegOnDLO.CenterY) ^ 2)
                            If divEndPoint = GP2.DivisionType.DaylightOpening Then CLO_SpaceAtTop = CLO_SpaceAtTop - (BarThickness / 2)
                        End If
                        If JoineryI.SupportBarsValid = GP2.SupportBarsValid.StubSupports Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.FullSupports Or JoineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
                            'Only set support offsets if support bars are actually possible.
                            i = 0
                            SuppCntr = 0
                            UB = UBound(BarArraytoSort)
                            ' Support positions copy the sorted X values, dropping the first and
                            ' last when the Horizontal Bars answer contains Top. Example: X values
                            ' 2, 5, 8, 11 with Top give 5 and 8. Max with -1 keeps the ReDim bound
                            ' valid for one or two bars, which yields an empty array.
                            ReDim SupportBarLoc(UBound(BarArraytoSort))
                            Dim GBQuestion As Question = oglass.Questions("Horizontal Bars")
                            If Not IsNothing(GBQuestion) Then
                                If InStr(GBQuestion.CurrentStringValue, "Top") > 0 Then
                                    SuppCntr = 1
                                    UB = UBound(BarArraytoSort) - 1
                                    ReDim SupportBarLoc(Max(UBound(BarArraytoSort) - 2, -1))
                                End If
                            End If
                            If UBound(BarArraytoSort) >= 0 Then
                                For SuppPosition = SuppCntr To UB
                                    SupportBarLoc(i) = BarArraytoSort(SuppPosition)
                                    i = i + 1
                                Next SuppPosition
                            End If
                        End If
                    Case WindowTypes.Quadrant_Bottom_Left, WindowTypes.Quarter_Circle_Top_Right, WindowTypes.Quarter_Circle_Bottom_Left
                        For Each seg As ISegment In DLOSegList
                            If seg.SegmentType = SegmentTypes.Arc Then
                                RadiusSegOnDLO = seg
                            End If
                        Next seg

                        ' Left-hand: the leftmost bar anchors the arc measurement, and the right
                        ' gap runs from the rightmost bar to SandwichWidth +
                        ' VertBarOffsetFromRight. Right-hand: the left gap runs from SandwichWidth
                        ' to the leftmost bar, and the rightmost bar anchors the arc.
                        Select Case window.Facing
                            Case FacingTypes.Left_Hand
                                StartXOffset = BarArraytoSort(0)
                                SideOffset = SandwichWidth + VertBarOffsetFromRight - BarArraytoSort(UBound(BarArraytoSort))
                                If divEndPoint = GP2.DivisionType.DaylightOpening Then
                                    SideOffset = SideOffset - (BarThickness / 2)
                                End If
                            Case FacingTypes.Right_Hand
                                SpaceAtTop = BarArraytoSort(0) - SandwichWidth
                                StartXOffset = BarArraytoSort(UBound(BarArraytoSort))
                                If divEndPoint = GP2.DivisionType.DaylightOpening Then
                                    SpaceAtTop = SpaceAtTop - (BarThickness / 2)
                                End If
                        End Select
                        If Not IsNothing(RadiusSegOnDLO) Then
                            ' Uses the same arc-distance measure as for side gables, taken at
                            ' StartXOffset and SandwichHeight.
                            CLO_SpaceAtTop = RadiusSegOnDLO.Radius - Sqrt((RadiusSegOnDLO.CenterX - StartXOffset) ^ 2 + (SandwichHeight - RadiusSegOnDLO.CenterY) ^ 2)
                            If divEndPoint = GP2.DivisionType.DaylightOpening Then
                                CLO_SpaceAtTop = CLO_SpaceAtTop - (BarThickness / 2)
                            End If
                        End If

                    Case Else
                        ' Example: SandwichWidth 1, VertBarOffsetFromRight 30, bars at 6 and 25
                        ' give a left gap of 5 and a right gap of 6 before any half-thickness
                        ' deduction.
                        SpaceAtTop = BarArraytoSort(0) - SandwichWidth
                        SideOffset = SandwichWidth + VertBarOffsetFromRight - BarArraytoSort(UBound(BarArraytoSort))
                        Select Case divEndPoint
                            Case GP2.DivisionType.DaylightOpening
                                SpaceAtTop = SpaceAtTop - (BarThickness / 2)
                                SideOffset = SideOffset - (BarThickness / 2)
                            Case GP2.DivisionType.CenterLine
                        End Select
                        ' Applies the same balancing as for the horizontal gaps, but against half
                        ' the glass width, copying the smaller side gap onto the larger one.
                        GBCenter = (oglass.Width / 2)
                        'If the top of the glass is smaller than bottom,
                        'then for display purposes, we want the top and bottom to match
                        'the way the bar layout would normally look on the half of the HO
                        'with the smaller space between the muntin and opening
                        If SpaceAtTop > GBCenter Then
                            If SideOffset < GBCenter Then SpaceAtTop = SideOffset
                        ElseIf SideOffset > GBCenter Then
                            If SpaceAtTop < GBCenter Then SideOffset = SpaceAtTop
                        End If
                End Select
            End If
        End If
        ' If measurement left both side gaps at zero or below while the vertical-bar answer is
        ' positive, that answer is restored to both; the upper-pane offset is not added back here.
        If HligntHt > 0 And SpaceAtTop <= 0 And SideOffset <= 0 Then
            SpaceAtTop = HligntHt
            SideOffset = HligntHt
        End If

        ' Spacing is re-read so that a value just written from measured bars is the one the
        ' ladders step by.
        BarSpacing = oglass.Questions("Grille Bar Spacing").CurrentFloatValue

        ' These shapes tie the head gap, and for Gable_End and Quadrant_Top_Right also the right
        ' gap, to the left gap or to the side gap chosen by facing.
        Select Case oglass.GlassShape
            Case WindowTypes.Gable_End, WindowTypes.Quadrant_Top_Right
                SideOffset = SpaceAtTop
                CLO_SpaceAtTop = SpaceAtTop
            Case WindowTypes.Quadrant_Top_Left_Hand
                Select Case window.Facing
                    Case FacingTypes.Left_Hand
                        CLO_SpaceAtTop = SpaceAtTop
                    Case FacingTypes.Right_Hand
                        CLO_SpaceAtTop = SideOffset
                End Select
        End Select
        ' MatchOffsets stays False unless MustMatchAnyGDT is set, or MustMatch is set and the
        ' Grille Division Type answer contains Typical.
        If JoineryI.BringThroughOption = GP2.BringThroughOptions.MustMatchAnyGDT Then
            MatchOffsets = True 'This forces this to match anywhere there is an end.
        End If

        If InStr(oglass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            If JoineryI.BringThroughOption = GP2.BringThroughOptions.MustMatch Then
                MatchOffsets = True
            End If
        End If
        ' When matching, vertical bars brought through take precedence and their gaps are copied
        ' to the sill, and in the general case to the head. Otherwise, with horizontal bars
        ' brought through, both side gaps take the sill gap and the upper-pane offset is re-added.
        If MatchOffsets Then
            If vBarVis Then
                Select Case oglass.GlassShape
                    Case WindowTypes.Gable_Side, WindowTypes.Triangle_Side
                        SpaceAtBottom = CLO_SpaceAtTop
                    Case WindowTypes.Quadrant_Bottom_Left, WindowTypes.Quarter_Circle_Top_Right, WindowTypes.Quarter_Circle_Bottom_Left
                        Select Case window.Facing
                            Case FacingTypes.Left_Hand
                                CntrPlcmt = SideOffset
                            Case FacingTypes.Right_Hand
                                CntrPlcmt = SpaceAtTop
                        End Select
                        SpaceAtBottom = CntrPlcmt
                    Case Else
                        SpaceAtBottom = SpaceAtTop
                        CLO_SpaceAtTop = SpaceAtTop
                End Select
            ElseIf brthru Then
                SpaceAtTop = SpaceAtBottom
                SideOffset = SpaceAtBottom
                If offst Then
                    SpaceAtTop = SpaceAtTop + JoineryI.upperGlassVertOffset
                    SideOffset = SideOffset + JoineryI.upperGlassVertOffset
                End If
            End If

        End If

        ' Each ladder starts at the edge's fixed JoineryI offset plus its gap, negated, with an
        ' extra half thickness for DaylightOpening, and each further bar steps BarSpacing +
        ' BarThickness further. Example: LightSpeed_HeadOffset 0.5, head gap 2, CenterLine,
        ' spacing 3, thickness 0.75, three bars: -2.5, -6.25, -10.
        If Ladders.Head > 0 Then

            ReDim HeadOffset(Ladders.Head - 1)

            If divEndPoint = GP2.DivisionType.DaylightOpening Then
                'Daylight Opening Point
                HeadOffset(0) = -JoineryI.LightSpeed_HeadOffset - CLO_SpaceAtTop - (Grilleapp.BarThickness / 2)
            Else
                'Centerline
                HeadOffset(0) = -JoineryI.LightSpeed_HeadOffset - CLO_SpaceAtTop
            End If

            For i = 1 To UBound(HeadOffset)
                HeadOffset(i) = HeadOffset(i - 1) - BarSpacing - BarThickness
            Next

        End If

        If Ladders.LeftSide > 0 Then

            ReDim LeftOffset(Ladders.LeftSide - 1)

            If divEndPoint = GP2.DivisionType.DaylightOpening Then
                'Daylight Opening Point
                LeftOffset(0) = -JoineryI.LightSpeedWidthOffset - SpaceAtTop - (Grilleapp.BarThickness / 2)
            Else
                'Centerline
                LeftOffset(0) = -JoineryI.LightSpeedWidthOffset - SpaceAtTop
            End If

            ' Centring replaces the first offset so the ladder is symmetric about minus half the
            ' width. Example: width 20, three bars, spacing 3, thickness 1: -10 + 3 + 1 = -6, then
            ' -10 and -14.
            If InStr(VBars, "Center") > 0 Then
                GBCenter = (GlassWidth / 2)
                LeftOffset(0) = -GBCenter + ((BarSpacing / 2) * (Ladders.LeftSide - 1)) + ((BarThickness / 2) * (Ladders.LeftSide - 1))
            End If

            For i = 1 To UBound(LeftOffset)
                LeftOffset(i) = LeftOffset(i - 1) - BarSpacing - BarThickness
            Next

        End If

        ' The right ladder uses the right gap and the same width offset as the left ladder, and
        ' has no centring option.
        If Ladders.RightSide > 0 Then

            ReDim RightOffset(Ladders.RightSide - 1)

            If divEndPoint = GP2.DivisionType.DaylightOpening Then
                'Daylight Opening Point
                RightOffset(0) = -JoineryI.LightSpeedWidthOffset - SideOffset - (Grilleapp.BarThickness / 2)
            Else
                'Centerline
                RightOffset(0) = -JoineryI.LightSpeedWidthOffset - SideOffset
            End If

            For i = 1 To UBound(RightOffset)
                RightOffset(i) = RightOffset(i - 1) - BarSpacing - BarThickness
            Next

        End If

        ' The sill ladder mirrors the head ladder using LightSpeed_SillOffset and the sill gap,
        ' and can be centred on half of GlassHeight like the left ladder.
        If Ladders.Sill > 0 Then

            ReDim SillOffset(Ladders.Sill - 1)

            If divEndPoint = GP2.DivisionType.DaylightOpening Then
                'Daylight Opening Point
                SillOffset(0) = -JoineryI.LightSpeed_SillOffset - SpaceAtBottom - (Grilleapp.BarThickness / 2)
            Else
                SillOffset(0) = -JoineryI.LightSpeed_SillOffset - SpaceAtBottom
            End If

            If InStr(HBars, "Center") > 0 Then
                GBCenter = (GlassHeight / 2)
                SillOffset(0) = -GBCenter + ((BarSpacing / 2) * (Ladders.Sill - 1)) + ((BarThickness / 2) * (Ladders.Sill - 1))
            End If
            For i = 1 To UBound(SillOffset)
                SillOffset(i) = SillOffset(i - 1) - BarSpacing - BarThickness
            Next
        End If

        ' For side gables with vertical bars brought through, both side entries become the head
        ' array itself. The three entries then refer to one array, and whatever was built for the
        ' sides is replaced.
        If vBarVis Then
            Select Case oglass.GlassShape
                Case WindowTypes.Gable_Side
                    If Not IsNothing(HeadOffset) Then
                        If HeadOffset.Length > 0 Then 'does it have a value in it.
                            LeftOffset = HeadOffset
                            RightOffset = HeadOffset
                        End If
                    End If
                Case Else
            End Select
        End If

        ' Edges whose ladder count is zero leave their entry as Nothing.
        Offsets.HeadOffsets = HeadOffset
        Offsets.SillOffsets = SillOffset
        Offsets.LeftOffsets = LeftOffset
        Offsets.RightOffsets = RightOffset

    End Sub

    ''' <summary>
    ''' Runs only when GBStructure asks to draw to cut length with a positive bar thickness;
    ''' otherwise the structure is returned untouched. It rebuilds GBList from DrawSurround. When
    ''' DLOSegList holds segments after that call, it replaces GBStructure.Glass with a new Glass
    ''' describing that inner outline.
    ''' </summary>
    Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As GP2.baseGrilleStructure)

        Dim DLOSegList As New SegmentList
        Dim SurLeftWidth As Single
        Dim SurHeadWidth As Single
        Dim CopingOffsetSide As Single
        Dim CopingOffsetHead As Single
        Dim CopingOffsetSill As Single
        Dim SillSurroundWidth As Single

        If GBStructure.DrawToCutLength And GBStructure.BarThickness > 0 Then
            'Set the drawing to cut length inside for the grille bars to be a normal size...
            DLOSegList = New SegmentList
            ' GBList is reset first, so without base segments it ends up empty rather than keeping
            ' earlier bars.
            GBStructure.GBList = New GrilleBarList

            CopingOffsetSill = GBStructure.CopingOffsetSill
            CopingOffsetSide = GBStructure.CopingOffsetSide
            CopingOffsetHead = GBStructure.CopingOffsetHead
            Dim SurBaseSegments As SegmentList

            ' Based_From_Glass offsets the surround from the glass outline; any other start point
            ' uses the daylight-opening outline.
            Select Case GBStructure.CopingStartPoint
                Case GP2.DivisionStartPointEnum.Based_From_Glass 'General Grille Crown
                    SurBaseSegments = oGlass.GlassSegments
                Case Else 'Special Grille Crown
                    SurBaseSegments = oGlass.DOSegments
            End Select

            ' A surround's offsets from the daylight opening replace the coping offsets, and its
            ' widths are passed on; without a surround the three widths stay at zero.
            If GBStructure.SurroundSettings.HasSurround Then

                CopingOffsetSill = GBStructure.SurroundSettings.SurroundSillOffsetfromDLO
                CopingOffsetSide = GBStructure.SurroundSettings.SurroundSideOffsetfromDLO
                CopingOffsetHead = GBStructure.SurroundSettings.SurroundHeadOffsetfromDLO
                SillSurroundWidth = GBStructure.SurroundSettings.SurroundSillWidth
                SurLeftWidth = GBStructure.SurroundSettings.SurroundSideWidth
                SurHeadWidth = GBStructure.SurroundSettings.SurroundHeadWidth

            End If

            ' Both Nothing and an empty list skip DrawSurround, leaving GBList empty and
            ' DLOSegList without segments, so no new Glass is built.
            If Not IsNothing(SurBaseSegments) Then
                If SurBaseSegments.Count > 0 Then
                    GBStructure.GBList = DrawSurround(SurBaseSegments, oGlass.GlassShape, CopingOffsetSill, CopingOffsetSide, CopingOffsetHead, SillSurroundWidth, SurLeftWidth, SurHeadWidth, DLOSegList)
                End If
            End If
            If DLOSegList.Count > 0 Then
                GBStructure.Glass = New Glass
                ' GetOAValues sets the new glass's daylight-opening start and size from
                ' DLOSegList; the outer size, position, shape, facing and glass segments are taken
                ' from oGlass.
                GetOAValues(DLOSegList, GBStructure.Glass.DOStartX, GBStructure.Glass.DOStartY, GBStructure.Glass.DOWidth, GBStructure.Glass.DOHeight)
                GBStructure.Glass.GlassFacing = oGlass.GlassFacing
                GBStructure.Glass.GlassSegments = oGlass.GlassSegments
                GBStructure.Glass.GlassShape = oGlass.GlassShape
                GBStructure.Glass.Height = oGlass.Height
                GBStructure.Glass.StartX = oGlass.StartX
                GBStructure.Glass.StartY = oGlass.StartY
                GBStructure.Glass.Width = oGlass.Width
                GBStructure.Glass.DOSegments = DLOSegList

            End If
        End If

    End Sub
#End Region

#End Region

End Class
