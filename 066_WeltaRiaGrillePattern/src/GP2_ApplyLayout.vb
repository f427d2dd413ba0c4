' Builds the grille bars for each glass pane of the window and stores them in the class-level
' GrilleBars list. ApplyLayout first prepares shared state: it sets up or validates questions,
' looks up the joinery and may reorder the panes. For each pane it then resolves the division
' basis and daylight opening, draws any surround and computes per-rung ladder offsets. It walks
' the comp segments twice, horizontal components and then sides, turning each rung into line,
' radius or shape-specific bars. Support, Frank and spoke bars are added on top, the Standard
' answer is recomputed and lite counts are calculated. Finally the pane order is restored and
' bring-through questions on Typical panes are locked.
Imports System.Math
Imports WeltaRia.Interface

Partial Public Class GP2

    Inherits clsGrillePattern

#Region " Methods "
    ''' <summary>
    ''' Lays out the grilles for the window's panes. It returns at once, leaving GrilleBars
    ''' untouched, when there is no glass, no engine, no grille application, or the application's
    ''' display name is None. Each pane's bars are built in a local list and then appended to
    ''' GrilleBars, so GrilleBars ends up holding the bars of the processed panes in loop order.
    ''' Drawing problems are reported through AddPatternLimitation on the pane's questions.
    ''' Exceptions are caught only around the radius-bar drawing of each rung.
    ''' </summary>
    Public Overrides Sub ApplyLayout()
        'Key Routine
        Dim NewGlass As Glass
        ' Scratch holder for whichever question is being read or locked. It is reassigned many
        ' times, so it never carries meaning from one block to the next.
        Dim localq As Question
        ' Becomes True when any pane's division type contains the text Custom. It is checked once,
        ' before the main loop, to decide whether standard prairie numbering is applied.
        Dim IsCustom As Boolean
        ' True when the horizontal bring-through question is visible and answered Yes on the
        ' current pane. It is reset for each pane.
        Dim ValidHorz As Boolean
        ' True when the vertical bring-through question is visible and answered Yes or Custom
        ' Aligned. It also changes which offset branch is taken for side components.
        Dim ValidVert As Boolean
        ' Shared loop counter. It serves as the ladder rung index in the bar passes, as a merge
        ' index for surround bars, as a question suffix counter in the Frank section and as the
        ' spoke counter.
        Dim i As Integer
        Dim SegCount As Integer
        ' StartIndex and EndIndex bound the rung loop. StartIndex stays 0, and EndIndex is the
        ' ladder count for the orientation minus one.
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim Seg As ISegment
        Dim Horz As String
        Dim LeftSide As String
        ' Per-pane working list, one letter apart from the class-level GrilleBars. It is recreated
        ' for each pane and appended to GrilleBars at the end of that pane.
        Dim GrillesBars As New GrilleBarList
        Dim PrevH As New GrilleBarList
        Dim PrevV As New GrilleBarList
        ' The four support lists get the last bar added for each orientation as rungs are drawn.
        ' They are created once here and are not recreated per pane, so they keep entries from
        ' earlier panes. The Frank section reads their final entries as end stops.
        Dim HeadSupportBars As New GrilleBarList
        Dim LeftSupportBars As New GrilleBarList
        Dim RightSupportBars As New GrilleBarList
        Dim SillSupportBars As New GrilleBarList
        Dim gothicBars As GrilleBarList
        ' Glass whose daylight opening describes the cut-length outline handed to the bar
        ' builders. It is assigned only in the surround and cut-length branches, so a pane that
        ' takes neither keeps the previous pane's value.
        Dim CutLengthGlass As Glass
        ' Internal cut-length glass. It is set only when internal bars have thickness and are
        ' drawn to cut length, and otherwise keeps its earlier value.
        Dim internalCutLengthGlass As Glass
        Dim x() As Double
        Dim Ag As Double
        ' Daylight opening extents filled by GetDOWidth and GetDOHeight. They bound the vertical
        ' reference lines and the MinDistance tests for curved supports.
        Dim DOStartX As Single
        Dim DOStartY As Single
        Dim DOWidth As Single
        Dim DOHeight As Single
        Dim DOSegments As SegmentList
        ' Rung counts per side (head, left, right, sill) read from the pane's questions.
        ' CheckLadderCounts is a second copy used only in the ladder Standard test.
        Dim LadderCounts As LadderSegs
        Dim CheckLadderCounts As LadderSegs
        ' Set for arched panes under DO sizing when the bring-through option requires matching. It
        ' is never cleared inside the loop, so once set it stays set for later panes.
        Dim TruncateDivValue As Boolean
        ' Offsets per rung for each side, produced by GetOffsets. They are copied into the four
        ' offset arrays below.
        Dim BarOffsets As Offsets
        Dim TRadSegment As RadiusSegment
        Dim SpokeBar As GrilleBar
        Dim CurvedBar As GrilleBar
        ' Arc length of the last radius DO segment seen in the spoke section. It is only
        ' reassigned when a radius segment is found.
        Dim TotalLength As Single
        Dim ExteriorSurroundBars As GrilleBarList
        Dim InternalSurroundBars As GrilleBarList
        Dim SideOff As Single
        Dim VertOff As Single
        ' compoffsets holds the offset applied to each orientation for the current rung.
        ' compoffsets1 carries only the corrected head offset for the second comp pass on arcs.
        Dim compoffsets As CompSettings
        Dim compoffsets1 As CompSettings
        ' Half the angular span of an offset arc. It shifts BarAngle from the end angle toward the
        ' arc's middle.
        Dim startbarOffset As Single
        Dim QuarterLeftPt1 As Point, QuarterLeftPt2 As Point
        Dim QuarterRightPt1 As Point, QuarterRightPt2 As Point
        Dim HalfPt1 As Point, HalfPt2 As Point
        Dim LeftSideText As String
        Dim LastLeftBar As GrilleBar
        Dim LastRightBar As GrilleBar
        Dim LastHeadBar As GrilleBar
        Dim LastSillBar As GrilleBar
        ' FrankBarY is the middle of the chosen Frank basis relative to window StartY. It is used
        ' as the fallback height when the computed Frank bar height falls outside range.
        Dim FrankBarY As Single
        ' Reused value. It is first the vertical gap between the last head bar and the main Frank
        ' bar, and later the horizontal span between the last left and right bars.
        Dim mudge As Single
        ' Frank lite size. It is read from its question when present and is not reset between
        ' panes before the non-positive default test.
        Dim FrankSize As Single
        'Is there a full Horizontal bar
        Dim FullminiHBAR As Boolean = False
        'Is there a full Vertical bar
        Dim FullminiVBAR As Boolean = False
        ' Number Wide value used to skip the middle spoke on some shapes. It stays 0 unless the
        ' Number Wide question is visible.
        Dim FrankNwide As Integer

        ' In VB, Or evaluates every operand, but the trailing OrElse still short-circuits. The
        ' DisplayName read is therefore skipped when Grilleapp is Nothing, because the left part
        ' is already True.
        If glass.Count = 0 Or grilleEngine Is Nothing Or Grilleapp Is Nothing _
        OrElse Grilleapp.DisplayName = "None" Then Exit Sub

        ' The first pane's question count alone decides between building the question set and
        ' re-validating the existing answers. The other panes are not consulted here.
        If glass(0).Questions.Count = 0 Then
            Initialize()
        Else
            Validate_Questions()
        End If
        ' GrilleBars is the class-level output. It is emptied once here and refilled pane by pane
        ' at the end of each iteration of the main loop.
        GrilleBars.Clear()

        'IsCustom adding to find shape string on Custom Glass
        For Each NewGlass In glass
            ' A substring test, so any division type whose text contains Custom counts.
            If InStr(NewGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                IsCustom = True
            End If
        Next

        ' Joinery from the first pane decides whether panes are reordered. JoineryI is looked up
        ' again for each pane inside the main loop.
        If glass.Count > 0 Then
            JoineryI = GetPatternJoineryType(glass(0))
        End If

        'Code to possibly reorder glass.  Glass1 would be first pattern design 
        'drawn.
        OrigWindowGlassList = glass
        ' The flag is captured now because JoineryI is reassigned for each pane later. Undoing the
        ' reorder after the loop must follow the same decision that caused it here.
        Dim blnGlassReordered As Boolean = JoineryI.ReorderGlass
        If JoineryI.ReorderGlass Then ReorderGlass(False)

        ' The Exit For makes SetStandardPrairieNum run at most once. It runs only when no pane is
        ' custom; the loop variable is not otherwise used.
        For Each NewGlass In glass
            If Not IsCustom Then
                SetStandardPrairieNum()
                Exit For
            End If
        Next

        ValidateGAIandGlass()

        Dim bcomp As Integer
        Dim KeepC As Integer
        Dim KeepCount As Integer
        Dim ApplyAngle As Boolean
        Dim TotalLength2 As Single
        Dim TRadiusTS As Single
        Dim DivisionStartPoint As DivisionStartPointEnum
        Dim divisionEndPoint As DivisionType
        Dim BarAngle As Single
        Dim FinalAng As Single
        Dim bHasSurround As Boolean
        Dim HeadOffset() As Single
        Dim SillOffset() As Single
        Dim leftoffsets() As Single
        Dim rightoffsets() As Single
        Dim SpokeSegments As SegmentList
        Dim MidBar As Boolean
        Dim Ax As Single, Ay As Single
        Dim SurroundSegs As SegmentList
        Dim SideSurroundBars As GrilleBarList
        Dim Segments As SegmentList
        Dim SegArray() As CompSegment
        Dim CalcSegArray() As CompSegment
        Dim SegArray2() As CompSegment
        Dim CalcSegArray2() As CompSegment
        Dim SpokeBars As GrilleBarList
        ' Support bars produced while drawing curved shapes in the horizontal pass. Near-vertical
        ' line bars in the side pass try to stop against these. The list is recreated for each
        ' pane before the passes.
        Dim sillslist As GrilleBarList
        Dim StandardFound As Boolean
        Dim gvbars As String
        Dim gHbars As String
        ' Maps each comp segment that produced bars on its last rung to the offset comp array it
        ' came from. AddSupportGrilleBars later draws support bars from these pairs. ContainsKey
        ' is checked before adding, so a key is stored once.
        Dim SupportBarSegs As Dictionary(Of CompSegment, CompSegment())
        Dim SupportBarType As SupportBarsValid
        Dim linecompAngle As Double
        Dim LineSegAngle As Double
        Dim SupportBar As GrilleBar
        Dim CopingBar As GrilleBar
        Dim LastGB As GrilleBar
        ' BarProblem is the result for one bar, and HasBarProblem records that at least one bar of
        ' the rung failed. Together they drive a single limitation message per rung.
        Dim BarProblem As Boolean
        Dim HasBarProblem As Boolean
        Dim rightgrille As CompSegment
        Dim LineSeg As LineSegment
        Dim tempgrillebar3 As GrilleBar
        Dim tempgrillebar4 As GrilleBar
        ' Shape of the current pane, copied once per drawn arc so that nested Select Case blocks
        ' can test it.
        Dim ShapeType As WindowTypes
        Dim arct As Single
        Dim SBOffset As Single
        ' These act as 0/1 flags combined with Or. They decide whether a second support bar lies
        ' far enough from the DLO bottom to keep.
        Dim CheckHorzBar As Integer
        Dim CheckDODLO As Integer
        'Quarter round support bars
        Dim QRSupports As Boolean
        Dim RadGrillePoint As GrilleBar
        Dim SupportX As Single
        Dim SupportY As Single
        Dim LOff As Single
        Dim ROff As Single
        Dim GBarRad As Single
        Dim BarCenterY As Single
        Dim DeltaX As Single
        Dim ArcY As Single
        Dim OrigX As Single
        Dim VertRefBar As GrilleBar
        Dim VertRefBarR As GrilleBar
        Dim MirrorBar As GrilleBar
        Dim MirrorBarR As GrilleBar
        Dim MirrorX As Single
        Dim MirrorXR As Single
        Dim LineSeg1 As LineSegment
        Dim LineSeg2 As LineSegment
        Dim TRadSegment2 As RadiusSegment
        Dim TRadSegment3 As RadiusSegment
        'Half round support bars
        Dim HRSupports As Boolean
        Dim HalfBar As GrilleBar
        Dim LeftRefBar As GrilleBar
        Dim RightRefBar As GrilleBar
        Dim HalfRadSeg As RadiusSegment
        Dim HalfLineSeg As LineSegment
        Dim SpringLineSeg As LineSegment
        Dim HalfSupportX As Single
        Dim HalfSupportY As Single
        Dim HalfLeftOff As Single
        Dim HalfRad As Single
        Dim HalfCenterY As Single
        Dim HalfDeltaX As Single
        Dim HalfArcY As Single
        Dim tempGrillebar As GrilleBar
        Dim SplitSill As Boolean
        Dim LastHeadSupport As GrilleBar
        Dim SBSplitGrilleBars As GrilleBarList
        Dim DupBars As GrilleBar
        Dim FrankTypeLiteW As Single
        Dim FrankBarDOHeight As Single
        Dim FrankBarX As Single
        Dim LitePattern As FLWType
        Dim FullHbar As GrilleBar
        Dim FrankBar As GrilleBar
        Dim OD As Single
        Dim NumWide As Integer
        ' Equal X positions for the extra vertical Frank bars, returned by GetEqualDivisions.
        Dim Multi As List(Of Single)
        Dim SpokeSupportType As SupportBarsValid
        Dim SkipSpoke As Boolean
        Dim SpokeDrawn As Boolean
        Dim NumofSpokes As Integer
        Dim LockQuestion As Question

        If Not Grilleapp Is Nothing Then
            ' Each pane is processed in turn. Several values declared above are not reset here and
            ' keep values from earlier panes unless reassigned: the cut-length glasses, the
            ' support bar lists, TotalLength, FrankSize, SideOff, VertOff, CurvedBar and
            ' TruncateDivValue.
            For Each NewGlass In glass
                Dim currglassshape As WindowTypes = NewGlass.GlassShape

                'Assign bar width
                Dim BarW As Single = Grilleapp.BarThickness

                'Reset the Facing in case it got messed up
                If IsNothing(NewGlass.GlassFacing) AndAlso Not window.Facing = FacingTypes.BothLeftAndRight Then
                    ' The window facing becomes the pane's facing. The quarter round branches
                    ' below test this value to pick the left or right support side.
                    NewGlass.GlassFacing = window.Facing
                End If

                ' Clearing the limitations first means the AddPatternLimitation calls in this run
                ' describe only the current layout.
                If Not NewGlass.Questions("Pattern Limitations") Is Nothing Then
                    NewGlass.Questions("Pattern Limitations").CurrentStringValue = Nothing
                End If

                'Initialize this list for each glass
                'Bar objects attach to this list
                GrillesBars = New GrilleBarList

                'Paint in some basic info
                'Assign the pattern name, color & visibility
                SetVisibility(NewGlass)
                ' Each pane can have its own joinery, so JoineryI is refreshed before any
                ' pane-specific setting is read from it.
                JoineryI = GetPatternJoineryType(NewGlass)

                'exit if no division selected
                If NewGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then
                    ' Skips drawing, offsets and the Standard check. It still reaches CalcNumLites
                    ' at the NoDivision label, so lite counts are updated even with no grilles.
                    GoTo NoDivision
                End If

                'value to control based on types of division
                DivisionStartPoint = JoineryI.DivisionStartPoint
                divisionEndPoint = JoineryI.DivisionEndPoint
                If NewGlass.Questions("Custom Specify Type").Visible Then
                    Select Case NewGlass.Questions("Custom Specify Type").CurrentStringValue
                        Case "CL Coordinates from Glass"
                            DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass
                            divisionEndPoint = DivisionType.CenterLine
                        Case "CL Coordinates from OS Unit"
                            DivisionStartPoint = DivisionStartPointEnum.Based_From_OS_Frame
                            divisionEndPoint = DivisionType.CenterLine
                        Case "Daylight Opening"
                            DivisionStartPoint = DivisionStartPointEnum.Based_From_DaylightOpening
                            divisionEndPoint = DivisionType.DaylightOpening
                    End Select
                End If

                'Support Bar Type (full or just the center two)
                SupportBarType = GetsupportBarType(NewGlass, JoineryI)

                'Get the daylight opening
                GetDOWidth(NewGlass, window, DOStartX, DOWidth, JoineryI)
                GetDOHeight(NewGlass, window, DOStartY, DOHeight, JoineryI)

                'Assign the segments used to define the grille dimensions
                If DivisionStartPoint = DivisionStartPointEnum.Based_From_DaylightOpening Then
                    DOSegments = NewGlass.DOSegments
                ElseIf DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                    DOSegments = NewGlass.GlassSegments
                ElseIf DivisionStartPoint = DivisionStartPointEnum.Based_From_OS_Frame Then
                    If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_Glass Then
                        DOSegments = NewGlass.GlassSegments
                    Else
                        DOSegments = NewGlass.DOSegments
                    End If
                End If

                ' Reset per pane so a pane without a surround does not reuse the previous pane's
                ' surround bars or outline segments.
                SideSurroundBars = New GrilleBarList
                SurroundSegs = New SegmentList
                bHasSurround = UnitHasSurround(JoineryI)
                ' Up to three surround layers (exterior, internal, interior) are drawn into the
                ' shared SurroundSegs. The interior bars then absorb the other layers' segments,
                ' and the combined outline becomes CutLengthGlass.
                If bHasSurround Then

                    SurroundSegs = New SegmentList

                    ' For the exterior layer, the coping offsets replace the surround offsets and
                    ' are then zeroed on the joinery object. The surround is therefore positioned
                    ' from the DLO by these values alone.
                    If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then

                        'We need to change the basepoint for the external shape whether its taking from glass or DLO or OS 
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO =
                            JoineryI.ExteriorGrilles.CopingOffsetHead

                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO =
                            JoineryI.ExteriorGrilles.CopingOffsetSide

                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO =
                            JoineryI.ExteriorGrilles.CopingOffsetSill

                        ' Zeroing happens on JoineryI itself. Any later reader of these coping
                        ' offsets on the same joinery object sees 0.
                        JoineryI.ExteriorGrilles.CopingOffsetSill = 0
                        JoineryI.ExteriorGrilles.CopingOffsetSide = 0
                        JoineryI.ExteriorGrilles.CopingOffsetHead = 0

                        Select Case JoineryI.ExteriorGrilles.CopingStartPoint
                            Case DivisionStartPointEnum.Based_From_DaylightOpening
                                'No changes needed since the values are initialized from DLO

                            Case DivisionStartPointEnum.Based_From_Glass
                                ' When the coping is based on glass, the surround width is added
                                ' to each offset. For example, a 1.0 head coping offset with a
                                ' 0.75 surround head width places the surround head 1.75 from the
                                ' DLO.
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO +=
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth

                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO +=
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth

                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO +=
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth

                        End Select

                        ' The exterior surround bars are not added to the pane directly. Their
                        ' segments are merged into the interior surround bars further down.
                        ExteriorSurroundBars = DrawSurround(NewGlass,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth,
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth, SurroundSegs,
                        JoineryI.ExteriorGrilles.CopingStartPoint)
                    End If

                    If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then

                        ' The internal layer repeats the exterior steps: coping offsets become
                        ' surround offsets, are zeroed, and are widened by the surround width when
                        ' based on glass.
                        JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO =
                            JoineryI.InternalGrilles.CopingOffsetHead

                        JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO =
                            JoineryI.InternalGrilles.CopingOffsetSide

                        JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO =
                            JoineryI.InternalGrilles.CopingOffsetSill

                        JoineryI.InternalGrilles.CopingOffsetSill = 0
                        JoineryI.InternalGrilles.CopingOffsetSide = 0
                        JoineryI.InternalGrilles.CopingOffsetHead = 0

                        Select Case JoineryI.InternalGrilles.CopingStartPoint
                            Case DivisionStartPointEnum.Based_From_DaylightOpening
                                'No changes needed since the values are initialized from DLO

                            Case DivisionStartPointEnum.Based_From_Glass
                                JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO +=
                                JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth

                                JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO +=
                                JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth

                                JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO +=
                                JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth

                        End Select

                        ' Kept only so its segments can be merged into the interior bars' internal
                        ' segment collections.
                        InternalSurroundBars = DrawSurround(NewGlass,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth,
                            JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth, SurroundSegs,
                            JoineryI.InternalGrilles.CopingStartPoint)

                    End If

                    ' For the interior layer, the coping offsets are added to the existing
                    ' surround offsets, not substituted, before being zeroed.
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO +=
                    JoineryI.InteriorGrilles.CopingOffsetHead

                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO +=
                        JoineryI.InteriorGrilles.CopingOffsetSide

                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO +=
                        JoineryI.InteriorGrilles.CopingOffsetSill

                    JoineryI.InteriorGrilles.CopingOffsetSill = 0
                    JoineryI.InteriorGrilles.CopingOffsetSide = 0
                    JoineryI.InteriorGrilles.CopingOffsetHead = 0

                    Select Case JoineryI.InteriorGrilles.CopingStartPoint
                        Case DivisionStartPointEnum.Based_From_DaylightOpening
                            'No changes needed since the values are initialized from DLO

                        Case DivisionStartPointEnum.Based_From_Glass
                            JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO +=
                            JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth

                            JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO +=
                                JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth

                            JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO +=
                                JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth

                    End Select

                    ' The interior surround is first drawn from the DLO basis. When interior bars
                    ' are drawn to cut length it is redrawn from the interior coping start point,
                    ' and that result replaces this one.
                    SideSurroundBars = DrawSurround(NewGlass,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, SurroundSegs,
                        DivisionStartPointEnum.Based_From_DaylightOpening)

                    If JoineryI.InteriorGrilles.DrawGrilleBars And JoineryI.InteriorGrilles.DrawToCutLength Then

                        SideSurroundBars = DrawSurround(NewGlass,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth,
                        JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, SurroundSegs,
                        JoineryI.InteriorGrilles.CopingStartPoint)
                    End If

                    ' Without an interior surround, the bar objects are kept but emptied.
                    ' Position-based merging below then still pairs them with the exterior and
                    ' internal lists.
                    If JoineryI.InteriorGrilles.SurroundSettings.HasSurround = False Then
                        For Each SurroundBar As GrilleBar In SideSurroundBars
                            SurroundBar.GrilleBarSegments.Clear()
                        Next
                    End If

                    If Not IsNothing(SideSurroundBars) Then
                        'Merge the exterior and internal surround segments into the interior surround bars
                        If Not IsNothing(ExteriorSurroundBars) AndAlso ExteriorSurroundBars.Count = SideSurroundBars.Count Then
                            For i = 0 To ExteriorSurroundBars.Count - 1
                                SupportBar = SideSurroundBars(i)
                                CopingBar = ExteriorSurroundBars(i)
                                If Not IsNothing(SupportBar) AndAlso Not IsNothing(CopingBar) Then
                                    ' Exterior segments go to the air-space collection of the
                                    ' matching interior bar.
                                    SupportBar.GrilleBarSegmentsAirSpace.AddRange(CopingBar.GrilleBarSegments)
                                End If
                            Next

                        End If

                        If Not IsNothing(InternalSurroundBars) AndAlso InternalSurroundBars.Count = SideSurroundBars.Count Then
                            For i = 0 To InternalSurroundBars.Count - 1
                                SupportBar = SideSurroundBars(i)
                                CopingBar = InternalSurroundBars(i)
                                If Not IsNothing(SupportBar) AndAlso Not IsNothing(CopingBar) Then
                                    ' Internal segments go to the internal collection of the
                                    ' matching interior bar.
                                    SupportBar.GrilleBarSegmentsInternal.AddRange(CopingBar.GrilleBarSegments)
                                End If
                            Next
                        End If

                    End If

                    ' SurroundSegs is filled through the DrawSurround calls above. When it holds
                    ' segments, a new glass is built whose daylight opening is the surround
                    ' outline, and it is passed to the bar builders as CutLengthGlass.
                    If SurroundSegs.Count > 0 Then

                        CutLengthGlass = New Glass

                        ' GetOAValues sets the new glass's DO extents from the outline. Its shape,
                        ' facing, size, position and glass segments are copied from the pane, and
                        ' its DO segments are the surround outline.
                        GetOAValues(SurroundSegs, CutLengthGlass.DOStartX, CutLengthGlass.DOStartY, CutLengthGlass.DOWidth, CutLengthGlass.DOHeight)

                        CutLengthGlass.GlassFacing = NewGlass.GlassFacing
                        CutLengthGlass.GlassSegments = NewGlass.GlassSegments
                        CutLengthGlass.GlassShape = NewGlass.GlassShape
                        CutLengthGlass.Height = NewGlass.Height
                        CutLengthGlass.StartX = NewGlass.StartX
                        CutLengthGlass.StartY = NewGlass.StartY
                        CutLengthGlass.Width = NewGlass.Width
                        CutLengthGlass.DOSegments = SurroundSegs
                    End If

                ElseIf JoineryI.InteriorGrilles.DrawToCutLength Then

                    ' Without a surround, the interior cut-length glass comes from
                    ' GetCutLengthGlass, which leaves it on the interior grille settings where it
                    ' is read back on the next line.
                    GetCutLengthGlass(NewGlass, JoineryI.InteriorGrilles)
                    CutLengthGlass = JoineryI.InteriorGrilles.Glass

                End If

                ' Internal cut-length glass is prepared only when internal bars have a thickness
                ' and are drawn to cut length. Otherwise internalCutLengthGlass keeps its earlier
                ' value.
                If JoineryI.InternalGrilles.BarThickness > 0 And JoineryI.InternalGrilles.DrawToCutLength Then

                    GetCutLengthGlass(NewGlass, JoineryI.InternalGrilles)
                    internalCutLengthGlass = JoineryI.InternalGrilles.Glass

                End If

                ' The exterior cut-length glass is prepared unconditionally. Its result stays on
                ' JoineryI.ExteriorGrilles and is not read back in this method.
                GetCutLengthGlass(NewGlass, JoineryI.ExteriorGrilles)

                ' The bar selections are plain text, tested with InStr for words such as Left,
                ' Right, Center, Top and Bottom to decide which sides get bars.
                LeftSide = NewGlass.Questions("Vertical Bars").CurrentStringValue
                Horz = NewGlass.Questions("Horizontal Bars").CurrentStringValue

                'set the ladder counts list
                GetLadderCount(NewGlass, LadderCounts)
                ' GetOffsets turns the rung counts into one offset per rung for the head, sill,
                ' left and right sides, all stored in BarOffsets.
                GetOffsets(NewGlass, DOSegments, LadderCounts, DivisionStartPoint, divisionEndPoint, BarOffsets, x)

                'Get the support bar offsets
                HeadOffset = BarOffsets.HeadOffsets
                ' Each offset array is indexed by rung number in the passes below, so it must hold
                ' at least as many entries as that side's ladder count.
                SillOffset = BarOffsets.SillOffsets
                leftoffsets = BarOffsets.LeftOffsets
                rightoffsets = BarOffsets.RightOffsets

                'determine if the division type is valid based on if there is a valid divider for it
                ValidHorz = False

                ' Visibility of the horizontal bring-through question is read from this pane, as
                ' in the vertical test below.
                If Not IsNothing(NewGlass.Questions("Bring Horizontal Bars Through")) _
                AndAlso (NewGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" _
                And NewGlass.Questions("Bring Horizontal Bars Through").Visible) Then
                    ValidHorz = True
                End If

                If ValidHorz Then
                    ' Previous panes' horizontal bars, fetched for bring-through alignment.
                    PrevH = GetPreviousHorizontalGrilleBars(NewGlass)
                End If

                ValidVert = False
                If Not IsNothing(NewGlass.Questions("Bring Vertical Bars Through")) _
                AndAlso ((NewGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes" _
                Or NewGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned") _
                And NewGlass.Questions("Bring Vertical Bars Through").Visible) Then
                    ValidVert = True
                End If

                If ValidVert Then
                    If NewGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                        ' Custom Aligned takes previous points, while Yes takes the previous
                        ' panes' vertical bars.
                        PrevV = GetPreviousPoints(NewGlass)
                    Else
                        PrevV = GetPreviousVerticalGrilleBars(NewGlass)
                    End If
                End If

                ' Under DO sizing, arched panes truncate the division value in two cases: when the
                ' joinery must match any division type, or when a Typical division must match.
                If JoineryI.BringThroughOption = BringThroughOptions.MustMatchAnyGDT Then
                    Select Case NewGlass.GlassShape
                        Case WindowTypes.Arched
                            If JoineryI.DOSizing Then TruncateDivValue = True
                    End Select
                End If
                If InStr(NewGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 _
                AndAlso JoineryI.BringThroughOption = BringThroughOptions.MustMatch Then
                    Select Case NewGlass.GlassShape
                        Case WindowTypes.Arched
                            If JoineryI.DOSizing Then TruncateDivValue = True
                    End Select
                End If

                If ValidHorz = True Or ValidVert = True And TruncateDivValue = True Then
                    'Get Previous Bar Reference Values
                    If Not IsNothing(SillOffset) AndAlso SillOffset.Length > 0 Then
                        ' SideOff takes the first sill offset, or the first head offset when there
                        ' are no sill offsets. With neither, it keeps its value from an earlier
                        ' pane.
                        SideOff = SillOffset(0)
                    ElseIf Not IsNothing(HeadOffset) AndAlso HeadOffset.Length > 0 Then
                        SideOff = HeadOffset(0)
                    End If
                    ' The horizontal bar daylight opening question records that first offset and
                    ' is locked. For a DLO start and DLO end: sill offset 2, LightSpeedWidthOffset
                    ' 0.25 and a 0.75 bar give 2 + 0.25 + 0.375 = 2.625, stored as -2.625.
                    localq = NewGlass.Questions("Horizontal Bar Daylight Opening")
                    If Not IsNothing(localq) Then
                        Select Case DivisionStartPoint
                            Case DivisionStartPointEnum.Based_From_DaylightOpening
                                SideOff += JoineryI.LightSpeedWidthOffset
                            Case DivisionStartPointEnum.Based_From_Glass
                                SideOff += JoineryI.LightSpeedWidthOffset
                            Case DivisionStartPointEnum.Based_From_OS_Frame
                        End Select
                        Select Case divisionEndPoint
                            Case DivisionType.DaylightOpening
                                SideOff += BarW / 2
                            Case DivisionType.CenterLine
                        End Select
                        localq.CurrentFloatValue = -SideOff
                        localq.Locked = True
                    End If
                End If
                If ValidVert = True Or ValidHorz = True And TruncateDivValue = True Then
                    If Not IsNothing(leftoffsets) AndAlso leftoffsets.Length > 0 Then
                        ' VertOff repeats the horizontal derivation for verticals, using the first
                        ' left offset, or the first right offset when there are no left offsets.
                        VertOff = leftoffsets(0)
                    ElseIf Not IsNothing(rightoffsets) AndAlso rightoffsets.Length > 0 Then
                        VertOff = rightoffsets(0)
                    End If
                    ' Same sign and lock handling as the horizontal question. An OS-frame start
                    ' and a centre-line end add nothing to the first offset.
                    localq = NewGlass.Questions("Vertical Bar Daylight Opening")
                    If Not IsNothing(localq) Then
                        Select Case DivisionStartPoint
                            Case DivisionStartPointEnum.Based_From_DaylightOpening
                                VertOff += JoineryI.LightSpeedWidthOffset
                            Case DivisionStartPointEnum.Based_From_Glass
                                VertOff += JoineryI.LightSpeedWidthOffset
                            Case DivisionStartPointEnum.Based_From_OS_Frame
                        End Select
                        Select Case divisionEndPoint
                            Case DivisionType.DaylightOpening
                                VertOff += BarW / 2
                            Case DivisionType.CenterLine
                        End Select
                        localq.CurrentFloatValue = -VertOff
                        localq.Locked = True
                    End If
                End If
                ' The daylight opening questions may have just been written, so visibility is
                ' refreshed and offsets are recomputed before any bar is drawn from them.
                If ValidHorz = True Or ValidVert = True Then
                    SetVisibility(NewGlass)
                    'Need to grab these values again since we changed to actual daylight opening
                    GetOffsets(NewGlass, DOSegments, LadderCounts, DivisionStartPoint, divisionEndPoint, BarOffsets, x)
                    HeadOffset = BarOffsets.HeadOffsets
                    SillOffset = BarOffsets.SillOffsets
                    leftoffsets = BarOffsets.LeftOffsets
                    rightoffsets = BarOffsets.RightOffsets
                End If

                'Assign which segments will be used to draw the gillebars
                Segments = New SegmentList
                ' Drawing segments follow the joinery's own start point, not the Custom Specify
                ' Type override applied above. An OS-frame basis uses DO segments here.
                Select Case JoineryI.DivisionStartPoint
                    Case DivisionStartPointEnum.Based_From_DaylightOpening
                        Segments = NewGlass.DOSegments
                    Case DivisionStartPointEnum.Based_From_OS_Frame
                        Segments = NewGlass.DOSegments
                    Case Else '.Based_From_Frame, .Based_From_Glass
                        Segments = NewGlass.GlassSegments
                End Select

                'Assign which side of comp will be drawn
                SegArray = GetCompSegments(Segments, NewGlass.GlassShape, NewGlass.GlassFacing) 'choose segments based on glass shape & facing

                ' A pass with zero offsets gives the base comp array. Each rung's offset array is
                ' compared with it by orientation and by radius centre or line angle.
                compoffsets = New CompSettings
                SegArray = CalcCompLengths(SegArray, compoffsets)

                'Keep track of the list of sills
                sillslist = New GrilleBarList()
                SupportBarSegs = New Dictionary(Of CompSegment, CompSegment())

                ' Two passes over the comp segments. KeepCount 0 draws horizontal components
                ' (head, steps, sill) and KeepCount 1 draws sides, so sill supports gathered in
                ' sillslist during the first pass are available to vertical bars in the second.
                For KeepCount = 0 To 1
                    For SegCount = 0 To UBound(SegArray)
                        ApplyAngle = False

                        ' In the first pass a sill gets bars for a Bottom or Center horizontal
                        ' selection, and every non-side orientation other than sill gets bars for
                        ' a Top selection. Sides are skipped.
                        If KeepCount = 0 Then
                            Select Case SegArray(SegCount).Orientation
                                Case CSOrientation.Sill
                                    If InStr(Horz, "Bottom") > 0 Or InStr(Horz, "Center") > 0 Then
                                        ApplyAngle = True
                                    End If

                                Case CSOrientation.LeftSide

                                Case CSOrientation.RightSide

                                Case Else
                                    If InStr(Horz, "Top") > 0 Then
                                        ApplyAngle = True
                                    End If
                            End Select
                        End If

                        ' In the second pass left sides take a Left or Center vertical selection
                        ' and right sides take Right. Sill and other orientations are skipped.
                        If KeepCount = 1 Then
                            Select Case SegArray(SegCount).Orientation
                                Case CSOrientation.Sill

                                Case CSOrientation.LeftSide
                                    If InStr(LeftSide, "Left") > 0 Or InStr(LeftSide, "Center") > 0 Then
                                        ApplyAngle = True
                                    End If

                                Case CSOrientation.RightSide
                                    If InStr(LeftSide, "Right") > 0 Then
                                        ApplyAngle = True
                                    End If

                                Case Else

                            End Select
                        End If

                        If ApplyAngle Then

                            ' All offsets are zeroed for the component, so each rung below sets
                            ' only its own orientation's offset and the rest stay 0.
                            compoffsets.HeadO = 0
                            compoffsets.SideO = 0
                            compoffsets.LeftSideO = 0
                            compoffsets.RightSideO = 0
                            compoffsets.SillO = 0

                            ' EndIndex becomes the rung count minus one. A head ladder count of 3
                            ' draws rungs 0, 1 and 2, while a count of 0, or an orientation not
                            ' listed, gives -1 so no rung is drawn.
                            StartIndex = 0
                            EndIndex = 0
                            Select Case SegArray(SegCount).Orientation
                                Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                                    EndIndex = LadderCounts.Head
                                Case CSOrientation.LeftSide
                                    EndIndex = LadderCounts.LeftSide
                                Case CSOrientation.RightSide
                                    EndIndex = LadderCounts.RightSide
                                Case CSOrientation.Sill
                                    EndIndex = LadderCounts.Sill
                            End Select

                            EndIndex -= 1

                            'Add a comp offset
                            For i = StartIndex To EndIndex
                                Select Case SegArray(SegCount).Orientation
                                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                                        If divisionEndPoint = DivisionType.DaylightOpening Then
                                            compoffsets.HeadO = HeadOffset(i)
                                        Else
                                            compoffsets.HeadO = HeadOffset(i)
                                        End If

                                    Case CSOrientation.LeftSide
                                        If divisionEndPoint = DivisionType.DaylightOpening And Not ValidVert Then
                                            compoffsets.LeftSideO = leftoffsets(i)
                                        Else
                                            compoffsets.LeftSideO = leftoffsets(i)
                                        End If
                                    Case CSOrientation.RightSide
                                        If divisionEndPoint = DivisionType.DaylightOpening And Not ValidVert Then
                                            compoffsets.RightSideO = rightoffsets(i)
                                        Else
                                            compoffsets.RightSideO = rightoffsets(i)
                                        End If
                                    Case CSOrientation.Sill
                                        If divisionEndPoint = DivisionType.DaylightOpening Then
                                            compoffsets.SillO = SillOffset(i)
                                        Else
                                            compoffsets.SillO = SillOffset(i)
                                        End If
                                End Select

                                'Match Head to side offsets
                                If SegArray(SegCount).Orientation = CSOrientation.Head Then
                                    ' Curtainwall heads copy the head offset onto the side
                                    ' offsets, so the arched head and the sides shift together.
                                    Select Case NewGlass.GlassShape
                                        Case WindowTypes.Curtainwall
                                            compoffsets.SideO = compoffsets.HeadO
                                            compoffsets.LeftSideO = compoffsets.SideO
                                            compoffsets.RightSideO = compoffsets.SideO
                                    End Select
                                End If

                                ' Once sill supports exist, a negative side offset overrides the
                                ' head offset, checked in the order general side, left, right.
                                If sillslist.Count > 0 Then
                                    If compoffsets.SideO < 0 Then
                                        compoffsets.HeadO = compoffsets.SideO
                                    ElseIf compoffsets.LeftSideO < 0 Then
                                        compoffsets.HeadO = compoffsets.LeftSideO
                                    ElseIf compoffsets.RightSideO < 0 Then
                                        compoffsets.HeadO = compoffsets.RightSideO
                                    End If
                                End If

                                ' Recomputes the comp array with this rung's offsets. Only entries
                                ' whose orientation matches the current base segment are drawn.
                                CalcSegArray = CalcCompLengths(SegArray, compoffsets)
                                For bcomp = 0 To UBound(CalcSegArray)
                                    If CalcSegArray(bcomp).Orientation = SegArray(SegCount).Orientation Then

                                        ' Radius branch: both the offset and the base entries are
                                        ' arcs. Their centres must agree within 1/32 on both axes
                                        ' before anything is drawn.
                                        If CalcSegArray(bcomp).OSRadius > 0 And SegArray(SegCount).OSRadius > 0 Then

                                            If Math.Abs(CalcSegArray(bcomp).RadSeg.CenterX - SegArray(SegCount).RadSeg.CenterX) < 0.03125 _
                                            And Math.Abs(CalcSegArray(bcomp).RadSeg.CenterY - SegArray(SegCount).RadSeg.CenterY) < 0.03125 Then

                                                ' SegArray2 is rebuilt from the same segments and
                                                ' drives a second offset pass with compoffsets1.
                                                SegArray2 = GetCompSegments(Segments, NewGlass.GlassShape, NewGlass.GlassFacing)
                                                ' compoffsets1 carries the head offset plus the
                                                ' difference between the two arrays' radii at this
                                                ' index. With radii 24 and 23.5 and a head offset of
                                                ' 2 it becomes 2.5. The radius difference is added
                                                ' only when both arrays have the same number of
                                                ' entries.
                                                compoffsets1.HeadO = compoffsets.HeadO
                                                If UBound(SegArray) = UBound(SegArray2) Then
                                                    ' When an entry has no RadSeg but has a generic
                                                    ' segment, the segment is cast to a radius segment
                                                    ' so the radii can be compared.
                                                    If SegArray(SegCount).RadSeg Is Nothing And Not SegArray(SegCount).Seg Is Nothing Then
                                                        SegArray(SegCount).RadSeg = CType(SegArray(SegCount).Seg, RadiusSegment)
                                                    End If
                                                    If SegArray2(SegCount).RadSeg Is Nothing And Not SegArray2(SegCount).Seg Is Nothing Then
                                                        SegArray2(SegCount).RadSeg = CType(SegArray2(SegCount).Seg, RadiusSegment)
                                                    End If
                                                    If Not SegArray(SegCount).RadSeg Is Nothing And Not SegArray2(SegCount).RadSeg Is Nothing Then
                                                        compoffsets1.HeadO += (SegArray(SegCount).RadSeg.Radius - SegArray2(SegCount).RadSeg.Radius)
                                                    End If

                                                End If
                                                If SegArray(SegCount).Orientation = CSOrientation.Head Then
                                                    Select Case NewGlass.GlassShape
                                                        Case WindowTypes.Curtainwall
                                                            compoffsets.SideO = compoffsets.HeadO
                                                            compoffsets.LeftSideO = compoffsets.SideO
                                                            compoffsets.RightSideO = compoffsets.SideO
                                                    End Select
                                                End If

                                                ' The second offset pass supplies the arc that the
                                                ' bars are actually drawn from.
                                                CalcSegArray2 = CalcCompLengths(SegArray2, compoffsets1)

                                                Try
                                                    ' rightgrille is the offset arc used for all
                                                    ' shape-specific drawing. When the two passes
                                                    ' produced different entry counts and this index has
                                                    ' no arc, the entry sharing the same RadSeg object
                                                    ' as the base arc is used instead, and the last
                                                    ' match wins.
                                                    rightgrille = CalcSegArray2(bcomp)
                                                    If CalcSegArray2.Length <> CalcSegArray.Length _
                                                        AndAlso IsNothing(CalcSegArray2(SegCount).RadSeg) Then
                                                        For KeepC = 0 To UBound(CalcSegArray2)
                                                            If Not IsNothing(CalcSegArray2(KeepC).RadSeg) AndAlso CalcSegArray2(KeepC).RadSeg Is CalcSegArray(SegCount).RadSeg Then
                                                                rightgrille = CalcSegArray2(KeepC)
                                                            End If
                                                        Next
                                                    End If

                                                    'Figuring out the angles between the segments 
                                                    FinalAng = CSng(GetAngle(rightgrille.RadSeg.CenterX, rightgrille.RadSeg.CenterY,
                                                                        rightgrille.StartPoint.X, rightgrille.StartPoint.Y))

                                                    ' startbarOffset is half the angular span between
                                                    ' the start and end angles. With the start at pi and
                                                    ' the end at 0 the offset is pi/2, which moves
                                                    ' BarAngle to pi/2, the arc's middle. If the two
                                                    ' angles are equal, the offset keeps its earlier
                                                    ' value.
                                                    BarAngle = CSng(GetAngle(rightgrille.RadSeg.CenterX,
                                                                        rightgrille.RadSeg.CenterY, rightgrille.EndPoint.X, rightgrille.EndPoint.Y))

                                                    If FinalAng > BarAngle Then
                                                        startbarOffset = (FinalAng - BarAngle) / 2

                                                    ElseIf BarAngle > FinalAng Then
                                                        startbarOffset = (BarAngle - FinalAng) / 2

                                                    End If

                                                    BarAngle += startbarOffset
                                                    ShapeType = NewGlass.GlassShape

                                                    ' gothicBars collects one rung's bars. The
                                                    ' bar-problem filter below decides which of them
                                                    ' reach GrillesBars.
                                                    gothicBars = New GrilleBarList
                                                    Select Case ShapeType
                                                        Case WindowTypes.Gothic
                                                            ' If the arc starts left of its centre, a left
                                                            ' gothic bar is drawn toward the centre. Otherwise
                                                            ' the centre is mirrored across the end point: end X
                                                            ' 30 with centre X 20 gives arct 40, and a
                                                            ' right-direction bar is drawn.
                                                            If rightgrille.StartPoint.X < CalcSegArray(SegCount).RadSeg.CenterX Then
                                                                gothicBars.AddRange(GetGothicGrilleBar(rightgrille.StartPoint.X, rightgrille.StartPoint.Y,
                                                                                    CalcSegArray(SegCount).RadSeg.CenterX, CalcSegArray(SegCount).RadSeg.CenterY,
                                                                                    Grilleapp.BarThickness, WeltaRia.Glass.Direction.Left,
                                                                                    WeltaRia.Glass.Gothic.Left, NewGlass, CutLengthGlass,
                                                                                    internalCutLengthGlass, JoineryI))
                                                            Else
                                                                arct = rightgrille.EndPoint.X + (rightgrille.EndPoint.X - CalcSegArray(SegCount).RadSeg.CenterX)
                                                                gothicBars.AddRange(GetGothicGrilleBar(rightgrille.EndPoint.X, rightgrille.EndPoint.Y, arct,
                                                                                    CalcSegArray(SegCount).RadSeg.CenterY, Grilleapp.BarThickness,
                                                                                    WeltaRia.Glass.Direction.Right,
                                                                                    WeltaRia.Glass.Gothic.Left, NewGlass, CutLengthGlass,
                                                                                    internalCutLengthGlass, JoineryI))
                                                            End If

                                                        ' DEightBottJoin draws a pair of sill supports at
                                                        ' the arc's end height before the gothic bar.
                                                        ' SBOffset shifts the pair by half a bar, first one
                                                        ' way and then the other.
                                                        Case WindowTypes.DEightBottJoin
                                                            SBOffset = -(Grilleapp.BarThickness / 2)
                                                            ' With full supports, a single line bar is placed
                                                            ' through X (DOStartX + DOWidth) / 2 at angle 0.
                                                            ' Otherwise a generic bar runs from the left DLO
                                                            ' edge to half a bar past the arc start, or from
                                                            ' half a bar before the arc end to the right DLO
                                                            ' edge.
                                                            If SupportBarType = SupportBarsValid.FullSupports Then
                                                                tempgrillebar3 = GetLineGrilleBar((NewGlass.DOStartX + NewGlass.DOWidth) / 2, CalcSegArray2(0).EndPoint.Y, 0,
                                                                                  Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                  internalCutLengthGlass, JoineryI)
                                                            ElseIf rightgrille.StartPoint.X < CalcSegArray(SegCount).RadSeg.CenterX Then
                                                                tempgrillebar3 = GetGenericLineGrilleBar(NewGlass.DOStartX,
                                                                                                         CalcSegArray2(0).EndPoint.Y - SBOffset,
                                                                                                         CSng(rightgrille.StartPoint.X + Grilleapp.BarThickness / 2),
                                                                                                         CalcSegArray2(0).EndPoint.Y - SBOffset,
                                                                                                         Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                                         internalCutLengthGlass, JoineryI)

                                                                ' StartTouch is set on the bar that begins at
                                                                ' DOStartX, and EndTouch on the bar that ends at the
                                                                ' right DLO edge.
                                                                tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                tempgrillebar3.StartTouch = True
                                                                tempgrillebar3.EndTouch = False

                                                            Else
                                                                tempgrillebar3 = GetGenericLineGrilleBar(CSng(rightgrille.EndPoint.X - Grilleapp.BarThickness / 2),
                                                                                                         CalcSegArray2(0).EndPoint.Y - SBOffset,
                                                                                                         NewGlass.DOStartX + NewGlass.DOWidth,
                                                                                                         CalcSegArray2(0).EndPoint.Y - SBOffset, Grilleapp.BarThickness,
                                                                                                         NewGlass, CutLengthGlass,
                                                                                                         internalCutLengthGlass, JoineryI)
                                                                tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                tempgrillebar3.StartTouch = False
                                                                tempgrillebar3.EndTouch = True

                                                            End If
                                                            ' Only the first bar of the pair goes into
                                                            ' sillslist. The second is considered for
                                                            ' GrillesBars further down.
                                                            sillslist.Add(tempgrillebar3)
                                                            SBOffset = Grilleapp.BarThickness / 2
                                                            tempgrillebar3 = Nothing
                                                            ' The second support is built only when
                                                            ' CalcSegArray2 does not hold exactly three entries.
                                                            ' Otherwise tempgrillebar3 stays Nothing and nothing
                                                            ' is added.
                                                            If UBound(CalcSegArray2) <> 2 Then
                                                                If SupportBarType = SupportBarsValid.FullSupports Then
                                                                    tempgrillebar3 = GetLineGrilleBar((NewGlass.DOStartX + NewGlass.DOWidth) / 2, CalcSegArray2(0).EndPoint.Y, 0,
                                                                                                      Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                                      internalCutLengthGlass, JoineryI)
                                                                ElseIf rightgrille.StartPoint.X < CalcSegArray(SegCount).RadSeg.CenterX Then
                                                                    tempgrillebar3 = GetGenericLineGrilleBar(NewGlass.DOStartX,
                                                                                                             CalcSegArray2(0).EndPoint.Y - SBOffset,
                                                                                                             CSng(rightgrille.StartPoint.X - Grilleapp.BarThickness / 2),
                                                                                                             CalcSegArray2(0).EndPoint.Y - SBOffset, Grilleapp.BarThickness,
                                                                                                             NewGlass, CutLengthGlass,
                                                                                                             internalCutLengthGlass, JoineryI)

                                                                    tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar3.StartTouch = True
                                                                    tempgrillebar3.EndTouch = False

                                                                Else
                                                                    tempgrillebar3 = GetGenericLineGrilleBar(CSng(rightgrille.EndPoint.X + Grilleapp.BarThickness / 2),
                                                                                                             CalcSegArray2(0).EndPoint.Y - SBOffset, NewGlass.DOStartX + NewGlass.DOWidth,
                                                                                                             CalcSegArray2(0).EndPoint.Y - SBOffset, Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                                             internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar3.StartTouch = False
                                                                    tempgrillebar3.EndTouch = True
                                                                End If

                                                            End If

                                                            ' LineSeg bounds the gothic bar. It lies at the
                                                            ' arc's end height when the comp array has five
                                                            ' entries and that height is greater than DOStartY,
                                                            ' and along the DLO's DOStartY edge otherwise.
                                                            If UBound(CalcSegArray) = 4 AndAlso CalcSegArray2(0).EndPoint.Y > NewGlass.DOStartY Then
                                                                LineSeg = New LineSegment(NewGlass.DOStartX + NewGlass.DOWidth, CalcSegArray2(0).EndPoint.Y,
                                                                                          NewGlass.DOStartX, CalcSegArray2(0).EndPoint.Y)
                                                            Else
                                                                LineSeg = New LineSegment(NewGlass.DOStartX + NewGlass.DOWidth,
                                                                                          NewGlass.DOStartY,
                                                                                          NewGlass.DOStartX, NewGlass.DOStartY)
                                                            End If

                                                            If Not LineSeg Is Nothing Then
                                                                If tempgrillebar3 IsNot Nothing Then

                                                                    ' The flags test whether the second support's Y,
                                                                    ' less one bar thickness, lies more than MinDistance
                                                                    ' from DOStartY. When Bottom bars are selected the
                                                                    ' distance is also measured past the horizontal bar
                                                                    ' daylight opening. The two tests use opposite
                                                                    ' Bottom conditions, so at most one is 1.
                                                                    If InStr(NewGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 _
                                                                        AndAlso
                                                                        (tempgrillebar3.DrawStartY - Grilleapp.BarThickness - DOStartY - NewGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue) > Grilleapp.MinDistance Then
                                                                        CheckHorzBar = 1
                                                                    Else
                                                                        CheckHorzBar = 0
                                                                    End If

                                                                    If InStr(NewGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") = 0 _
                                                                        AndAlso
                                                                        (tempgrillebar3.DrawStartY - Grilleapp.BarThickness - DOStartY) > Grilleapp.MinDistance Then
                                                                        CheckDODLO = 1
                                                                    Else
                                                                        CheckDODLO = 0
                                                                    End If

                                                                    'Only the last sill is kept
                                                                    If (CheckHorzBar Or CheckDODLO) <> 0 AndAlso i = EndIndex Then
                                                                        GrillesBars.Add(tempgrillebar3)
                                                                    End If
                                                                End If

                                                                ' The gothic bar is drawn as before but stopped at
                                                                ' LineSeg, so it does not cross the supports.
                                                                If rightgrille.StartPoint.X < CalcSegArray(SegCount).RadSeg.CenterX Then
                                                                    gothicBars.AddRange(GetGothicGrilleBar(rightgrille.StartPoint.X, rightgrille.StartPoint.Y,
                                                                                        CalcSegArray(SegCount).RadSeg.CenterX,
                                                                                        CalcSegArray(SegCount).RadSeg.CenterY,
                                                                                        Grilleapp.BarThickness, WeltaRia.Glass.Direction.Left,
                                                                                        WeltaRia.Glass.Gothic.Left, LineSeg, NewGlass,
                                                                                        CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                                Else
                                                                    arct = rightgrille.EndPoint.X + (rightgrille.EndPoint.X - CalcSegArray(SegCount).RadSeg.CenterX)
                                                                    gothicBars.AddRange(GetGothicGrilleBar(rightgrille.EndPoint.X, rightgrille.EndPoint.Y, arct,
                                                                                        CalcSegArray(SegCount).RadSeg.CenterY, Grilleapp.BarThickness,
                                                                                        WeltaRia.Glass.Direction.Right,
                                                                                        WeltaRia.Glass.Gothic.Left, LineSeg, NewGlass,
                                                                                        CutLengthGlass, internalCutLengthGlass, JoineryI))

                                                                End If
                                                            End If

                                                        ' Quarter rounds draw supports when the radial bar
                                                        ' fails the problem check, for every plain
                                                        ' QuarterRound, and when the arc does not reach the
                                                        ' DLO edge on the facing side.
                                                        Case WindowTypes.QuarterRound, WindowTypes.QuarterRoundSpringline
                                                            QRSupports = False
                                                            RadGrillePoint = GetRadiusGrilleBar(rightgrille.RadSeg.CenterX, rightgrille.RadSeg.CenterY, rightgrille.OSRadius,
                                                                                                BarAngle, Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                                internalCutLengthGlass, JoineryI)
                                                            If CheckBarProblems(NewGlass, RadGrillePoint) Then
                                                                QRSupports = True
                                                            End If
                                                            Select Case ShapeType
                                                                Case WindowTypes.QuarterRound
                                                                    QRSupports = True
                                                            End Select
                                                            ' And binds tighter than Or, so this means Left
                                                            ' facing, or mixed facing on a Left-facing window.
                                                            ' For example, with centre X 30, OSRadius 25 and a
                                                            ' 0.75 bar the arc reaches 30 - 24.625 = 5.375,
                                                            ' which is beyond DOStartX 2, so supports are
                                                            ' needed.
                                                            If NewGlass.GlassFacing = FacingTypes.Left Or NewGlass.GlassFacing = FacingTypes.BothLeftAndRight And window.Facing = FacingTypes.Left Then
                                                                If rightgrille.RadSeg.CenterX - window.StartX - (CalcSegArray(bcomp).OSRadius - BarW / 2) > DOStartX - window.StartX Then
                                                                    QRSupports = True
                                                                End If
                                                            ElseIf (NewGlass.GlassFacing = FacingTypes.Right Or NewGlass.GlassFacing = FacingTypes.BothLeftAndRight And window.Facing = FacingTypes.Right) _
                                                                AndAlso rightgrille.RadSeg.CenterX + CalcSegArray(bcomp).OSRadius - BarW / 2 < DOStartX + DOWidth Then
                                                                QRSupports = True
                                                            End If

                                                            If QRSupports Then
                                                                If divisionEndPoint = DivisionType.DaylightOpening Then
                                                                    ' For a DLO end, the bar radius is pulled in by half
                                                                    ' a bar: OSRadius 20 with a 0.75 bar gives 19.625.
                                                                    GBarRad = CalcSegArray(bcomp).OSRadius - BarW / 2
                                                                Else
                                                                    GBarRad = CalcSegArray(bcomp).OSRadius
                                                                End If
                                                                BarCenterY = CalcSegArray(bcomp).RadSeg.CenterY
                                                                ' The last left and right offsets, for the outermost
                                                                ' rung, position the vertical support reference
                                                                ' line.
                                                                LOff = leftoffsets(UBound(leftoffsets))
                                                                ROff = rightoffsets(UBound(rightoffsets))
                                                                ' Left facing: the support line sits at the glass or
                                                                ' DLO left edge minus the last left offset, plus
                                                                ' half a bar for both end types.
                                                                If NewGlass.GlassFacing = FacingTypes.Left Or NewGlass.GlassFacing = FacingTypes.BothLeftAndRight And window.Facing = FacingTypes.Left Then
                                                                    Select Case DivisionStartPoint
                                                                        Case DivisionStartPointEnum.Based_From_Glass
                                                                            SupportX = NewGlass.StartX - LOff
                                                                        Case Else
                                                                            SupportX = NewGlass.DOStartX - LOff
                                                                    End Select
                                                                    Select Case divisionEndPoint
                                                                        Case DivisionType.CenterLine
                                                                            SupportX += BarW / 2
                                                                        Case DivisionType.DaylightOpening
                                                                            SupportX += BarW / 2
                                                                    End Select
                                                                    DeltaX = CalcSegArray(bcomp).RadSeg.CenterX - SupportX
                                                                    ' The support height is where that vertical line
                                                                    ' meets a circle half a bar inside GBarRad. If no
                                                                    ' point is found, the circle equation with GBarRad
                                                                    ' is used: GBarRad 20 and DeltaX 12 give ArcY =
                                                                    ' sqrt(400 - 144) = 16, added to the centre Y.
                                                                    LineSeg1 = New LineSegment(SupportX, DOStartY, SupportX, DOStartY + DOHeight)
                                                                    TRadSegment2 = New RadiusSegment(GBarRad - BarW / 2, CalcSegArray(bcomp).RadSeg.CenterX, BarCenterY, 0, CSng(2 * Math.PI))
                                                                    GetLineRadiusConnectionPoints(LineSeg1, TRadSegment2, QuarterLeftPt1, QuarterLeftPt2)
                                                                    If Not IsNothing(QuarterLeftPt1) Then
                                                                        SupportY = QuarterLeftPt1.Y
                                                                    Else
                                                                        ArcY = CSng(Math.Sqrt(GBarRad ^ 2 - DeltaX ^ 2))
                                                                        SupportY = ArcY + BarCenterY
                                                                    End If
                                                                    SupportY -= BarW / 2
                                                                    ' Two horizontal supports are built. The first, at
                                                                    ' SupportY + BarW, stops at a line half a bar right
                                                                    ' of SupportX and goes to sillslist for later
                                                                    ' vertical bars. The second, at SupportY plus the
                                                                    ' joinery adjustment, stops half a bar left and is
                                                                    ' added to GrillesBars on the last rung.
                                                                    VertRefBar = GetGenericLineGrilleBar(SupportX + BarW / 2, DOStartY, SupportX + BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, SupportY + BarW, 0, Grilleapp.BarThickness, True, VertRefBar,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar3.StartTouch = True
                                                                    sillslist.Add(tempgrillebar3)
                                                                    VertRefBar = GetGenericLineGrilleBar(SupportX - BarW / 2, DOStartY, SupportX - BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, SupportY + JoineryI.SupportBarCustomization.QuarterRoundAboveSpringline_SupportBarAdjust,
                                                                                                      0, Grilleapp.BarThickness, True, VertRefBar,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar3.StartTouch = True
                                                                    If i = EndIndex Then
                                                                        GrillesBars.Add(tempgrillebar3)
                                                                    End If
                                                                    If JoineryI.VerticalSupportBarDivision = SupportBarDivision.ExtQuarterCircleTallSide And i = EndIndex Then
                                                                        ' For ExtQuarterCircleTallSide, the reference line
                                                                        ' is mirrored about the DLO centre. DOStartX 0,
                                                                        ' DOWidth 40 and reference X 12 give 20 + (20 - 12)
                                                                        ' = 28, and a further support stops there.
                                                                        MirrorX = NewGlass.DOStartX + NewGlass.DOWidth / 2 + (NewGlass.DOStartX + NewGlass.DOWidth / 2 - VertRefBar.DrawStartX)
                                                                        MirrorBar = GetGenericLineGrilleBar(MirrorX, DOStartY, MirrorX, DOStartY + DOHeight, BarW,
                                                                                                            NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                        tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, SupportY + JoineryI.SupportBarCustomization.QuarterRoundAboveSpringline_SupportBarAdjust,
                                                                                                          0, Grilleapp.BarThickness, False, MirrorBar,
                                                                                                          NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                        GrillesBars.Add(tempgrillebar3)
                                                                    End If
                                                                    ' The radial bar at 3pi/4 is stopped by a horizontal
                                                                    ' line at SupportY, so it ends on the support
                                                                    ' instead of the arc centre.
                                                                    tempgrillebar3 = GetLineGrilleBar(CalcSegArray2(0).EndPoint.X, SupportY, 0, Grilleapp.BarThickness,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    If divisionEndPoint = DivisionType.DaylightOpening Then
                                                                        RadGrillePoint = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                            CalcSegArray(bcomp).OSRadius, CSng(3 * Math.PI / 4), Grilleapp.BarThickness,
                                                                                                            True, tempgrillebar3, NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    Else
                                                                        RadGrillePoint = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                            CalcSegArray(bcomp).OSRadius, CSng(3 * Math.PI / 4), Grilleapp.BarThickness,
                                                                                                            True, tempgrillebar3, NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    End If
                                                                ElseIf NewGlass.GlassFacing = FacingTypes.Right Or NewGlass.GlassFacing = FacingTypes.BothLeftAndRight And window.Facing = FacingTypes.Right Then
                                                                    ' Right facing mirrors the left case. SupportX is
                                                                    ' the right glass or DLO edge plus the last right
                                                                    ' offset, less half a bar.
                                                                    Select Case DivisionStartPoint
                                                                        Case DivisionStartPointEnum.Based_From_Glass
                                                                            SupportX = NewGlass.StartX + NewGlass.Width + ROff
                                                                        Case Else
                                                                            SupportX = DOStartX + DOWidth + ROff
                                                                    End Select
                                                                    Select Case divisionEndPoint
                                                                        Case DivisionType.CenterLine
                                                                            SupportX -= BarW / 2
                                                                        Case DivisionType.DaylightOpening
                                                                            SupportX -= BarW / 2
                                                                    End Select
                                                                    OrigX = SupportX
                                                                    ' Except on springline quarter rounds, SupportX is
                                                                    ' rounded to 5 and then 4 decimals before the
                                                                    ' intersection. If the rounded line misses the
                                                                    ' circle, the unrounded OrigX is tried, and only
                                                                    ' after that the circle equation.
                                                                    If ShapeType <> WindowTypes.QuarterRoundSpringline Then
                                                                        SupportX = CSng(Math.Round(Math.Round(SupportX, 5), 4))
                                                                    End If
                                                                    DeltaX = SupportX - CalcSegArray(bcomp).RadSeg.CenterX
                                                                    LineSeg2 = New LineSegment(SupportX, DOStartY, SupportX, DOStartY + DOHeight)
                                                                    TRadSegment3 = New RadiusSegment(GBarRad - BarW / 2, CalcSegArray(bcomp).RadSeg.CenterX, BarCenterY, 0, CSng(2 * Math.PI))
                                                                    GetLineRadiusConnectionPoints(LineSeg2, TRadSegment3, QuarterRightPt1, QuarterRightPt2)
                                                                    If Not IsNothing(QuarterRightPt1) Then
                                                                        SupportY = QuarterRightPt1.Y
                                                                    Else
                                                                        LineSeg2 = New LineSegment(OrigX, DOStartY, OrigX, DOStartY + DOHeight)
                                                                        TRadSegment3 = New RadiusSegment(GBarRad - BarW / 2, CalcSegArray(bcomp).RadSeg.CenterX, BarCenterY, 0, CSng(2 * Math.PI))
                                                                        GetLineRadiusConnectionPoints(LineSeg2, TRadSegment3, QuarterRightPt1, QuarterRightPt2)
                                                                        If Not IsNothing(QuarterRightPt1) Then
                                                                            SupportY = QuarterRightPt1.Y
                                                                        Else
                                                                            ArcY = CSng(Math.Sqrt(GBarRad ^ 2 - DeltaX ^ 2))
                                                                            SupportY = ArcY + BarCenterY
                                                                        End If
                                                                    End If
                                                                    SupportY -= BarW / 2
                                                                    ' Same two supports as the left side, with the
                                                                    ' reference lines swapped. The sillslist bar stops
                                                                    ' half a bar left of SupportX and the drawn bar half
                                                                    ' a bar right.
                                                                    VertRefBarR = GetGenericLineGrilleBar(SupportX - BarW / 2, DOStartY, SupportX - BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                          NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar4 = GetLineGrilleBar(NewGlass.DOStartX + NewGlass.DOWidth, SupportY + BarW, 0, Grilleapp.BarThickness, False, VertRefBarR,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar4.StartTouch = False
                                                                    tempgrillebar4.EndTouch = True
                                                                    sillslist.Add(tempgrillebar4)
                                                                    VertRefBarR = GetGenericLineGrilleBar(SupportX + BarW / 2, DOStartY, SupportX + BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                          NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar4 = GetLineGrilleBar(NewGlass.DOStartX + NewGlass.DOWidth, SupportY + JoineryI.SupportBarCustomization.QuarterRoundAboveSpringline_SupportBarAdjust,
                                                                                                      0, Grilleapp.BarThickness, False, VertRefBarR,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar4.EndTouch = True
                                                                    If i = EndIndex Then
                                                                        GrillesBars.Add(tempgrillebar4)
                                                                    End If
                                                                    If JoineryI.VerticalSupportBarDivision = SupportBarDivision.ExtQuarterCircleTallSide And i = EndIndex Then
                                                                        ' Mirrors the right reference line about the DLO
                                                                        ' centre in the same way as the left side, for the
                                                                        ' tall-side support.
                                                                        MirrorXR = NewGlass.DOStartX + NewGlass.DOWidth / 2 + (NewGlass.DOStartX + NewGlass.DOWidth / 2 - VertRefBarR.DrawStartX)
                                                                        MirrorBarR = GetGenericLineGrilleBar(MirrorXR, DOStartY, MirrorXR, DOStartY + DOHeight, BarW,
                                                                                                             NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                        tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, SupportY + JoineryI.SupportBarCustomization.QuarterRoundAboveSpringline_SupportBarAdjust,
                                                                                                          0, Grilleapp.BarThickness, True, MirrorBarR,
                                                                                                          NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                        GrillesBars.Add(tempgrillebar3)
                                                                    End If
                                                                    tempgrillebar3 = GetLineGrilleBar(CalcSegArray2(0).EndPoint.X, SupportY, 0, Grilleapp.BarThickness,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    ' Right facing uses the pi/4 radial bar, stopped by
                                                                    ' the horizontal line at SupportY.
                                                                    If divisionEndPoint = DivisionType.DaylightOpening Then
                                                                        RadGrillePoint = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                            CalcSegArray(bcomp).OSRadius, CSng(Math.PI / 4), Grilleapp.BarThickness,
                                                                                                            False, tempgrillebar3, NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    Else
                                                                        RadGrillePoint = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                            CalcSegArray(bcomp).OSRadius, CSng(Math.PI / 4), Grilleapp.BarThickness,
                                                                                                            False, tempgrillebar3, NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    End If
                                                                End If
                                                            End If
                                                            ' Adds either the support-bounded radial bar or,
                                                            ' when no supports were needed, the bar from the
                                                            ' first problem check.
                                                            gothicBars.Add(RadGrillePoint)

                                                        ' Half rounds and curtainwalls place one support
                                                        ' line on the left and mirror it across the window
                                                        ' for the right: with window StartX 0 and width 48,
                                                        ' a line at 10 mirrors to 38. Curtainwall always
                                                        ' draws the supports, and a half round only when its
                                                        ' radial bar fails the problem check.
                                                        Case WindowTypes.Curtainwall, WindowTypes.HalfRound
                                                            HRSupports = False
                                                            HalfBar = GetRadiusGrilleBar(rightgrille.RadSeg.CenterX, rightgrille.RadSeg.CenterY, rightgrille.OSRadius,
                                                                                         BarAngle, Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                         internalCutLengthGlass, JoineryI)
                                                            If CheckBarProblems(NewGlass, HalfBar) Then
                                                                HRSupports = True
                                                            End If
                                                            Select Case ShapeType
                                                                Case WindowTypes.Curtainwall
                                                                    HRSupports = True
                                                            End Select
                                                            If HRSupports Then
                                                                HalfRad = CalcSegArray(bcomp).OSRadius
                                                                HalfCenterY = CalcSegArray(bcomp).RadSeg.CenterY
                                                                ' The outermost left offset places the support line,
                                                                ' as on quarter rounds.
                                                                HalfLeftOff = leftoffsets(UBound(leftoffsets))
                                                                Select Case DivisionStartPoint
                                                                    Case DivisionStartPointEnum.Based_From_Glass
                                                                        HalfSupportX = NewGlass.StartX - HalfLeftOff
                                                                    Case Else
                                                                        HalfSupportX = NewGlass.DOStartX - HalfLeftOff
                                                                End Select
                                                                Select Case divisionEndPoint
                                                                    Case DivisionType.CenterLine
                                                                        HalfSupportX += BarW / 2
                                                                    Case DivisionType.DaylightOpening
                                                                        HalfSupportX += BarW / 2
                                                                End Select
                                                                HalfDeltaX = CalcSegArray(bcomp).RadSeg.CenterX - HalfSupportX
                                                                HalfLineSeg = New LineSegment(HalfSupportX, DOStartY, HalfSupportX, DOStartY + DOHeight)
                                                                HalfRadSeg = New RadiusSegment(HalfRad - BarW / 2, CalcSegArray(bcomp).RadSeg.CenterX, HalfCenterY, 0, CSng(2 * Math.PI))
                                                                GetLineRadiusConnectionPoints(HalfLineSeg, HalfRadSeg, HalfPt1, HalfPt2)
                                                                If Not IsNothing(HalfPt1) Then
                                                                    HalfSupportY = HalfPt1.Y
                                                                Else
                                                                    ' Circle fallback when the line misses the inner
                                                                    ' circle. It uses the full radius HalfRad and the
                                                                    ' horizontal distance from the centre.
                                                                    HalfArcY = CSng(Math.Sqrt(HalfRad ^ 2 - HalfDeltaX ^ 2))
                                                                    HalfSupportY = HalfArcY + HalfCenterY
                                                                End If
                                                                HalfSupportY -= BarW / 2
                                                                LeftRefBar = GetGenericLineGrilleBar(HalfSupportX + BarW / 2, DOStartY, HalfSupportX + BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                     NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                ' Window StartX doubled plus the width, minus X,
                                                                ' reflects a point across the window's vertical
                                                                ' centre line.
                                                                RightRefBar = GetGenericLineGrilleBar(2 * window.StartX + window.Width - HalfSupportX - BarW / 2, DOStartY,
                                                                                                      2 * window.StartX + window.Width - HalfSupportX - BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, HalfSupportY + BarW, 0, Grilleapp.BarThickness, True, LeftRefBar,
                                                                                                  NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                tempgrillebar3.StartTouch = True
                                                                ' The right support starts one bar in from the right
                                                                ' DLO edge and stops at the mirrored reference line.
                                                                tempgrillebar4 = GetLineGrilleBar(NewGlass.DOStartX + NewGlass.DOWidth - BarW, HalfSupportY + BarW, 0, Grilleapp.BarThickness, False, RightRefBar,
                                                                                                  NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                tempgrillebar4.GrilleBarType = GrilleBarTypes.Support
                                                                tempgrillebar4.EndTouch = True
                                                                ' Supports join sillslist only when they produced
                                                                ' segments, so empty bars never act as stops for
                                                                ' vertical bars.
                                                                If tempgrillebar3.GrilleBarSegments.Count > 0 Then
                                                                    sillslist.Add(tempgrillebar3)
                                                                End If
                                                                If tempgrillebar4.GrilleBarSegments.Count > 0 Then
                                                                    sillslist.Add(tempgrillebar4)
                                                                End If
                                                                LeftRefBar = GetGenericLineGrilleBar(HalfSupportX - BarW / 2, DOStartY, HalfSupportX - BarW / 2, DOStartY + DOHeight, BarW,
                                                                                                     NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                RightRefBar = GetGenericLineGrilleBar(2 * window.StartX + window.Width - (HalfSupportX - BarW / 2), DOStartY,
                                                                                                      2 * window.StartX + window.Width - (HalfSupportX - BarW / 2), DOStartY + DOHeight, BarW,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                ' Springline supports are kept only when the support
                                                                ' height lies more than MinDistance from DOStartY.
                                                                ' When Bottom bars are selected the distance is
                                                                ' measured past the horizontal bar opening. They are
                                                                ' added only on the last rung.
                                                                If InStr(NewGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 _
                                                                    AndAlso HalfSupportY - DOStartY - NewGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue > Grilleapp.MinDistance Then
                                                                    CheckHorzBar = 1
                                                                Else
                                                                    CheckHorzBar = 0
                                                                End If
                                                                If InStr(NewGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") = 0 _
                                                                    AndAlso HalfSupportY - DOStartY > Grilleapp.MinDistance Then
                                                                    CheckDODLO = 1
                                                                Else
                                                                    CheckDODLO = 0
                                                                End If
                                                                If (CheckHorzBar Or CheckDODLO) <> 0 Then
                                                                    tempgrillebar3 = GetLineGrilleBar(NewGlass.DOStartX, HalfSupportY + JoineryI.SupportBarCustomization.HalfRoundAboveSpringline_SpringlineBarOffset,
                                                                                                      0, Grilleapp.BarThickness, True, LeftRefBar,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar3.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar3.StartTouch = True
                                                                    tempgrillebar4 = GetLineGrilleBar(NewGlass.DOStartX + NewGlass.DOWidth - Grilleapp.BarThickness,
                                                                                                      HalfSupportY + JoineryI.SupportBarCustomization.HalfRoundAboveSpringline_SpringlineBarOffset,
                                                                                                      0, Grilleapp.BarThickness, False, RightRefBar,
                                                                                                      NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                    tempgrillebar4.GrilleBarType = GrilleBarTypes.Support
                                                                    tempgrillebar4.EndTouch = True
                                                                    If i = EndIndex Then
                                                                        GrillesBars.Add(tempgrillebar3)
                                                                        GrillesBars.Add(tempgrillebar4)
                                                                    End If
                                                                End If
                                                                ' When the support height is greater than DOStartY,
                                                                ' the radial bar at pi/2 is bounded by a horizontal
                                                                ' springline half a bar above the support. Otherwise
                                                                ' it is drawn unbounded.
                                                                If HalfSupportY + BarW / 2 > DOStartY Then
                                                                    SpringLineSeg = New LineSegment(DOStartX, HalfSupportY + BarW / 2, DOStartX + DOWidth, HalfSupportY + BarW / 2)
                                                                    HalfBar = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                 CalcSegArray(bcomp).OSRadius, CSng(Math.PI / 2), Grilleapp.BarThickness,
                                                                                                 SpringLineSeg, SpringLineSeg, NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                Else
                                                                    HalfBar = GetRadiusGrilleBar(CalcSegArray(bcomp).RadSeg.CenterX, CalcSegArray(bcomp).RadSeg.CenterY,
                                                                                                 CalcSegArray(bcomp).OSRadius, CSng(Math.PI / 2), Grilleapp.BarThickness,
                                                                                                 NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                                End If
                                                            End If
                                                            gothicBars.Add(HalfBar)
                                                            ' Supported half rounds expect both Left and Right
                                                            ' vertical selections. A missing one adds a
                                                            ' limitation, but the bars drawn are still kept.
                                                            If HRSupports Then
                                                                If InStr(LeftSide, "Left") = 0 Or InStr(LeftSide, "Right") = 0 Then
                                                                    AddPatternLimitation(NewGlass, "Left and Right bars need to be selected")
                                                                End If
                                                            End If

                                                        Case WindowTypes.Round
                                                            ' Round panes get one full circle. Its centre,
                                                            ' offset by the window start, and its radius are
                                                            ' also written onto the bar, and both touch flags
                                                            ' are cleared.
                                                            gothicBars.Add(GetFullCircleGrilleBar(CalcSegArray2(SegCount).RadSeg.CenterX, CalcSegArray2(SegCount).RadSeg.CenterY,
                                                                                                  CalcSegArray2(SegCount).OSRadius, Grilleapp.BarThickness,
                                                                                                  NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                            gothicBars(gothicBars.Count - 1).CenterX = CSng(CalcSegArray2(SegCount).RadSeg.CenterX + window.StartX)
                                                            gothicBars(gothicBars.Count - 1).CenterY = CSng(CalcSegArray2(SegCount).RadSeg.CenterY + window.StartY)
                                                            gothicBars(gothicBars.Count - 1).StartTouch = False
                                                            gothicBars(gothicBars.Count - 1).EndTouch = False
                                                            gothicBars(gothicBars.Count - 1).Radius = CSng(CalcSegArray2(SegCount).OSRadius)

                                                        Case Else
                                                            ' Other arched shapes get one radial bar at the
                                                            ' angle derived from the start and end angles above.
                                                            gothicBars.Add(GetRadiusGrilleBar(rightgrille.RadSeg.CenterX, rightgrille.RadSeg.CenterY, rightgrille.OSRadius,
                                                                                              BarAngle, Grilleapp.BarThickness, NewGlass, CutLengthGlass,
                                                                                              internalCutLengthGlass, JoineryI))
                                                    End Select

                                                    ' When no sill supports exist and the shape is not
                                                    ' DEightRightJoin, the last bar's drawing end points
                                                    ' are set to the offset arc's end point and start
                                                    ' point, in that order.
                                                    If ShapeType <> WindowTypes.DEightRightJoin AndAlso sillslist.Count = 0 Then
                                                        gothicBars(gothicBars.Count - 1).DrawStartX = CalcSegArray2(SegCount).EndPoint.X
                                                        gothicBars(gothicBars.Count - 1).DrawStartY = CalcSegArray2(SegCount).EndPoint.Y
                                                        gothicBars(gothicBars.Count - 1).DrawEndX = CalcSegArray2(SegCount).StartPoint.X
                                                        gothicBars(gothicBars.Count - 1).DrawEndY = CalcSegArray2(SegCount).StartPoint.Y
                                                    End If

                                                    ' Bars that fail CheckBarProblems are dropped one by
                                                    ' one, and a single limitation message is added if
                                                    ' any failed.
                                                    HasBarProblem = False
                                                    BarProblem = False
                                                    For Each gb As GrilleBar In gothicBars
                                                        BarProblem = CheckBarProblems(NewGlass, gb)
                                                        If BarProblem Then
                                                            HasBarProblem = True
                                                        End If
                                                        If Not BarProblem Then
                                                            GrillesBars.Add(gb)
                                                        End If
                                                    Next
                                                    If HasBarProblem Then
                                                        AddPatternLimitation(NewGlass, "Selected prairie bar could not be drawn.")
                                                    End If

                                                Catch ex As Exception
                                                    ' An exception while drawing this rung produces the
                                                    ' same limitation message. Bars the rung already
                                                    ' added to GrillesBars before the exception stay in
                                                    ' the list.
                                                    AddPatternLimitation(NewGlass, "Selected prairie bar could not be drawn.")
                                                End Try
                                            End If

                                            ' The most recently added bar is recorded under its
                                            ' orientation. The Frank section later uses the last
                                            ' recorded bar per side.
                                            If GrillesBars.Count > 0 Then
                                                LastGB = GrillesBars(GrillesBars.Count - 1)
                                                Select Case CalcSegArray(bcomp).Orientation
                                                    Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                                                        HeadSupportBars.Add(LastGB)
                                                    Case CSOrientation.LeftSide
                                                        LeftSupportBars.Add(LastGB)
                                                    Case CSOrientation.RightSide
                                                        RightSupportBars.Add(LastGB)
                                                    Case CSOrientation.Sill
                                                        SillSupportBars.Add(LastGB)
                                                End Select
                                            End If
                                            ' Only the last rung registers its comp segment for
                                            ' support bars, paired with that rung's offset comp
                                            ' array.
                                            If i = EndIndex Then
                                                If Not SupportBarSegs.ContainsKey(CalcSegArray(bcomp)) Then
                                                    SupportBarSegs.Add(CalcSegArray(bcomp), CalcSegArray)
                                                End If
                                            End If

                                        ElseIf Not CalcSegArray(bcomp).LineSeg Is Nothing And Not SegArray(SegCount).LineSeg Is Nothing Then
                                            ' Line branch: the offset and base lines must have
                                            ' angles within 0.03125 radians of each other.
                                            linecompAngle = GetAngle(CalcSegArray(bcomp).LineSeg)
                                            LineSegAngle = GetAngle(SegArray(SegCount).LineSeg)
                                            If Math.Abs(linecompAngle - LineSegAngle) < 0.03125 Then
                                                ' The bar passes through the midpoint of the offset
                                                ' line. Near-vertical lines (X difference under
                                                ' 1/16) snap to pi/2 and near-horizontal lines (Y
                                                ' difference under 1/16) snap to 0. Endpoints (10,
                                                ' 0) and (10.02, 40) give midpoint (10.01, 20) and
                                                ' angle pi/2.
                                                linecompAngle = GetAngle(CalcSegArray(bcomp).StartPoint.X, CalcSegArray(bcomp).StartPoint.Y,
                                                                         CalcSegArray(bcomp).EndPoint.X, CalcSegArray(bcomp).EndPoint.Y)
                                                Ax = CalcSegArray(bcomp).StartPoint.X + (CalcSegArray(bcomp).EndPoint.X - CalcSegArray(bcomp).StartPoint.X) / 2
                                                Ay = CalcSegArray(bcomp).StartPoint.Y + (CalcSegArray(bcomp).EndPoint.Y - CalcSegArray(bcomp).StartPoint.Y) / 2
                                                If Math.Abs(CalcSegArray(bcomp).StartPoint.X - CalcSegArray(bcomp).EndPoint.X) < 0.0625 Then
                                                    linecompAngle = Math.PI / 2
                                                ElseIf Math.Abs(CalcSegArray(bcomp).StartPoint.Y - CalcSegArray(bcomp).EndPoint.Y) < 0.0625 Then
                                                    linecompAngle = 0
                                                End If
                                                ' LeftSideText is the window facing's name. It is
                                                ' matched against the orientation's enum name when
                                                ' deciding how to stop vertical bars.
                                                Select Case window.Facing
                                                    Case FacingTypes.Left
                                                        LeftSideText = "Left"
                                                    Case FacingTypes.Right
                                                        LeftSideText = "Right"
                                                    Case FacingTypes.BothLeftAndRight
                                                        LeftSideText = ""
                                                End Select

                                                ' Within one degree of vertical, and with sill
                                                ' supports present, the bar is stopped at the first
                                                ' sill support that yields segments. With full
                                                ' supports on other window types, and an orientation
                                                ' name not containing the facing text, the bar is
                                                ' drawn unbounded instead.
                                                If linecompAngle - Math.PI / 180 < Math.PI / 2 And linecompAngle + Math.PI / 180 > Math.PI / 2 And sillslist.Count > 0 Then
                                                    tempGrillebar = Nothing
                                                    If IsNothing(tempGrillebar) Or (Not IsNothing(tempGrillebar) AndAlso tempGrillebar.GrilleBarSegments.Count = 0) Then
                                                        For Each gb As GrilleBar In sillslist
                                                            If SupportBarType = SupportBarsValid.FullSupports _
                                                                And InStr(CalcSegArray(bcomp).Orientation.ToString(), LeftSideText) = 0 _
                                                                And Not (window.WindowType = WindowTypes.Curtainwall) _
                                                                And Not (window.WindowType = WindowTypes.DEightBottJoin) _
                                                                And Not (window.WindowType = WindowTypes.HalfRound) Then
                                                                tempGrillebar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness,
                                                                                                 NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                            Else
                                                                tempGrillebar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, True, gb,
                                                                                                 NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                                                            End If
                                                            If tempGrillebar IsNot Nothing Then
                                                                If tempGrillebar.GrilleBarSegments.Count > 0 Then
                                                                    GrillesBars.Add(tempGrillebar)
                                                                    Exit For
                                                                End If
                                                                tempGrillebar = Nothing
                                                            End If
                                                        Next
                                                    End If
                                                    ' If no sill support produced segments, an unbounded
                                                    ' line bar is added.
                                                    If tempGrillebar Is Nothing Then
                                                        GrillesBars.Add(GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness,
                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                    End If
                                                Else
                                                    ' A split sill is drawn as two bars from the sill
                                                    ' midpoint, each stopped at the last head support,
                                                    ' one in each direction. This needs at least one
                                                    ' head support recorded earlier, in this pane or a
                                                    ' previous one.
                                                    SplitSill = False
                                                    If JoineryI.SplitSillBar AndAlso CalcSegArray(bcomp).Orientation = CSOrientation.Sill Then
                                                        SplitSill = True
                                                    End If
                                                    If Not SplitSill Then
                                                        GrillesBars.Add(GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness,
                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                    Else
                                                        LastHeadSupport = HeadSupportBars(HeadSupportBars.Count - 1)
                                                        GrillesBars.Add(GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, True, LastHeadSupport,
                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                        ' The first half is recorded here, and the second
                                                        ' half by the common recording block that follows.
                                                        If GrillesBars.Count > 0 Then
                                                            LastGB = GrillesBars(GrillesBars.Count - 1)
                                                            Select Case CalcSegArray(bcomp).Orientation
                                                                Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                                                                    HeadSupportBars.Add(LastGB)
                                                                Case CSOrientation.LeftSide
                                                                    LeftSupportBars.Add(LastGB)
                                                                Case CSOrientation.RightSide
                                                                    RightSupportBars.Add(LastGB)
                                                                Case CSOrientation.Sill
                                                                    SillSupportBars.Add(LastGB)
                                                            End Select
                                                        End If
                                                        GrillesBars.Add(GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, False, LastHeadSupport,
                                                                                         NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI))
                                                    End If
                                                End If

                                                If GrillesBars.Count > 0 Then
                                                    LastGB = GrillesBars(GrillesBars.Count - 1)
                                                    Select Case CalcSegArray(bcomp).Orientation
                                                        Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                                                            HeadSupportBars.Add(LastGB)
                                                        Case CSOrientation.LeftSide
                                                            LeftSupportBars.Add(LastGB)
                                                        Case CSOrientation.RightSide
                                                            RightSupportBars.Add(LastGB)
                                                        Case CSOrientation.Sill
                                                            SillSupportBars.Add(LastGB)
                                                    End Select
                                                End If
                                                ' As in the radius branch, only the last rung
                                                ' registers the line's comp segment for support
                                                ' bars.
                                                If i = EndIndex AndAlso Not SupportBarSegs.ContainsKey(CalcSegArray(bcomp)) Then
                                                    SupportBarSegs.Add(CalcSegArray(bcomp), CalcSegArray)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next

                            Next
                        End If
                    Next
                Next

                'Adds support bars in the respective directions
                If SupportBarSegs IsNot Nothing AndAlso SupportBarSegs.Count > 0 Then
                    ' Each registered comp segment gets its support bars from
                    ' AddSupportGrilleBars, given the bars drawn so far and the offsets. Results
                    ' that ValidateDuplicateBar reports as duplicates of existing bars are
                    ' skipped.
                    SBSplitGrilleBars = New GrilleBarList
                    For Each currentbar As CompSegment In SupportBarSegs.Keys
                        SBSplitGrilleBars.AddRange(AddSupportGrilleBars(NewGlass, currentbar, SupportBarSegs(currentbar), GrillesBars, BarOffsets, JoineryI, ValidVert, ValidHorz))
                    Next
                    For Each DupBars In SBSplitGrilleBars
                        If ValidateDuplicateBar(GrillesBars, DupBars) = False Then
                            GrillesBars.Add(DupBars)
                        End If
                    Next
                End If

                ' Frank patterns add a full horizontal bar, a second horizontal bar halfway to the
                ' head (except lite pattern 12), and vertical bars at equal divisions between the
                ' last left and right bars.
                If JoineryI.PatternType = PatternTypes.Frank Then
                    LitePattern = JoineryI.FrankSettings.StandardFrankType

                    ' The full bar answers only count as Yes when the question exists. Both flags
                    ' start False when declared and are not reset between panes.
                    localq = NewGlass.Questions("Full Horizontal Bar")
                    If Not IsNothing(localq) Then
                        If localq.CurrentStringValue = "Yes" Then
                            FullminiHBAR = True
                        End If
                    End If
                    localq = NewGlass.Questions("Full Vertical Bar")
                    If Not IsNothing(localq) Then
                        If localq.CurrentStringValue = "Yes" Then
                            FullminiVBAR = True
                        End If
                    End If

                    ' FrankBarDOHeight is the window height minus FrankSize after the adjustments
                    ' below.
                    FrankTypeLiteW = window.Height

                    localq = NewGlass.Questions("Frank Lite Size")
                    If Not IsNothing(localq) Then
                        FrankSize = localq.CurrentFloatValue
                    End If
                    ' A missing or non-positive lite size defaults to half the window height.
                    If FrankSize <= 0 Then
                        FrankSize = window.Height / 2
                        If NewGlass.Width < NewGlass.Height Then
                            i = 1
                            Do While Not NewGlass.Questions("Vertical Specify " & i) Is Nothing
                                If UCase(NewGlass.Questions("Vertical Changed " & i).CurrentStringValue) = "FALSE" Then
                                    OD = NewGlass.Questions("Vertical Specify " & i).CurrentFloatValue
                                    Exit Do
                                End If
                                i += 1
                            Loop
                        End If
                    End If
                    ' FrankSize grows by window StartY plus the window height, minus the basis
                    ' extent. With StartY 0, height 60 and a DO from 2 with height 56: 20 + 60 -
                    ' 58 = 22. A DLO end then adds half of a 0.75 bar, giving 22.375 and
                    ' FrankBarDOHeight = 37.625.
                    Select Case JoineryI.FrankSettings.FrankDivStartPoint
                        Case FrankDivisionStartPoint.Based_From_DaylightOpening
                            FrankSize += window.StartY + FrankTypeLiteW - (DOHeight + DOStartY)
                        Case FrankDivisionStartPoint.Based_From_Glass
                            FrankSize += window.StartY + FrankTypeLiteW - (NewGlass.Height -
                                                                           NewGlass.StartY)
                        Case FrankDivisionStartPoint.Based_From_True_DLO
                            FrankSize += window.StartY + FrankTypeLiteW - (NewGlass.DOHeight -
                                                                           NewGlass.DOStartY)
                    End Select

                    Select Case JoineryI.FrankSettings.FrankDivEndPoint
                        Case FrankDivisionEndPoint.CenterLine
                        Case FrankDivisionEndPoint.DLO
                            FrankSize += Grilleapp.BarThickness / 2
                    End Select
                    FrankBarDOHeight = FrankTypeLiteW - FrankSize

                    ' FrankBarY is the middle of the chosen basis relative to window StartY. Any
                    ' other start point leaves it unchanged.
                    Select Case JoineryI.FrankSettings.FrankDivStartPoint
                        Case FrankDivisionStartPoint.Based_From_DaylightOpening
                            FrankBarY = DOStartY + DOHeight / 2 - window.StartY
                        Case FrankDivisionStartPoint.Based_From_Glass
                            FrankBarY = NewGlass.StartY + NewGlass.Height / 2 - window.StartY
                        Case FrankDivisionStartPoint.Based_From_OS_Frame
                            FrankBarY = NewGlass.DOStartY + NewGlass.DOHeight / 2 - window.StartY
                        Case FrankDivisionStartPoint.Based_From_True_DLO
                            FrankBarY = NewGlass.DOStartY + NewGlass.DOHeight / 2 - window.StartY
                    End Select

                    ' Heights outside the DLO fall back to the middle. With the DLO running from 2
                    ' to 58 relative to StartY, 37.625 is kept, but 60 would be reset to
                    ' FrankBarY.
                    If FrankBarDOHeight < NewGlass.DOStartY - window.StartY Then
                        FrankBarDOHeight = FrankBarY
                    ElseIf FrankBarDOHeight > NewGlass.DOStartY + NewGlass.DOHeight - window.StartY Then
                        FrankBarDOHeight = FrankBarY
                    End If

                    Select Case LitePattern
                        Case FLWType.LitePattern12
                            ' Lite pattern 12 uses a band narrowed by a third of the glass height
                            ' at each end. Heights outside that band are also reset to the middle.
                            If FrankBarDOHeight < NewGlass.DOStartY + NewGlass.Height / 3 - window.StartY Then
                                FrankBarDOHeight = FrankBarY
                            ElseIf FrankBarDOHeight > NewGlass.DOStartY + NewGlass.DOHeight - NewGlass.Height / 3 - window.StartY Then
                                FrankBarDOHeight = FrankBarY
                            End If
                    End Select

                    ' The last recorded bars per side become the Frank bars' end stops. These
                    ' lists are not reset per pane, so they may come from an earlier pane.
                    If Not IsNothing(LeftSupportBars) AndAlso LeftSupportBars.Count > 0 Then
                        LastLeftBar = LeftSupportBars(LeftSupportBars.Count - 1)
                    End If
                    If Not IsNothing(RightSupportBars) AndAlso RightSupportBars.Count > 0 Then
                        LastRightBar = RightSupportBars(RightSupportBars.Count - 1)
                    End If
                    If Not IsNothing(HeadSupportBars) AndAlso HeadSupportBars.Count > 0 Then
                        LastHeadBar = HeadSupportBars(HeadSupportBars.Count - 1)
                    End If
                    If Not IsNothing(SillSupportBars) AndAlso SillSupportBars.Count > 0 Then
                        LastSillBar = SillSupportBars(SillSupportBars.Count - 1)
                    End If

                    ' mudge is the gap from the Frank bar to the head. It uses a support's start
                    ' Y, the top of an arc (centre Y plus radius) for the listed curved shapes, or
                    ' the larger of a line's two Y values.
                    If Not IsNothing(LastHeadBar) Then
                        If LastHeadBar.GrilleBarType = GrilleBarTypes.Support Then
                            mudge = LastHeadBar.DrawStartY - FrankBarDOHeight - window.StartY
                        Else
                            Select Case NewGlass.GlassShape
                                Case WindowTypes.Curtainwall, WindowTypes.HalfRound, WindowTypes.Lozenge,
                                     WindowTypes.DEightBottJoin
                                    mudge = LastHeadBar.CenterY + LastHeadBar.Radius - FrankBarDOHeight - window.StartY
                                Case Else
                                    If LastHeadBar.DrawStartY > LastHeadBar.DrawEndY Then
                                        mudge = LastHeadBar.DrawStartY - FrankBarDOHeight - window.StartY
                                    Else
                                        mudge = LastHeadBar.DrawEndY - FrankBarDOHeight - window.StartY
                                    End If
                            End Select
                        End If
                    End If

                    ' Ax is the DLO's horizontal centre, and Ay converts the Frank height back to
                    ' drawing coordinates by adding window StartY.
                    Ax = NewGlass.DOStartX + NewGlass.DOWidth / 2
                    Ay = FrankBarDOHeight
                    Ay += window.StartY
                    linecompAngle = 0
                    ' Unless Full Horizontal Bar is Yes, the bar stops at the last left and right
                    ' bars. Otherwise it runs unbounded.
                    If Not FullminiHBAR AndAlso Not IsNothing(LastLeftBar) AndAlso Not IsNothing(LastRightBar) Then
                        FullHbar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, LastLeftBar, LastRightBar,
                                                    NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                    Else
                        FullHbar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness,
                                                    NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                    End If
                    If Not IsNothing(FullHbar) Then
                        GrillesBars.Add(FullHbar)
                    End If

                    ' Lite pattern 12 gets no second bar. Others place it halfway toward the head:
                    ' a Frank bar at 37.625 with mudge 10 gives 42.625.
                    If LitePattern <> FLWType.LitePattern12 AndAlso Not IsNothing(FullHbar) Then
                        Ay = FrankBarDOHeight + mudge / 2
                        Ay += window.StartY
                        linecompAngle = 0
                        FrankBar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, LastLeftBar, LastRightBar,
                                                    NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                        If Not IsNothing(FrankBar) Then
                            GrillesBars.Add(FrankBar)
                        End If
                    End If

                    If Not IsNothing(LastLeftBar) AndAlso Not IsNothing(LastRightBar) Then
                        ' The vertical Frank bars span the gap between the last left and right
                        ' bars. For DLO division that gap is narrowed by one bar and its start is
                        ' shifted half a bar. Left 10, right 50 and a 0.75 bar give start 10.375
                        ' and span 39.25, split by GetEqualDivisions into Number Wide + 1 parts.
                        mudge = LastRightBar.DrawStartX - LastLeftBar.DrawStartX
                        Multi = New List(Of Single)
                        NumWide = CInt(NewGlass.Questions("Number Wide").CurrentFloatValue)
                        FrankBarX = LastLeftBar.DrawStartX
                        Select Case JoineryI.FrankSettings.ExtraBarDivisionType
                            Case DivisionType.DaylightOpening
                                FrankBarX += Grilleapp.BarThickness / 2
                                mudge -= Grilleapp.BarThickness
                        End Select

                        ' Vertical bars pass through the DLO's vertical centre at pi/2 and are
                        ' stopped by the bars chosen below.
                        Ay = NewGlass.DOStartY + NewGlass.DOHeight / 2
                        linecompAngle = Math.PI / 2
                        Multi = GetEqualDivisions(JoineryI.FrankSettings.ExtraBarDivisionType, NumWide + 1, mudge, FrankBarX)
                        For Each Ax In Multi
                            ' Unless Full Vertical Bar is Yes, the full horizontal bar replaces
                            ' the sill as the lower stop, so vertical bars run from it to the
                            ' head. LastSillBar stays overwritten for the rest of the pane.
                            If Not FullminiVBAR Then
                                LastSillBar = FullHbar
                            End If
                            If Not IsNothing(LastHeadBar) AndAlso Not IsNothing(LastSillBar) Then
                                FrankBar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, LastSillBar, LastHeadBar,
                                                            NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                            ElseIf LastHeadBar IsNot Nothing Then
                                FrankBar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness, True, LastHeadBar,
                                                            NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                            Else
                                FrankBar = GetLineGrilleBar(Ax, Ay, CSng(linecompAngle), Grilleapp.BarThickness,
                                                            NewGlass, CutLengthGlass, internalCutLengthGlass, JoineryI)
                            End If
                            If Not IsNothing(FrankBar) Then
                                GrillesBars.Add(FrankBar)
                            End If
                        Next

                    End If

                End If

                'Spoke section
                SpokeBars = New GrilleBarList
                ' Spokes are spaced along the pane's radius DO segments and drawn as line bars
                ' from the arc centre at the matching angle.
                SpokeSegments = New SegmentList
                If NewGlass.Questions("Number of Spokes") IsNot Nothing Then
                    For Each Seg In NewGlass.DOSegments
                        If Seg.SegmentType = SegmentTypes.Radius Then
                            SpokeSegments.Add(Seg)
                            TRadSegment = CType(Seg, RadiusSegment)
                            ' TotalLength is the arc length |EndAngle x Radius| of the last radius
                            ' segment found. An EndAngle of pi with radius 20 gives about 62.83.
                            TotalLength = CSng(Math.Abs(TRadSegment.EndAngle * TRadSegment.Radius))
                        End If
                    Next

                    If TotalLength > 0 And NewGlass.Questions("Number of Spokes").CurrentFloatValue > 0 Then
                        'Calculate the length between spokes
                        Select Case NewGlass.GlassShape
                            ' Round and eyebrow shapes divide the arc into n gaps, and other
                            ' shapes into n + 1, keeping spokes off both ends. A length of 60 with
                            ' 2 spokes gives spacing 30 for round, or 20 otherwise, with spokes at
                            ' 20 and 40.
                            Case WindowTypes.Round, WindowTypes.Eyebrow
                                TRadiusTS = TotalLength / NewGlass.Questions("Number of Spokes").CurrentFloatValue
                            Case WindowTypes.SegmentSquare, WindowTypes.SegmentRounded, WindowTypes.Oval
                                TRadiusTS = TotalLength /
                                (NewGlass.Questions("Number of Spokes").CurrentFloatValue + 1)
                            Case Else
                                TRadiusTS = TotalLength /
                                (NewGlass.Questions("Number of Spokes").CurrentFloatValue + 1)
                        End Select

                        TotalLength2 = 0
                        If NewGlass.Questions("Number Wide").Visible Then
                            FrankNwide = CInt(NewGlass.Questions("Number Wide").CurrentFloatValue)
                        End If
                        NumofSpokes = CInt(NewGlass.Questions("Number of Spokes").CurrentFloatValue)
                        ' TotalLength2 is the running distance along the arc for each spoke,
                        ' growing by one spacing per spoke.
                        For i = 1 To NumofSpokes
                            TotalLength2 += TRadiusTS
                            MidBar = False
                            SpokeDrawn = False
                            SkipSpoke = False

                            ' MidBar marks the middle spoke of an odd count. With 5 spokes
                            ' Truncate(2.5) = 2, so spoke 3 is the middle one.
                            If i - 1 = System.Math.Truncate(NumofSpokes / 2) And Not (NumofSpokes Mod 2 = 0) Then
                                MidBar = True
                            End If
                            SpokeSupportType = SupportBarType

                            ' A middle spoke on a square pane with mid-bar supports is terminated
                            ' as if full supports were used.
                            If MidBar And SpokeSupportType = SupportBarsValid.MidBarSupport Then
                                Select Case NewGlass.GlassShape
                                    Case WindowTypes.Square
                                        SpokeSupportType = SupportBarsValid.FullSupports
                                End Select
                            End If
                            ' With an odd Number Wide, the middle spoke is skipped on these shapes
                            ' when support bars cover all components, the head only, or horizontal
                            ' components only.
                            If MidBar And FrankNwide Mod 2 = 1 Then
                                Select Case NewGlass.GlassShape
                                    Case WindowTypes.DEightRightJoin, WindowTypes.Curtainwall
                                        'Full supports are on
                                        Select Case JoineryI.SupportBarPurpose
                                            Case SupportBarOrientations.AllComponents, SupportBarOrientations.Headonly,
                                                 SupportBarOrientations.HorizontalComponentsOnly
                                                SkipSpoke = True
                                        End Select
                                End Select
                            End If

                            If Not SkipSpoke Then
                                For Each Seg In SpokeSegments
                                    TRadSegment = CType(Seg, RadiusSegment)
                                    ' The spoke's angle is measured back from the segment end: Ag
                                    ' = StartAngle + EndAngle - distance / radius. With start 0,
                                    ' end pi, radius 20 and distance 20 this gives pi - 1. A later
                                    ' segment that also qualifies overrides the earlier result.
                                    If Math.Round(TotalLength2, 3) <= Math.Round(TRadSegment.EndAngle * TRadSegment.Radius, 3) Then
                                        Ag = TRadSegment.StartAngle + TRadSegment.EndAngle - TotalLength2 / TRadSegment.Radius

                                        'Get the curved portion to attach to
                                        For Each gb As GrilleBar In GrillesBars
                                            ' A curved bar counts as this arc's bar when its
                                            ' centre matches within 1/32. CurvedBar is not cleared
                                            ' per spoke, so a previous match remains when none is
                                            ' found.
                                            If gb.GrilleBarType = GrilleBarTypes.Curved AndAlso Math.Abs(gb.CenterX - TRadSegment.CenterX) <= 0.03125 AndAlso Math.Abs(gb.CenterY - TRadSegment.CenterY) <= 0.03125 Then
                                                CurvedBar = gb
                                            End If
                                        Next
                                    End If
                                Next

                                If Not IsNothing(CurvedBar) Then
                                    ' With full supports, the spoke is tried against line and
                                    ' support bars in list order, with the curved bar as a
                                    ' fallback after each failed attempt. Other support types stop
                                    ' the spoke at the curved bar directly.
                                    Select Case SpokeSupportType
                                        Case SupportBarsValid.FullSupports
                                            For Each gb As GrilleBar In GrillesBars
                                                Select Case gb.GrilleBarType
                                                    Case GrilleBarTypes.Line, GrilleBarTypes.Support
                                                        SpokeBar = GetLineGrilleBar(TRadSegment.CenterX, TRadSegment.CenterY, CSng(Ag),
                                                                                    Grilleapp.BarThickness, False, gb, NewGlass, CutLengthGlass,
                                                                                    internalCutLengthGlass, JoineryI)
                                                        ' A spoke counts as drawn when its start X is not 0
                                                        ' or it has segments.
                                                        If SpokeBar.DrawStartX <> 0 OrElse SpokeBar.GrilleBarSegments.Count <> 0 Then
                                                            SpokeDrawn = True
                                                            Exit For
                                                        End If
                                                End Select
                                                If Not SpokeDrawn Then
                                                    SpokeBar = GetLineGrilleBar(TRadSegment.CenterX, TRadSegment.CenterY, CSng(Ag),
                                                                                Grilleapp.BarThickness, False, CurvedBar, NewGlass, CutLengthGlass,
                                                                                internalCutLengthGlass, JoineryI)
                                                    If SpokeBar.DrawStartX <> 0 OrElse SpokeBar.GrilleBarSegments.Count <> 0 Then
                                                        SpokeDrawn = True
                                                    End If
                                                End If

                                            Next
                                        Case Else
                                            'Add Line Grille Bar
                                            SpokeBar = GetLineGrilleBar(TRadSegment.CenterX, TRadSegment.CenterY, CSng(Ag),
                                                                        Grilleapp.BarThickness, False, CurvedBar, NewGlass, CutLengthGlass,
                                                                        internalCutLengthGlass, JoineryI)
                                            If SpokeBar.DrawStartX <> 0 OrElse SpokeBar.GrilleBarSegments.Count <> 0 Then
                                                SpokeDrawn = True
                                            End If
                                    End Select
                                End If

                                ' Drawn spokes that duplicate existing bars are dropped without a
                                ' message. Undrawn spokes add a limitation.
                                If SpokeDrawn AndAlso Not IsNothing(SpokeBar) Then
                                    If Not ValidateDuplicateBar(GrillesBars, SpokeBar) Then SpokeBars.Add(SpokeBar)
                                Else
                                    AddPatternLimitation(NewGlass, "Spoke did not draw")
                                End If
                            End If
                        Next
                        ' Spokes are inserted at the front of the pane's bar list, ahead of the
                        ' bars they end against.
                        GrillesBars.InsertRange(0, SpokeBars)
                    End If

                End If

                If Not IsNothing(GrillesBars) Then
                    ' The pane's bars join the class-level list.
                    GrilleBars.AddRange(GrillesBars)
                End If

                'Surround already captured in the first step
                bHasSurround = UnitHasSurround(JoineryI)
                ' The interior surround bars are added once when any bar in GrilleBars has its
                ' midpoint inside this pane's DLO, with Y compared to three decimals. GrilleBars
                ' already holds earlier panes' bars, so those can trigger the addition too.
                If bHasSurround Then
                    For Each gb As GrilleBar In GrilleBars
                        Ax = gb.DrawStartX + (gb.DrawEndX - gb.DrawStartX) / 2
                        Ay = gb.DrawStartY + (gb.DrawEndY - gb.DrawStartY) / 2
                        If (Ax >= NewGlass.DOStartX And Ax <= NewGlass.DOStartX + NewGlass.DOWidth) _
                        AndAlso (Math.Round(Ay, 3) >= Math.Round(NewGlass.DOStartY, 3) And Math.Round(Ay, 3) <= Math.Round(NewGlass.DOStartY + NewGlass.DOHeight, 3)) Then
                            GrilleBars.AddRange(SideSurroundBars)
                            Exit For
                        End If
                    Next
                End If

                'Set Standard Constraint
                StandardFound = False

                ' Standard starts as No and is set again at the end. The bar selections are read
                ' afresh after SetStandardOptions.
                NewGlass.Questions("Standard").CurrentAnswer = NewGlass.Questions("Standard").Answers("No")
                'setting the default standard according to the window types
                SetStandardOptions(NewGlass, JoineryI.StandardHorzBars, JoineryI.StandardVertBars, False)
                LeftSide = NewGlass.Questions("Vertical Bars").CurrentStringValue
                Horz = NewGlass.Questions("Horizontal Bars").CurrentStringValue

                ' Selections are turned into enum-style names so they can be compared with the
                ' joinery's standard bar enums through ToString. A value A & B becomes A_And_B,
                ' and remaining spaces become underscores.
                gvbars = Replace(LeftSide, " & ", "_And_")
                gvbars = Replace(gvbars, " ", "_")
                gHbars = Replace(Horz, " & ", "_And_")
                gHbars = Replace(gHbars, " ", "_")

                StandardFound = False

                'Standard spoke determination
                If gvbars = JoineryI.StandardVertBars.ToString AndAlso gHbars = JoineryI.StandardHorzBars.ToString Then

                    localq = NewGlass.Questions("Number of Spokes")
                    If Not IsNothing(localq) Then
                        If localq.CurrentFloatValue = JoineryI.StandardNumberOfSpokes Then
                            StandardFound = True
                        End If
                    End If

                End If

                If StandardFound And JoineryI.PatternType = PatternTypes.Prairie Then
                    If JoineryI.DOSizing Then
                        ' Under DO sizing, a standard DO size of 0 or less disables this test.
                        ' Otherwise, if either DO value of the first pane (not the current one)
                        ' differs by more than 0.25, the pane is rejected: standard 3.0 against
                        ' 3.3 fails.
                        If JoineryI.StandardDOSize > 0 And (Math.Abs(JoineryI.StandardDOSize - glass(0).Questions("Horizontal Bar Daylight Opening").CurrentFloatValue) > 0.25 Or Math.Abs(JoineryI.StandardDOSize - glass(0).Questions("Vertical Bar Daylight Opening").CurrentFloatValue) > 0.25) Then
                            StandardFound = False
                        End If
                    End If
                End If

                If StandardFound Then
                    Select Case JoineryI.PatternType
                        Case PatternTypes.Prairie, PatternTypes.DblPrairie
                        ' Prairie patterns need nothing beyond the checks above. Frank patterns
                        ' also need the DO size match, the full bar answers implied by the
                        ' standard Frank type, and the standard Number Wide when extra verticals
                        ' are allowed.
                        Case PatternTypes.Frank

                            If JoineryI.StandardDOSize > 0 And (Math.Abs(JoineryI.StandardDOSize - glass(0).Questions("Horizontal Bar Daylight Opening").CurrentFloatValue) > 0.25 Or Math.Abs(JoineryI.StandardDOSize - glass(0).Questions("Vertical Bar Daylight Opening").CurrentFloatValue) > 0.25) Then
                                StandardFound = False
                            End If

                            Select Case JoineryI.FrankSettings.StandardFrankType
                                ' Lite patterns 12 and 14 reject a No answer to Full Vertical Bar.
                                ' Other Frank types compare both full bar answers with the
                                ' standard flags.
                                Case FLWType.LitePattern12, FLWType.LitePattern14

                                    'check if vertical bar is there
                                    localq = NewGlass.Questions("Full Vertical Bar")
                                    If Not IsNothing(localq) Then
                                        Select Case localq.CurrentStringValue
                                            Case "No"
                                                StandardFound = False
                                        End Select
                                    End If

                                Case Else
                                    localq = NewGlass.Questions("Full Horizontal Bar")
                                    If Not IsNothing(localq) Then
                                        Select Case localq.CurrentStringValue
                                            Case "Yes"
                                                If Not JoineryI.FrankSettings.StandardFullHorizontalBar Then
                                                    StandardFound = False
                                                End If
                                            Case "No"
                                                If JoineryI.FrankSettings.StandardFullHorizontalBar Then
                                                    StandardFound = False
                                                End If
                                        End Select
                                    End If

                                    localq = NewGlass.Questions("Full Vertical Bar")
                                    If Not IsNothing(localq) Then
                                        Select Case localq.CurrentStringValue
                                            Case "Yes"
                                                If Not JoineryI.FrankSettings.StandardFullVerticalBar Then
                                                    StandardFound = False
                                                End If
                                            Case "No"
                                                If JoineryI.FrankSettings.StandardFullVerticalBar Then
                                                    StandardFound = False
                                                End If
                                        End Select
                                    End If

                            End Select

                            If JoineryI.FrankSettings.AllowExtraVerticalBars _
                            AndAlso JoineryI.FrankSettings.StandardNumWide > 0 _
                            Then
                                localq = NewGlass.Questions("Number Wide")
                                If Not localq Is Nothing Then
                                    If CInt(localq.CurrentFloatValue) <> JoineryI.FrankSettings.StandardNumWide _
                                    Then
                                        StandardFound = False
                                    End If
                                End If
                            End If
                        Case PatternTypes.Ladder

                            ' Ladder standards compare per-side counts when any of them is set,
                            ' and otherwise compare the single LadderCount against all four sides.
                            GetLadderCount(NewGlass, CheckLadderCounts)

                            If JoineryI.standardLadders.Head > 0 Or JoineryI.standardLadders.RightSide > 0 Or
                            JoineryI.standardLadders.LeftSide > 0 _
                                Or JoineryI.standardLadders.Sill > 0 Then
                                If JoineryI.standardLadders.Head <> CheckLadderCounts.Head Then StandardFound = False
                                If JoineryI.standardLadders.LeftSide <> CheckLadderCounts.LeftSide Then StandardFound = False
                                If JoineryI.standardLadders.RightSide <> CheckLadderCounts.RightSide Then StandardFound = False
                                If JoineryI.standardLadders.Sill <> CheckLadderCounts.Sill Then StandardFound = False
                            Else
                                If JoineryI.standardLadders.LadderCount <> CheckLadderCounts.Head Then StandardFound = False
                                If JoineryI.standardLadders.LadderCount <> CheckLadderCounts.LeftSide Then StandardFound = False
                                If JoineryI.standardLadders.LadderCount <> CheckLadderCounts.RightSide Then StandardFound = False
                                If JoineryI.standardLadders.LadderCount <> CheckLadderCounts.Sill Then StandardFound = False
                            End If
                    End Select
                End If

                'Set the standard if found.  
                'If standard not found, then there must be a unique bar
                'Or unusual combination.

                If StandardFound Then
                    ' Standard is answered by selecting one of the question's existing answers,
                    ' Yes or No, rather than setting free text.
                    NewGlass.Questions("Standard").CurrentAnswer = NewGlass.Questions("Standard").Answers("Yes")
                Else
                    NewGlass.Questions("Standard").CurrentAnswer = NewGlass.Questions("Standard").Answers("No")
                End If

' Reached by each pane, whether or not it has divisions.
NoDivision:
                ' Lite counts are derived from the pane and joinery after any bars have been
                ' added.
                CalcNumLites(NewGlass, JoineryI)

            Next
        End If

        ' This restores the order changed before the pane loop, by the flag that governed it.
        If blnGlassReordered Then ReorderGlass(True)

        'Need to reset the bring through options to
        'Make sure not overwritten user selections
        'Outside of the division.
        For Each NewGlass In glass
            If Not NewGlass Is Nothing Then
                ' Locks the horizontal bring-through question on each pane with a Typical
                ' division. This runs after the pane order has been restored.
                If InStr(NewGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                    LockQuestion = NewGlass.Questions("Bring Horizontal Bars Through")
                    LockQuestion.Locked = True
                End If
            End If
        Next

    End Sub

#End Region
End Class
