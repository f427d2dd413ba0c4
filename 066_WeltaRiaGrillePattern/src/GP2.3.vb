' Computes where support grille bars go along one edge segment of a glass lite and builds them as
' new bar objects. AddSupportGrilleBars first decides how many supports the segment needs from the
' joinery's support purpose, the glass questions and the segment orientation. It then fills an
' offset array in one of two ways: by spacing bars evenly across a span (the daylight opening, the
' gap between prairie bars, an arc-based width or a short side), or by reusing the start
' coordinates of existing prairie bars that qualify as supports. Head and sill segments yield
' vertical bars placed by X, side segments yield horizontal bars placed by Y, and each offset
' becomes a full bar or a stub collected into a fresh list.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.Graphics
Imports System.Drawing.Drawing2D
Imports ZALDETIA.Geometry
Imports ZALDETIA.Foundation.Utility
Imports ZALDETIA.ObjectModel
Imports ZALDETIA.ObjectModel.IParadigmObjectExtensions
Imports ZALDETIA.DataPersistence
Imports ZALDETIA.BusinessLogic
Imports ZALDETIA.Rendering

Partial Public Class GP2
    Inherits clsGrillePattern

#Region " Variable Declarations "

#End Region

    ''' <summary>
    ''' Most settings come from the JoineryI member; the JoineryType argument supplies only
    ''' DivisionStartPoint and InteriorGrilles. BPrevVertT and bPrevHorzT say whether existing
    ''' prairie bars should set the support positions; they are ByVal, so resetting them below stays
    ''' local to this call. oGBList is searched for arch-based and prairie bars, and oOffsets is
    ''' read only for its Left, Right and Head offset arrays.
    ''' </summary>
    Private Function AddSupportGrilleBars(ByVal oGlass As Glass, ByVal CurrentTempCSeg As CompSegment, ByVal TempCSegs As CompSegment(), ByRef oGBList As GrilleBarList, ByRef oOffsets As Offsets, ByRef JoineryType As JoineryInfo, ByVal BPrevVertT As Boolean, ByVal bPrevHorzT As Boolean) As GrilleBarList

        ' Later code treats eBorder as the start Y of the vertical span and sBorder as its length,
        ' for example eBorder + sBorder as the default top of the span.
        Dim sBorder As Single
        Dim eBorder As Single
        ' dblDOStartX and dblDOWidth give the horizontal span used by default for head and sill
        ' spacing, and the X at which side supports start.
        Dim dblDOStartX As Single
        Dim dblDOWidth As Single
        Dim iCount As Integer
        Dim oAddedGB As GrilleBar
        Dim oAddedGB2 As GrilleBar
        ' Counts head segments first; the same variable is later reused as an index over offset
        ' arrays.
        Dim lCount As Integer
        Dim dblSBWide As Single
        Dim dblSBBWide As Single
        Dim tSBStartX As Single
        Dim tSBStartY As Single
        ' Set only in the right-facing quarter-shape branch, where spacing runs leftward from the
        ' arc's right edge.
        Dim bLeft As Boolean
        Dim oGB As GrilleBar
        Dim tSB2Start As Single
        Dim dblSB2Start As Single
        Dim oCompSeg As CompSegment
        ' Offsets for the supports: X values on a head or sill, Y values on a side. It stays
        ' Nothing when no branch fills it, and then no bars are built.
        Dim TSBoffset() As Double
        ' Next free slot when offsets are copied from existing prairie bars; it starts at zero.
        Dim intSBtempcount As Integer
        Dim dblShortSide As Single
        Dim oLadder As LadderSegs
        Dim dblHBarDO As Single
        Dim oSupportGrilleBar As GrilleBar
        Dim dblSBBLoc As Single

        ' These two calls supply the daylight-opening extents that every spacing rule starts from.
        Call GetDOHeight(oGlass, window, eBorder, sBorder, JoineryI)
        Call GetDOWidth(oGlass, window, dblDOStartX, dblDOWidth, JoineryI)

        ' Midpoint of the current segment; for a segment from X 10 to X 30 the center X is 10 + 20
        ' / 2 = 20. Only the X value is used, as the position of the single forced sill support.
        Dim dblGlassCenterX As Single = CurrentTempCSeg.StartPoint.X + ((CurrentTempCSeg.EndPoint.X - CurrentTempCSeg.StartPoint.X) / 2)
        Dim dblGlassCenterY As Single = CurrentTempCSeg.StartPoint.Y + ((CurrentTempCSeg.EndPoint.Y - CurrentTempCSeg.StartPoint.Y) / 2)
        Dim sBGrillVert As String = oGlass.Questions("Vertical Bars").CurrentStringValue
        Dim sBGrillHorz As String = oGlass.Questions("Horizontal Bars").CurrentStringValue
        ' The support style gates the spacing branches (MidBarSupport, StubSupports, FullSupports
        ' or OptionalSupports enable them) and later decides whether each bar is full or a stub;
        ' the forced sill support does not check it.
        Dim eSBValid As SupportBarsValid = GetsupportBarType(oGlass, JoineryI)
        Dim bAddSupports As Boolean
        Dim oVSB As Question
        Dim intSBwide As Single
        Dim oVSBList As GrilleBarList
        Dim oVSBList1 As GrilleBarList
        Dim oGrillebar As GrilleBar

        ' Head and sill segments produce vertical supports positioned by X; left and right sides
        ' produce horizontal supports positioned by Y. Any other orientation leaves TSBoffset as
        ' Nothing, so the returned list is empty.
        Select Case CurrentTempCSeg.Orientation
            Case CSOrientation.Head, CSOrientation.Sill
                bAddSupports = False
                ' The support purpose decides which horizontal edges qualify:
                ' HorizontalComponentsOnly and AllComponents allow both, Headonly only the head,
                ' SillOnly and SillAndSides only the sill. Any other purpose leaves bAddSupports
                ' False.
                Select Case JoineryI.SupportBarPurpose
                    Case SupportBarOrientations.HorizontalComponentsOnly, SupportBarOrientations.AllComponents
                        bAddSupports = True
                    Case SupportBarOrientations.Headonly
                        Select Case CurrentTempCSeg.Orientation
                            Case CSOrientation.Head
                                bAddSupports = True
                            Case Else
                        End Select
                    Case SupportBarOrientations.SillOnly, SupportBarOrientations.SillAndSides
                        Select Case CurrentTempCSeg.Orientation
                            Case CSOrientation.Sill
                                bAddSupports = True
                            Case Else
                        End Select
                End Select

                If bAddSupports Then
                    ' The count of vertical supports comes from the Number Wide question. Without
                    ' that question the count stays 0, and only the forced sill support below can
                    ' still add a bar.
                    oVSB = oGlass.Questions("Number Wide")
                    If Not IsNothing(oVSB) Then
                        intSBwide = oVSB.CurrentFloatValue
                    End If

                    ' Counts head segments so that a lite with more than one head segment can be
                    ' detected; lCount starts at 0.
                    For iCount = 0 To UBound(TempCSegs)
                        Select Case TempCSegs(iCount).Orientation
                            Case CSOrientation.Head
                                lCount = lCount + 1
                        End Select
                    Next iCount

                    ' With more than one head segment, a head whose ends differ in Y by more than
                    ' 0.0078125 (1/128) is sloped and gets no supports. For example, ends at Y 50
                    ' and Y 48 drop the count to 0, while a level head keeps it.
                    If lCount > 1 And CurrentTempCSeg.Orientation = CSOrientation.Head Then
                        If System.Math.Abs(CurrentTempCSeg.StartPoint.Y - CurrentTempCSeg.EndPoint.Y) > 0.0078125 Then
                            intSBwide = 0
                        End If
                    End If

                    ' SillSupport overrides the question: a sill gets exactly one support, placed
                    ' at the segment's center X.
                    If JoineryI.SillSupport And CurrentTempCSeg.Orientation = CSOrientation.Sill Then
                        intSBwide = 1
                    End If

                    ' A zero or negative count skips all positioning, so TSBoffset stays Nothing.
                    If intSBwide > 0 Then

                        ' BS cleanup for when users preset the number of horizontal bars in the response popup.
                        If BPrevVertT = True Then
                            oVSBList = New GrilleBarList

                            oVSBList1 = GetPreviousVerticalGrilleBars(oGlass)

                            If Not oVSBList1 Is Nothing Then
                                For Each oGrillebar In oVSBList1
                                    If IsSupportBar(oGlass, oGrillebar, JoineryI) Then
                                        oVSBList.Add(oGrillebar)
                                    End If
                                Next
                            End If

                            ' A mismatch, such as 3 requested and 2 qualifying bars, clears the
                            ' flag, so the computed spacing below is used instead of the
                            ' prairie-bar positions.
                            If intSBwide <> oVSBList.Count Then BPrevVertT = False
                        End If

                        ' This branch checks neither eSBValid nor the prairie-bar flag; its single
                        ' offset is the midpoint computed at the top.
                        If JoineryI.SillSupport And CurrentTempCSeg.Orientation = CSOrientation.Sill Then
                            ReDim TSBoffset(0)
                            TSBoffset(0) = dblGlassCenterX
                        Else

                            ' if support bars are needed for this segment
                            If eSBValid = SupportBarsValid.MidBarSupport Or eSBValid = SupportBarsValid.StubSupports Or eSBValid = SupportBarsValid.FullSupports Or eSBValid = SupportBarsValid.OptionalSupports Then
                                ' is there already a prairie bar in the sill/head segment?
                                If BPrevVertT = False Then   ' no prairie bar support

                                    ' determine the dimensions we will need to calc the offsets
                                    dblSBWide = dblDOWidth
                                    tSBStartX = dblDOStartX
                                    Select Case JoineryI.HorizontalSupportBarDivision
                                        ' BetweenPrairieBars limits the spacing to the X extents
                                        ' of the bars that FindPrairieBar returns for the left-end
                                        ' and right-end segments, instead of the whole opening.
                                        Case SupportBarDivision.BetweenPrairieBars
                                            ' find the end points for the support bar offset
                                            ' default the start
                                            tSB2Start = dblDOStartX
                                            ' default the end
                                            dblSB2Start = dblDOStartX + dblDOWidth
                                            ' find the location of the first head/sill segment
                                            For iCount = 0 To UBound(TempCSegs)
                                                ' Each match overwrites oCompSeg, so the last
                                                ' LeftSide or qualifying Head segment in array order
                                                ' is used. Heads of the two-segment shapes qualify
                                                ' only on left-facing glass; heads of the other
                                                ' listed shapes qualify regardless of facing.
                                                Select Case TempCSegs(iCount).Orientation
                                                    Case CSOrientation.LeftSide
                                                        oCompSeg = TempCSegs(iCount)
                                                    Case CSOrientation.Head
                                                        Select Case oGlass.GlassShape
                                                            ' For Glass shapes with two segments for head/sill
                                                            Case WindowTypes.Quadrilateral _
                                                            , WindowTypes.Arched_Qtr _
                                                            , WindowTypes.Poly_Extended_Quarter
                                                                Select Case oGlass.GlassFacing
                                                                    Case FacingTypes.Left
                                                                        oCompSeg = TempCSegs(iCount)
                                                                End Select
                                                            Case WindowTypes.Triangle_Left_Angle _
                                                            , WindowTypes.Parallelogram _
                                                            , WindowTypes.Trapezoid _
                                                            , WindowTypes.Ellipse
                                                                oCompSeg = TempCSegs(iCount)
                                                        End Select
                                                End Select
                                            Next
                                            oAddedGB = FindPrairieBar(oGlass, oCompSeg, oGBList, True)

                                            ' find the location of the last head/sill segment
                                            For iCount = 0 To UBound(TempCSegs)
                                                ' Same search for the right end: the last RightSide
                                                ' segment wins, or the head of right-facing
                                                ' two-segment glass, or the head of one of the other
                                                ' listed shapes.
                                                Select Case TempCSegs(iCount).Orientation
                                                    Case CSOrientation.RightSide
                                                        oCompSeg = TempCSegs(iCount)
                                                    Case CSOrientation.Head
                                                        Select Case oGlass.GlassShape
                                                            ' For Glass shapes with two segments for head/sill
                                                            Case WindowTypes.Quadrilateral _
                                                            , WindowTypes.Arched_Qtr _
                                                            , WindowTypes.Poly_Extended_Quarter
                                                                Select Case oGlass.GlassFacing
                                                                    Case FacingTypes.Right
                                                                        oCompSeg = TempCSegs(iCount)
                                                                End Select
                                                            Case WindowTypes.Triangle_Left_Angle _
                                                            , WindowTypes.Parallelogram _
                                                            , WindowTypes.Trapezoid _
                                                            , WindowTypes.Ellipse
                                                                oCompSeg = TempCSegs(iCount)
                                                        End Select
                                                End Select
                                            Next
                                            oAddedGB2 = FindPrairieBar(oGlass, oCompSeg, oGBList, True)

                                            ' The span starts at the smaller X of the left bar's
                                            ' two ends; if no bar is found, the DO start default
                                            ' stays.
                                            If Not oAddedGB Is Nothing Then
                                                tSB2Start = oAddedGB.DrawStartX
                                                If oAddedGB.DrawStartX > oAddedGB.DrawEndX Then
                                                    tSB2Start = oAddedGB.DrawEndX
                                                End If
                                            End If

                                            ' default the end
                                            If Not oAddedGB2 Is Nothing Then
                                                ' The span ends at the larger X of the right bar's
                                                ' ends. For example, a left bar at X 12 and a right
                                                ' bar at X 48 give a span of 36 starting at 12.
                                                dblSB2Start = oAddedGB2.DrawStartX
                                                If oAddedGB2.DrawStartX < oAddedGB2.DrawEndX Then
                                                    dblSB2Start = oAddedGB2.DrawEndX
                                                End If
                                            End If

                                            dblSBWide = dblSB2Start - tSB2Start
                                            tSBStartX = tSB2Start

                                        Case Else

                                            ' Circular and elliptical glass keep the plain DO
                                            ' width and start; other shapes adjust the span for
                                            ' each arch-based bar in the list.
                                            Select Case oGlass.GlassShape
                                                Case WindowTypes.Ellipse, WindowTypes.Circular
                                                Case Else
                                                    For Each oGB In oGBList ' e.g. in GP2683 Drawing 42: a rectangular segment is head-minus and intersecting arched segment adds an extra arch-based GB
                                                        ' (would add extra offsets to those computed for the original translated components)
                                                        If oGB.GrilleBarType = GrilleBarTypes.Arch_Based_Line_Bar Then
                                                            ' Nothing leaves the loop early, so if several
                                                            ' arch-based bars are listed, the last one decides
                                                            ' dblSBWide.
                                                            Select Case oGlass.GlassShape
                                                                Case WindowTypes.Quadrilateral, WindowTypes.Arched_Qtr, WindowTypes.Poly_Extended_Quarter
                                                                    ' For quarter shapes the span starts as the arc
                                                                    ' radius rather than the DO width.
                                                                    dblSBWide = oGB.Radius
                                                                    ' add the bar wide cause they are both putting a space equal to the wide on the left
                                                                    Select Case window.Facing
                                                                        ' Left-facing: the radius is widened by every right
                                                                        ' and head offset, and the start moves left by the
                                                                        ' head offsets. For example, radius 30 with right
                                                                        ' offsets {2} and head offsets {1.5} gives a width
                                                                        ' of 33.5 and a start 1.5 further left.
                                                                        Case FacingTypes.Left
                                                                            If Not IsNothing(oOffsets.RightOffsets) Then
                                                                                For lCount = 0 To UBound(oOffsets.RightOffsets)
                                                                                    dblSBWide = dblSBWide + oOffsets.RightOffsets(lCount)
                                                                                Next
                                                                            End If
                                                                            If Not IsNothing(oOffsets.HeadOffsets) Then
                                                                                For lCount = 0 To UBound(oOffsets.HeadOffsets)
                                                                                    dblSBWide = dblSBWide + oOffsets.HeadOffsets(lCount)
                                                                                    tSBStartX = tSBStartX - oOffsets.HeadOffsets(lCount)
                                                                                Next
                                                                            End If

                                                                            ' The overlap removed depends on where divisions
                                                                            ' start. From the daylight opening it is the window
                                                                            ' width right of the opening: with window StartX 0,
                                                                            ' width 60, DOStartX 5 and DOWidth 40, 60 - 40 - 5 =
                                                                            ' 15 is subtracted. From the glass the same formula
                                                                            ' uses the glass extents; from the frame nothing is
                                                                            ' removed.
                                                                            Select Case JoineryType.DivisionStartPoint
                                                                                Case DivisionStartPointEnum.Based_From_DaylightOpening
                                                                                    dblSBWide = dblSBWide - (window.Width - oGlass.DOWidth - (oGlass.DOStartX - window.StartX)) 'subtract out overlap
                                                                                Case DivisionStartPointEnum.Based_From_Glass
                                                                                    dblSBWide = dblSBWide - (window.Width - oGlass.Width - (oGlass.StartX - window.StartX)) 'subtract out overlap
                                                                                Case DivisionStartPointEnum.Based_From_OS_Frame
                                                                                    'do nothing
                                                                                Case Else
                                                                                    'do nothing
                                                                            End Select

                                                                        Case FacingTypes.Right

                                                                            ' Right-facing: the left offsets widen the span and
                                                                            ' move the start left instead.
                                                                            If Not IsNothing(oOffsets.LeftOffsets) Then
                                                                                For lCount = 0 To UBound(oOffsets.LeftOffsets)
                                                                                    dblSBWide = dblSBWide + oOffsets.LeftOffsets(lCount)
                                                                                    tSBStartX = tSBStartX - oOffsets.LeftOffsets(lCount)
                                                                                Next
                                                                            End If
                                                                            ' Here only the distance from the window start to
                                                                            ' the DO or glass start is removed; for example,
                                                                            ' DOStartX 5 with window StartX 0 removes 5.
                                                                            Select Case JoineryType.DivisionStartPoint
                                                                                Case DivisionStartPointEnum.Based_From_DaylightOpening
                                                                                    dblSBWide = dblSBWide - (oGlass.DOStartX - window.StartX) 'subtract out overlap
                                                                                Case DivisionStartPointEnum.Based_From_Glass
                                                                                    dblSBWide = dblSBWide - (oGlass.StartX - window.StartX) 'subtract out overlap
                                                                                Case DivisionStartPointEnum.Based_From_OS_Frame
                                                                                    'do nothing
                                                                                Case Else
                                                                                    'do nothing
                                                                            End Select
                                                                            ' The start becomes the arc's rightmost X, CenterX +
                                                                            ' Radius, replacing the start adjusted above; bLeft
                                                                            ' then lets the spacing run leftward from there.
                                                                            tSBStartX = oGB.CenterX + oGB.Radius 'used in calculation below
                                                                            bLeft = True
                                                                    End Select
                                                                ' Other shapes keep the DO-width span, add both side
                                                                ' offsets and move the start left by the left
                                                                ' offsets. For example, DO width 40 with right {2}
                                                                ' and left {3} gives 45, starting 3 further left.
                                                                Case Else
                                                                    If Not IsNothing(oOffsets.RightOffsets) Then
                                                                        For lCount = 0 To UBound(oOffsets.RightOffsets)
                                                                            dblSBWide = dblSBWide + oOffsets.RightOffsets(lCount)
                                                                        Next
                                                                    End If
                                                                    If Not IsNothing(oOffsets.LeftOffsets) Then
                                                                        For lCount = 0 To UBound(oOffsets.LeftOffsets)
                                                                            dblSBWide = dblSBWide + oOffsets.LeftOffsets(lCount)
                                                                            tSBStartX = tSBStartX - oOffsets.LeftOffsets(lCount)
                                                                        Next
                                                                    End If
                                                            End Select
                                                        End If
                                                    Next
                                            End Select

                                    End Select
                                    ' determine the increment
                                    dblSBBWide = dblSBWide / (intSBwide + 1)
                                    ' check if the increment needs to be switched
                                    If bLeft Then
                                        ' The step is negated only when the window itself faces
                                        ' right, so the bars are placed at decreasing X from the
                                        ' arc's right edge.
                                        Select Case window.Facing
                                            Case FacingTypes.Right
                                                dblSBBWide = -dblSBBWide
                                            Case Else
                                        End Select
                                    End If

                                    ' N supports split the span into N + 1 equal gaps. intSBwide
                                    ' is a Single, so ReDim converts intSBwide - 1 to a
                                    ' whole-number bound; a count of 3 gives indices 0 to 2.
                                    ReDim TSBoffset(intSBwide - 1)

                                    ' The first bar sits one gap in from the start and each next
                                    ' one a gap further. A span of 36 from X 12 with 3 bars gives
                                    ' a gap of 9 and offsets 21, 30 and 39, leaving the last gap
                                    ' to X 48.
                                    TSBoffset(0) = tSBStartX + dblSBBWide

                                    ' build the array
                                    For iCount = 1 To UBound(TSBoffset)
                                        TSBoffset(iCount) = TSBoffset(iCount - 1) + dblSBBWide
                                    Next

                                ElseIf (eSBValid = SupportBarsValid.MidBarSupport Or eSBValid = SupportBarsValid.StubSupports _
                                 Or eSBValid = SupportBarsValid.FullSupports Or eSBValid = SupportBarsValid.OptionalSupports) And BPrevVertT Then
                                    ' if there is prairie bar support
                                    ' find out which prairie bars touch the sill/head
                                    oVSBList = GetPreviousVerticalGrilleBars(oGlass)
                                    ' if there are vertical bars adjacent
                                    If ((Not oVSBList Is Nothing)) Then
                                        ' for each prairie bar
                                        For Each oGrillebar In oVSBList
                                            ' Each qualifying vertical bar contributes its
                                            ' DrawStartX, and ReDim Preserve grows the array by
                                            ' one per bar. If none qualify, TSBoffset stays
                                            ' Nothing and no bars are built.
                                            If IsSupportBar(oGlass, oGrillebar, JoineryI) Then
                                                ' increase the array size
                                                ReDim Preserve TSBoffset(intSBtempcount)

                                                ' load the offset
                                                TSBoffset(intSBtempcount) = oGrillebar.DrawStartX

                                                ' up the spt counter by 1
                                                intSBtempcount = intSBtempcount + 1
                                            End If
                                        Next
                                    End If
                                End If
                                ' END - if support bar
                            End If
                        End If
                    End If
                End If

            ' Sides produce horizontal supports whose count comes from Number High, for the
            ' purposes that include vertical components or sides.
            Case CSOrientation.LeftSide, CSOrientation.RightSide
                Select Case JoineryI.SupportBarPurpose
                    Case SupportBarOrientations.VerticalComponentsOnly, SupportBarOrientations.AllComponents, SupportBarOrientations.SillAndSides
                        oVSB = oGlass.Questions("Number High")
                        If Not IsNothing(oVSB) Then
                            intSBwide = oVSB.CurrentFloatValue
                        End If
                        ' For these shapes only one side normally gets supports, unless the
                        ' division rule is ShortSide or one of the eyebrow rules, which leave the
                        ' count on both sides.
                        Select Case oGlass.GlassShape
                            ' For Glass shapes with two segments for head/sill
                            Case WindowTypes.Quadrilateral, WindowTypes.Arched_Qtr, WindowTypes.Poly_Extended_Quarter _
                                , WindowTypes.Triangle_Right_Angle, WindowTypes.Extended_Arched_Qtr _
                                , WindowTypes.Extended_Trapezoid
                                Select Case JoineryI.VerticalSupportBarDivision
                                    Case SupportBarDivision.ShortSide, SupportBarDivision.ExtEyebrowShortSideVisible _
                                        , SupportBarDivision.ExtQuarterEyebrowTallSideVisible
                                    Case Else
                                        Dim bBothExtEyebrows As Boolean = False
                                        ' This customization flag lets the three extended shapes
                                        ' keep supports on both sides.
                                        If JoineryI.SupportBarCustomization.ExtendedQuarterShapes_DrawBothHorizontalSupports Then
                                            Select Case oGlass.GlassShape
                                                Case WindowTypes.Triangle_Right_Angle, WindowTypes.Extended_Arched_Qtr, WindowTypes.Extended_Trapezoid
                                                    bBothExtEyebrows = True
                                            End Select
                                        End If

                                        If Not bBothExtEyebrows Then
                                            ' Otherwise the side matching the window facing loses
                                            ' its supports: a left-facing window zeroes the left
                                            ' side, a right-facing one the right side. Exit Select
                                            ' leaves only the facing Select.
                                            Select Case window.Facing
                                                Case FacingTypes.Left
                                                    If CurrentTempCSeg.Orientation = CSOrientation.LeftSide Then
                                                        intSBwide = 0
                                                        Exit Select
                                                    End If

                                                Case FacingTypes.Right
                                                    If CurrentTempCSeg.Orientation = CSOrientation.RightSide Then
                                                        intSBwide = 0
                                                        Exit Select
                                                    End If
                                            End Select
                                        End If
                                End Select
                            Case Else
                        End Select
                End Select
                ' Any other purpose ends with a count of 0, so no side supports are positioned.
                Select Case JoineryI.SupportBarPurpose
                    Case SupportBarOrientations.SillAndSides, SupportBarOrientations.AllComponents, SupportBarOrientations.VerticalComponentsOnly
                    Case Else
                        intSBwide = 0
                End Select
                If intSBwide > 0 Then
                    If bPrevHorzT = True Then
                        oVSBList = New GrilleBarList
                        ' Same check as for heads: existing horizontal bars set the positions only
                        ' when exactly as many qualify as Number High asks for.
                        oVSBList1 = GetPreviousHorizontalGrilleBars(oGlass)

                        If Not oVSBList1 Is Nothing Then
                            For Each oGrillebar In oVSBList1
                                If IsSupportBar(oGlass, oGrillebar, JoineryI) Then
                                    oVSBList.Add(oGrillebar)
                                End If
                            Next
                        End If

                        If intSBwide <> oVSBList.Count Then bPrevHorzT = False

                    End If

                    ' MidBarSupport is accepted here and in the prairie-bar branch below.
                    If (eSBValid = SupportBarsValid.MidBarSupport Or eSBValid = SupportBarsValid.StubSupports Or eSBValid = SupportBarsValid.FullSupports Or eSBValid = SupportBarsValid.OptionalSupports) And bPrevHorzT = False Then

                        ' The default vertical span is the DO height from eBorder. A quarter full
                        ' lite removes half the DO width and half a bar thickness: height 40, DO
                        ' width 30 and thickness 1 give 40 - 15 - 0.5 = 24.5.
                        If oGlass.GlassShape = WindowTypes.Quarter_Full_Lite Then
                            dblSBWide = sBorder - (dblDOWidth / 2) - (Grilleapp.BarThickness / 2)
                        Else
                            dblSBWide = sBorder
                        End If
                        ' determine the dimensions we will need to calc the offsets
                        tSBStartY = eBorder
                        ' The division rule may replace the span and start chosen above; any rule
                        ' not listed keeps them.
                        Select Case JoineryI.VerticalSupportBarDivision
                            ' BetweenPrairieBars uses the last head and last sill segments in
                            ' array order and spaces the supports between the bars FindPrairieBar
                            ' returns for them.
                            Case SupportBarDivision.BetweenPrairieBars
                                ' find the end points for the support bar offset
                                ' default the start
                                tSB2Start = eBorder

                                ' default the end
                                dblSB2Start = eBorder + sBorder
                                ' find the location of the head segment
                                For iCount = 0 To UBound(TempCSegs)
                                    Select Case TempCSegs(iCount).Orientation
                                        Case CSOrientation.Head
                                            oCompSeg = TempCSegs(iCount)
                                    End Select
                                Next
                                oAddedGB = FindPrairieBar(oGlass, oCompSeg, oGBList, True)
                                ' find the location of the sill segment
                                For iCount = 0 To UBound(TempCSegs)
                                    Select Case TempCSegs(iCount).Orientation
                                        Case CSOrientation.Sill
                                            oCompSeg = TempCSegs(iCount)
                                    End Select
                                Next
                                oAddedGB2 = FindPrairieBar(oGlass, oCompSeg, oGBList, True)

                                ' The span starts at the lower Y of the sill bar and ends at the
                                ' higher Y of the head bar; a missing bar keeps eBorder or eBorder
                                ' + sBorder.
                                If Not oAddedGB2 Is Nothing Then
                                    tSB2Start = oAddedGB2.DrawStartY
                                    If oAddedGB2.DrawStartY > oAddedGB2.DrawEndY Then
                                        tSB2Start = oAddedGB2.DrawEndY
                                    End If
                                End If

                                ' default the end
                                If Not oAddedGB Is Nothing Then
                                    dblSB2Start = oAddedGB.DrawStartY
                                    If oAddedGB.DrawStartY < oAddedGB.DrawEndY Then
                                        dblSB2Start = oAddedGB.DrawEndY
                                    End If
                                End If
                                ' find the difference
                                dblSBWide = dblSB2Start - tSB2Start
                                ' set the offset start point
                                tSBStartY = tSB2Start

                            ' ShortSide replaces the span with the short-side height when
                            ' GetDOShortSide reports a positive value; otherwise the DO height
                            ' stays.
                            Case SupportBarDivision.ShortSide
                                GetDOShortSide(oGlass, window, dblShortSide, JoineryI)

                                If dblShortSide > 0 Then
                                    dblSBWide = dblShortSide
                                End If

                                dblHBarDO = oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue

                                Call GetLadderCount(oGlass, oLadder)

                            Case SupportBarDivision.ExtQuarterEyebrowTallSideVisible, SupportBarDivision.ExtEyebrowShortSideVisible

                                ' The first arch-based bar in the list is the arc that bounds the
                                ' supports; without one, the span and start stay as set above.
                                For Each oGB In oGBList
                                    If oGB.GrilleBarType = GrilleBarTypes.Arch_Based_Line_Bar Then
                                        oSupportGrilleBar = oGB
                                        Exit For
                                    End If
                                Next

                                If Not oSupportGrilleBar Is Nothing Then
                                    ' dblSBBLoc is a horizontal distance from the arc center. For
                                    ' the tall-side rule it is the distance to the DO edge at
                                    ' DOStartX + DOWidth (left facing) or at DOStartX (otherwise),
                                    ' plus the Vertical Bar Daylight Opening answer and one bar
                                    ' thickness. Either the glass or the window facing left
                                    ' selects the left-facing formula.
                                    If JoineryI.VerticalSupportBarDivision = SupportBarDivision.ExtQuarterEyebrowTallSideVisible Then

                                        If oGlass.GlassFacing = FacingTypes.Left Or window.Facing = FacingTypes.Left Then
                                            dblSBBLoc = System.Math.Abs(oSupportGrilleBar.CenterX - dblDOStartX - dblDOWidth) + oGlass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue + Grilleapp.BarThickness
                                        Else
                                            dblSBBLoc = System.Math.Abs(dblDOStartX - oSupportGrilleBar.CenterX) + oGlass.Questions.Item("Vertical Bar Daylight Opening").CurrentFloatValue + Grilleapp.BarThickness
                                        End If
                                    Else

                                        ' Short-side rule: the distance from the center to
                                        ' DOStartX (left facing) or to DOStartX + DOWidth
                                        ' (otherwise), minus the Vertical Bar Daylight Opening
                                        ' answer.
                                        If oGlass.GlassFacing = FacingTypes.Left Or window.Facing = FacingTypes.Left Then
                                            dblSBBLoc = System.Math.Abs(oSupportGrilleBar.CenterX - dblDOStartX) - oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
                                        Else
                                            dblSBBLoc = System.Math.Abs(dblDOStartX + dblDOWidth - oSupportGrilleBar.CenterX) - oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
                                        End If
                                    End If

                                    ' Half-chord height: the inner edge of the arc bar has radius
                                    ' R - t/2, and at horizontal distance d its height above the
                                    ' center is sqrt((R - t/2)^2 - d^2). With R 20.5, t 1 and d 12
                                    ' that is sqrt(400 - 144) = 16. If d exceeds R - t/2,
                                    ' Math.Sqrt gets a negative argument and returns NaN.
                                    dblSBWide = System.Math.Sqrt(System.Math.Pow(oSupportGrilleBar.Radius - Grilleapp.BarThickness / 2, 2) - System.Math.Pow(dblSBBLoc, 2))

                                    ' The supports start at eBorder plus the Horizontal Bar
                                    ' Daylight Opening answer plus one bar thickness.
                                    tSBStartY = eBorder + oGlass.Questions.Item("Horizontal Bar Daylight Opening").CurrentFloatValue + Grilleapp.BarThickness

                                    ' The span runs from tSBStartY up to the arc: with CenterY 10
                                    ' and tSBStartY 5 + 2 + 1 = 8, the span is 16 + 10 - 8 = 18.
                                    dblSBWide = dblSBWide + oSupportGrilleBar.CenterY - tSBStartY

                                End If

                        End Select

                        ' Same even spacing as for heads, in Y: a span of 18 with 2 supports gives
                        ' a gap of 6 and offsets tSBStartY + 6 and tSBStartY + 12.
                        dblSBBWide = dblSBWide / (intSBwide + 1)

                        ReDim TSBoffset(intSBwide - 1)

                        TSBoffset(0) = tSBStartY + dblSBBWide

                        For iCount = 1 To UBound(TSBoffset)
                            TSBoffset(iCount) = TSBoffset(iCount - 1) + dblSBBWide
                        Next
                    ElseIf (eSBValid = SupportBarsValid.MidBarSupport Or eSBValid = SupportBarsValid.StubSupports Or eSBValid = SupportBarsValid.FullSupports Or eSBValid = SupportBarsValid.OptionalSupports) And bPrevHorzT Then
                        ' if there is prairie bar support
                        ' find out which prairie bars touch the sides
                        oVSBList = GetPreviousHorizontalGrilleBars(oGlass)
                        ' if there are horizontal bars adjacent
                        If ((Not oVSBList Is Nothing)) Then
                            ' for each prairie bar
                            For Each oGrillebar In oVSBList
                                ' Each qualifying horizontal bar contributes its DrawStartY,
                                ' growing the array one slot at a time.
                                If IsSupportBar(oGlass, oGrillebar, JoineryI) Then
                                    ' increase the array size
                                    ReDim Preserve TSBoffset(intSBtempcount)
                                    ' load the offset
                                    TSBoffset(intSBtempcount) = oGrillebar.DrawStartY
                                    ' up the spt counter by 1
                                    intSBtempcount = intSBtempcount + 1
                                End If
                            Next
                        End If
                        ' END - if support bar
                    End If

                    'END if same type or valid type
                End If

        End Select
        ' END - if within a Head or Sill

        Dim oTempGBList As New GrilleBarList
        Dim oLastSupportBar As GrilleBar
        ' position the support bars
        If Not IsNothing(TSBoffset) Then
            If TSBoffset.Length > 0 Then
                If oGBList.Count >= 1 Then
                    oLastSupportBar = oGBList(oGBList.Count - 1)
                End If

                ' FindPrairieBar on the current segment supplies the bar passed to every
                ' stub-style GetLineGrilleBar call below; full supports do not use it.
                oLastSupportBar = FindPrairieBar(oGlass, CurrentTempCSeg, oGBList, False)
                If Not IsNothing(TSBoffset) Then
                    If TSBoffset.Length > 0 Then
                        For iCount = 0 To UBound(TSBoffset)
                            ' capture x and y coordinates
                            Dim dblSBX As Single
                            Dim dblSBY As Single
                            ' Head and sill supports are vertical, at 1.5707963267948966 radians
                            ' (pi / 2). Each is placed at its offset X, at DOStartY for a sill or
                            ' DOStartY + DOHeight for a head.
                            Select Case CurrentTempCSeg.Orientation
                                Case CSOrientation.Head, CSOrientation.Sill
                                    dblSBX = TSBoffset(iCount)
                                    dblSBY = oGlass.DOStartY
                                    If CurrentTempCSeg.Orientation = CSOrientation.Head Then
                                        ' adjust the y coord for a head
                                        dblSBY = dblSBY + oGlass.DOHeight
                                    End If
                                    Dim bFullGBSupport As Boolean = False
                                    ' Only an odd count has a middle bar: with 5 offsets,
                                    ' Truncate(5 / 2) = 2 picks index 2, while 4 offsets pick
                                    ' none. Under MidBarSupport that middle bar becomes a full
                                    ' support and the rest become stubs; with 3 offsets, index 1
                                    ' is full and 0 and 2 are stubs.
                                    If iCount = System.Math.Truncate(TSBoffset.Length / 2) And Not (TSBoffset.Length Mod 2 = 0) Then
                                        bFullGBSupport = True
                                    End If
                                    Dim eSBVal As SupportBarsValid = eSBValid
                                    If bFullGBSupport And eSBVal = SupportBarsValid.MidBarSupport Then
                                        eSBVal = SupportBarsValid.FullSupports
                                    End If
                                    ' FullSupports uses the GetLineGrilleBar overload without a
                                    ' direction flag or neighbour bar. Every other style,
                                    ' including MidBarSupport for non-middle bars, uses the
                                    ' overload that takes the flag and oLastSupportBar.
                                    Select Case eSBVal
                                        Case SupportBarsValid.FullSupports
                                            ' create the new bars
                                            Dim SupportBarLine As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 1.5707963267948966, Grilleapp.BarThickness, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryType)
                                            oTempGBList.Add(SupportBarLine)

                                        Case Else
                                            Select Case CurrentTempCSeg.Orientation
                                                Case CSOrientation.Head

                                                    Dim oNewGrillebar As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 1.5707963267948966, Grilleapp.BarThickness, False, oLastSupportBar, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryI)

                                                    ' These flags are set on the new support. Head and
                                                    ' right-side stubs pass False and clear StartTouch;
                                                    ' sill and left-side stubs pass True and set it.
                                                    oNewGrillebar.StartTouch = False

                                                    ' StartTouch and EndTouch are always set opposite on
                                                    ' a stub: head and right-side stubs touch at the
                                                    ' end, sill and left-side stubs at the start.
                                                    oNewGrillebar.EndTouch = True

                                                    oTempGBList.Add(oNewGrillebar)


                                                Case CSOrientation.Sill
                                                    Dim oNewGrillebar As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 1.5707963267948966, Grilleapp.BarThickness, True, oLastSupportBar, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryI)

                                                    oNewGrillebar.StartTouch = True

                                                    oNewGrillebar.EndTouch = False

                                                    oTempGBList.Add(oNewGrillebar)
                                            End Select
                                    End Select

                                ' Side supports are horizontal, at angle 0, starting at the DO
                                ' start X at each offset Y; the same middle-bar rule decides full
                                ' or stub.
                                Case CSOrientation.LeftSide, CSOrientation.RightSide
                                    dblSBY = TSBoffset(iCount)
                                    dblSBX = dblDOStartX
                                    Dim bFullGBSupport As Boolean = False
                                    If iCount = System.Math.Truncate(TSBoffset.Length / 2) And Not (TSBoffset.Length Mod 2 = 0) Then
                                        bFullGBSupport = True
                                    End If
                                    Dim eSBVal As SupportBarsValid = eSBValid
                                    If bFullGBSupport And eSBVal = SupportBarsValid.MidBarSupport Then
                                        eSBVal = SupportBarsValid.FullSupports
                                    End If
                                    Select Case eSBVal
                                        Case SupportBarsValid.FullSupports
                                            ' create the new bars

                                            Dim SupportBarLine As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 0, Grilleapp.BarThickness, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryI)
                                            oTempGBList.Add(SupportBarLine)

                                        Case Else
                                            Select Case CurrentTempCSeg.Orientation
                                                Case CSOrientation.RightSide
                                                    Dim oNewGrillebar As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 0, Grilleapp.BarThickness, False, oLastSupportBar, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryI)

                                                    ' Same rule as for the head: the new support gets
                                                    ' StartTouch cleared, matching the False passed above.
                                                    oNewGrillebar.StartTouch = False
                                                    oNewGrillebar.EndTouch = True
                                                    oTempGBList.Add(oNewGrillebar)

                                                Case CSOrientation.LeftSide
                                                    Dim oNewGrillebar As GrilleBar = GetLineGrilleBar(dblSBX, dblSBY, 0, Grilleapp.BarThickness, True, oLastSupportBar, oGlass, JoineryType.InteriorGrilles.Glass, JoineryType.InteriorGrilles.Glass, JoineryI)
                                                    ' The new support gets StartTouch set,
                                                    ' matching the True passed above.
                                                    oNewGrillebar.StartTouch = True
                                                    oNewGrillebar.EndTouch = False
                                                    oTempGBList.Add(oNewGrillebar)
                                            End Select
                                    End Select
                            End Select
                            ' END - for each offset
                        Next
                        Array.Clear(TSBoffset, 0, TSBoffset.Length)
                    End If
                End If
            End If
        End If

        ' Only the new supports are returned. oGBList gains no bars here.
        Return oTempGBList
    End Function

End Class
