' Lays out grille bars on every glass of a window and records the resulting answers back into each
' glass's questions. ApplyLayout reads each glass's counts, division type, checkrail and
' bring-through answers, and takes per-glass joinery settings from JoineryI. It then works out
' horizontal and vertical bar positions. For rectangle and cross patterns it builds straight bars
' at those positions. For the diamond pattern it joins the edge points with diagonal bars.
' Surround and miter bars, TDL glass, standard-size flags and the equal-spacing answer are
' produced along the way. The method depends on the glass list, GrilleBars, Grilleapp, window and
' JoineryI members being set, and it undoes any glass reordering at the end.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Interface
Imports ZALDETIA.CommonLibrary
Partial Public Class GP25
    Inherits clsGrillePattern

#Region " ApplyLayout Method "
    ''' <summary>
    ''' Rebuilds GrilleBars from scratch for all glass in the window. It exits early with nothing
    ''' changed when there is no glass or no grille engine. When no grille app is chosen, GrilleBars
    ''' ends up empty, but the fill-type pass and the final visibility refresh still run.
    ''' </summary>
    Public Overrides Sub ApplyLayout()

        'Test whether there is any glass or the pattern can apply a grilleapp
        If glass.Count = 0 Or grilleEngine Is Nothing Then Exit Sub

        ' Only the first glass is inspected, because both branches leave the loop. Its question
        ' set alone decides whether Initialize builds the questions (none exist yet) or
        ' Validate_Questions checks the existing ones.
        For Each objGlass As Glass In glass
            If objGlass.Questions.Count = 0 Then
                Call Initialize()
                Exit For
            Else
                Call Validate_Questions()
                Exit For
            End If
        Next

        If glass.Count > 0 Then
            ' A window-level joinery is fetched by passing Nothing, so ReorderGlass can be decided
            ' before any glass is processed. JoineryI is replaced per glass inside the layout
            ' loop.
            JoineryI = GetPatternJoineryType(Nothing)
        End If

        ValidateGAIandGlass()
        ' OrigWindowGlassList is pointed at the glass collection as it stands before ReorderGlass
        ' runs.
        OrigWindowGlassList = glass

        ' The reorder flag is captured here because JoineryI is reassigned for every glass later
        ' on. The final ReorderGlass(True) call must use this window-level decision, not whatever
        ' the last glass's joinery says.
        Dim blnGlassReordered As Boolean = JoineryI.ReorderGlass
        If JoineryI.ReorderGlass = True Then
            Call ReorderGlass(False)
        End If

        ' i is the glass index. SetStandardNum here and GetStandardNum in the layout loop both use
        ' it. Both loops walk the same glass collection in the same order, so the indexes line up.
        Dim i As Integer
        Dim sngStandardGrilleApp As Single
        i = 0
        For Each objGlass As Glass In glass
            ' Every glass whose division-type answer has a backend name containing "Typical" gets
            ' its standard sizes recorded under its index. The "Grille Division Type" question is
            ' read directly, so each glass is expected to carry it.
            If InStr(objGlass.Questions("Grille Division Type").CurrentAnswer.BackendName, "Typical") > 0 Then
                Call SetStandardNum(i)
            End If
            i = i + 1
        Next


        'Clear Out Previous Grille Bars
        GrilleBars.Clear()

        ' UseApp is true only when a grille app exists, there is at least one glass, and the app's
        ' display name is not "None". Otherwise the whole per-glass layout is skipped and
        ' GrilleBars stays cleared.
        Dim UseApp As Boolean = False
        If Not Grilleapp Is Nothing And glass.Count > 0 Then
            If Grilleapp.DisplayName <> "None" Then
                UseApp = True
            End If
        End If


        If UseApp = True Then


            'Only do common calcs once
            sngStandardGrilleApp = Grilleapp.BarThickness

            ' i restarts at zero so that the GetStandardNum lookup further down matches the
            ' indexes used by SetStandardNum above.
            i = 0
            For Each objGlass As Glass In glass

                ' TDL glass from a previous layout is discarded so that GenerateTDLGlass below
                ' starts from an empty list.
                objGlass.TDLGlass.Clear()

                ' Collects only this glass's bars. They are appended to GrilleBars after the TDL
                ' step and are also the set checked before miter bars are added.
                Dim DrawingGrilleBars As New GrilleBarList
                SetVisibility(objGlass)
                SetAnswerVisibility(objGlass)
                SetSpecifyVisibility(objGlass)

                'Get the joinery for the glass.
                JoineryI = GetPatternJoineryType(objGlass)

                ValidateSpecifyOptions(objGlass, Nothing, Nothing)


                ' The answers are converted with CInt, which rounds to the nearest integer, so 2.6
                ' gives 3. These counts are "touches", meaning lites across or up. The number of
                ' bars is the touch count minus one, so 3 touches wide give two vertical bars.
                Dim intNumberOfTouchesWide As Integer = CInt(objGlass.Questions("Number Wide").CurrentFloatValue)
                Dim intNumberOfTouchesHigh As Integer = CInt(objGlass.Questions("Number High").CurrentFloatValue)

                ' When the joinery treats the answers as bar counts, each count is raised by one
                ' to turn it into touches. For example, "Number Wide" = 2 bars becomes 3 touches.
                If JoineryI.WideHighReference = GP25.WideHighReference.Number_Of_Bars Then
                    intNumberOfTouchesWide = intNumberOfTouchesWide + 1
                    intNumberOfTouchesHigh = intNumberOfTouchesHigh + 1

                ElseIf JoineryI.WideHighReference = GP25.WideHighReference.DiamondNumberOfTouches Then

                    ' For the diamond-touch reference, both counts are handed to CalcNumtouches
                    ' together with the joinery.
                    Call CalcNumtouches(intNumberOfTouchesWide, intNumberOfTouchesHigh, JoineryI)

                End If

                ' These lists stay empty unless bars are brought through from another glass. In
                ' that case they supply the positions and the bar count.
                Dim PreviousHorizontalGrilleBars As New GrilleBarList
                Dim PreviousVerticalGrilleBars As New GrilleBarList

                Dim Daylight_sill As Single
                Dim Daylight_Height As Single
                ' Daylight_sill and Daylight_Height are declared without values and used
                ' afterwards as the vertical daylight extent. GetDOHeight is expected to fill
                ' them.
                Call GetDOHeight(objGlass, window, Daylight_sill, Daylight_Height, JoineryI)

                Dim SpecifyY() As Double
                Dim SpecifyX() As Double
                ' SpecifyX and SpecifyY are only filled in this case. Later branches test them for
                ' Nothing to choose between user-specified coordinates and calculated spacing.
                If InStr(objGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Or JoineryI.AlwaysUseCustomSpecify Then
                    Call GetSpecifyCoordinates(objGlass, SpecifyX, SpecifyY)
                End If


                ' For X patterns, the daylight height used for spacing is replaced by the "X
                ' Pattern Division Height" answer. A negative answer becomes 999 and is then
                ' clamped to the daylight height. Any answer above the daylight height is written
                ' back clamped. With daylight 40 and an answer of -1, the height stays 40; with an
                ' answer of 30, spacing uses 30. Errors here, such as a missing question, are
                ' swallowed and leave the height unchanged.
                If JoineryI.XPatternValid = True Then
                    Try
                        Dim sngXTop As Single = objGlass.Questions("X Pattern Division Height").CurrentFloatValue

                        If sngXTop < 0 Then
                            sngXTop = 999.0!
                        End If

                        If sngXTop > Daylight_Height Then
                            sngXTop = Daylight_Height
                            objGlass.Questions("X Pattern Division Height").CurrentFloatValue = Daylight_Height
                        End If
                        Daylight_Height = sngXTop
                    Catch
                    End Try
                End If

                Dim TempGlass As Glass
                Dim NoDOGlass As Glass
                Dim ExteriorSurroundBars As GrilleBarList
                Dim InternalSurroundBars As GrilleBarList
                Dim MiterBars As New GrilleBarList
                Dim TotalDoSegments As New SegmentList
                ' UnitSurround decides whether surround bars are drawn. It is evaluated again
                ' after the bars are built, to decide whether miter bars join GrilleBars.
                Dim UnitSurround As Boolean = UnitHasSurround(JoineryI)


                ' In each surround block below, the coping offsets are moved into the surround
                ' offsets and then zeroed. Later cut-length calculations for the same grille set
                ' therefore see no coping offset. For example, with a head coping of 0.5 and a
                ' head width of 0.75, the head offset is 0.5 when starting at the daylight opening
                ' and 1.25 when starting at the glass.
                If UnitSurround Then
                    ' One segment list is shared by all DrawSurround calls for this glass. It
                    ' collects the daylight segments that later define TempGlass.
                    TotalDoSegments = New SegmentList

                    If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround = True Then
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetHead
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSide
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSill

                        JoineryI.ExteriorGrilles.CopingOffsetSill = 0.0!
                        JoineryI.ExteriorGrilles.CopingOffsetSide = 0.0!
                        JoineryI.ExteriorGrilles.CopingOffsetHead = 0.0!

                        ' A Glass start point pushes each surround offset out by that side's
                        ' surround width. A Daylight_Opening start point leaves the offsets as
                        ' copied.
                        Select Case JoineryI.ExteriorGrilles.CopingStartPoint
                            Case GP25.DivisionStartPointEnum.Daylight_Opening

                            Case GP25.DivisionStartPointEnum.Glass
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth
                                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth
                        End Select

                        ExteriorSurroundBars = DrawSurround(objGlass, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth, TotalDoSegments, JoineryI.ExteriorGrilles.CopingStartPoint)

                    End If


                    ' The internal grille surround follows the same steps as the exterior one. Its
                    ' bars are kept separately so their segments can be merged into the miter
                    ' bars.
                    If JoineryI.InternalGrilles.SurroundSettings.HasSurround = True Then
                        JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetHead
                        JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSide
                        JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSill

                        JoineryI.InternalGrilles.CopingOffsetSill = 0.0!
                        JoineryI.InternalGrilles.CopingOffsetSide = 0.0!
                        JoineryI.InternalGrilles.CopingOffsetHead = 0.0!

                        Select Case JoineryI.InternalGrilles.CopingStartPoint
                            Case GP25.DivisionStartPointEnum.Daylight_Opening

                            Case GP25.DivisionStartPointEnum.Glass
                                JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth
                                JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth
                                JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth
                        End Select

                        InternalSurroundBars = DrawSurround(objGlass, JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth, TotalDoSegments, JoineryI.InternalGrilles.CopingStartPoint)

                    End If

                    ' Unlike the exterior and internal blocks, the interior coping offsets are
                    ' added to the existing surround offsets rather than replacing them. This runs
                    ' whether or not the interior grilles have a surround.
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetHead
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetSide
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InteriorGrilles.CopingOffsetSill

                    JoineryI.InteriorGrilles.CopingOffsetSill = 0.0!
                    JoineryI.InteriorGrilles.CopingOffsetSide = 0.0!
                    JoineryI.InteriorGrilles.CopingOffsetHead = 0.0!

                    Select Case JoineryI.InteriorGrilles.CopingStartPoint
                        Case GP25.DivisionStartPointEnum.Daylight_Opening

                        Case GP25.DivisionStartPointEnum.Glass
                            JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth
                            JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth
                            JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO + JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth
                    End Select

                    ' The miter bars are first drawn measured from the daylight opening. They are
                    ' redrawn from the interior coping start point only when interior bars are
                    ' both drawn and drawn to cut length.
                    MiterBars = DrawSurround(objGlass, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, TotalDoSegments, GP25.DivisionStartPointEnum.Daylight_Opening)

                    If JoineryI.InteriorGrilles.DrawGrilleBars And JoineryI.InteriorGrilles.DrawToCutLength Then
                        MiterBars = DrawSurround(objGlass, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, TotalDoSegments, JoineryI.InteriorGrilles.CopingStartPoint)
                    End If

                    ' Without an interior surround, the miter bars are kept but emptied of their
                    ' own segments. They can still carry the exterior and internal segments merged
                    ' in below.
                    If JoineryI.InteriorGrilles.SurroundSettings.HasSurround = False Then
                        For Each gb As GrilleBar In MiterBars
                            gb.GrilleBarSegments.Clear()
                        Next
                    End If

                    ' Exterior surround segments go into each miter bar's air-space list, and
                    ' internal surround segments into its internal list. Bars are paired by index,
                    ' and only when both lists have the same count.
                    If Not IsNothing(MiterBars) Then
                        If Not IsNothing(ExteriorSurroundBars) Then
                            If (ExteriorSurroundBars.Count = MiterBars.Count) Then
                                For i2 As Integer = 0 To ExteriorSurroundBars.Count - 1

                                    Dim b1 As GrilleBar = MiterBars.Item(i2)
                                    Dim b2 As GrilleBar = ExteriorSurroundBars.Item(i2)

                                    If Not IsNothing(b1) AndAlso Not IsNothing(b2) Then
                                        b1.GrilleBarSegmentsAirSpace.AddRange(b2.GrilleBarSegments)
                                    End If

                                Next
                            End If
                        End If

                        If Not IsNothing(InternalSurroundBars) Then
                            If (InternalSurroundBars.Count = MiterBars.Count) Then
                                For i2 As Integer = 0 To InternalSurroundBars.Count - 1

                                    Dim b1 As GrilleBar = MiterBars.Item(i2)
                                    Dim b2 As GrilleBar = InternalSurroundBars.Item(i2)

                                    If Not IsNothing(b1) AndAlso Not IsNothing(b2) Then
                                        b1.GrilleBarSegmentsInternal.AddRange(b2.GrilleBarSegments)
                                    End If

                                Next
                            End If
                        End If
                    End If


                    ' TempGlass copies the shape, position and segments of objGlass but takes its
                    ' daylight extents from the collected surround segments via GetOAValues. When
                    ' no segments were collected, TempGlass stays Nothing and the bar builders get
                    ' Nothing for it.
                    If TotalDoSegments.Count > 0 Then
                        TempGlass = New Glass
                        GetOAValues(TotalDoSegments, TempGlass.DOStartX, TempGlass.DOStartY, TempGlass.DOWidth, TempGlass.DOHeight)
                        TempGlass.GlassFacing = objGlass.GlassFacing
                        TempGlass.GlassSegments = objGlass.GlassSegments
                        TempGlass.GlassShape = objGlass.GlassShape
                        TempGlass.Height = objGlass.Height
                        TempGlass.StartX = objGlass.StartX
                        TempGlass.StartY = objGlass.StartY
                        TempGlass.Width = objGlass.Width
                        TempGlass.DOSegments = TotalDoSegments
                    End If


                ElseIf JoineryI.InteriorGrilles.DrawToCutLength Then
                    ' Without a surround, TempGlass comes from the interior grilles' cut-length
                    ' glass, but only when interior bars are drawn to cut length.
                    GetCutLengthGlass(objGlass, JoineryI.InteriorGrilles)
                    TempGlass = JoineryI.InteriorGrilles.Glass
                End If

                Dim DiamondCornerBars As New GrilleBarList
                ' NoDOGlass is set only for internal grilles with a positive thickness that are
                ' drawn to cut length. Otherwise Nothing is passed to the bar builders.
                If JoineryI.InternalGrilles.BarThickness > 0 And JoineryI.InternalGrilles.DrawToCutLength Then
                    GetCutLengthGlass(objGlass, JoineryI.InternalGrilles)
                    NoDOGlass = JoineryI.InternalGrilles.Glass
                End If

                ' The exterior cut-length glass is computed for every glass, whatever the surround
                ' or interior settings.
                GetCutLengthGlass(objGlass, JoineryI.ExteriorGrilles)


                '********************
                'Get Horizontal Positions
                '********************
                Dim sngBarLength() As Single
                Dim dblHorizontalBars() As Double
                Dim CsHeightArray() As Double
                Dim intBarCount As Integer
                Dim BarLength As Double
                Dim UseExistingHorizontals As Boolean

                ' Horizontal positions are only needed with at least two touches high, that is, at
                ' least one horizontal bar.
                If intNumberOfTouchesHigh > 1 Then

                    UseExistingHorizontals = False
                    ' Bars are brought through when the answer is "Yes" and either the question is
                    ' visible, or all daylight openings are the same and this is not the first
                    ' glass.
                    If objGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" And (objGlass.Questions("Bring Horizontal Bars Through").Visible = True Or (JoineryI.AllDOsSame = True And objGlass IsNot glass(0))) Then
                        UseExistingHorizontals = True
                    End If

                    If UseExistingHorizontals = True Then
                        ' The touch count is replaced by the previous glass's bar count plus one.
                        ' This keeps the position array exactly as long as the list it is copied
                        ' from.
                        PreviousHorizontalGrilleBars = GetPreviousHorizontalGrilleBars(objGlass)
                        intNumberOfTouchesHigh = PreviousHorizontalGrilleBars.Count + 1
                    End If


                    ' One slot per bar: with 4 touches the upper bound is 2, giving three bars.
                    ' Every bar starts at the grille app's thickness.
                    ReDim dblHorizontalBars(intNumberOfTouchesHigh - 2)
                    ReDim sngBarLength(UBound(dblHorizontalBars))

                    For intBarCount = 0 To UBound(sngBarLength)
                        sngBarLength(intBarCount) = sngStandardGrilleApp
                    Next


                    ' In per-bar mode, each "Horizontal Applied n" answered "Yes" gives bar n-1
                    ' the checkrail thickness (n counts from 1). Otherwise, a single bar chosen by
                    ' "Checkrail Bar Number" gets it when the orientation is Horizontal. A bar
                    ' number outside the array, or a missing question, is swallowed by the Try.
                    If JoineryI.HasCheckrail = True Then
                        If JoineryI.CheckrailSetup = GP25.CheckRailSetups.SelectperBar Then
                            For intBarCount = 1 To intNumberOfTouchesHigh - 1
                                If IsNothing(objGlass.Questions("Horizontal Applied " & intBarCount)) = False Then
                                    If objGlass.Questions("Horizontal Applied " & intBarCount).CurrentAnswer.BackendName = "Yes" Then
                                        sngBarLength(intBarCount - 1) = JoineryI.CheckrailThickness
                                    End If
                                End If
                            Next
                        Else
                            Try
                                If JoineryI.CheckrailThickness > 0 AndAlso objGlass.Questions("Checkrail Orientation").CurrentStringValue = "Horizontal" Then
                                    sngBarLength(CInt(objGlass.Questions("Checkrail Bar Number").CurrentFloatValue - 1)) = JoineryI.CheckrailThickness
                                End If
                            Catch
                            End Try
                        End If
                    End If


                    ' FixedBarTotal is the summed thickness of all horizontal bars, including any
                    ' checkrail. Equal daylights subtract it before dividing the height.
                    Dim FixedBarTotal As Single = 0.0!
                    intBarCount = 0
                    For intBarCount = 0 To UBound(sngBarLength)
                        FixedBarTotal = FixedBarTotal + sngBarLength(intBarCount)
                    Next

                    ' Priority order: positions of bars brought through, then user-specified Y
                    ' values, then octagon corner rules, then equal daylights or equal
                    ' centerlines.
                    If UseExistingHorizontals = True Then
                        For intBarCount = 0 To intNumberOfTouchesHigh - 2
                            dblHorizontalBars(intBarCount) = PreviousHorizontalGrilleBars(intBarCount).DrawStartY
                        Next

                    ElseIf (InStr(objGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Or JoineryI.AlwaysUseCustomSpecify) And Not SpecifyY Is Nothing Then
                        dblHorizontalBars = SpecifyY
                    Else


                        'WindowOPening is the height of the Glass DO
                        'Or, if this glass specifies a custom extent, we can use that as Rough Openings
                        Dim OctagonGlasses As Boolean = False
                        ' For octagon windows, (D - D*tan(pi/8))/2 is the distance from the edge
                        ' to the corner of a regular octagon of size D. D is the glass DO height
                        ' when the window is wider than tall, and the DO width otherwise. With D =
                        ' 48 the side is about 19.88 and the offset about 14.06. The first bar
                        ' sits that far above DOStartY, plus the corner offset and half a bar, and
                        ' the second is mirrored down from the top.
                        If window.WindowType = WindowTypes.Octagon_Window Then
                            If intNumberOfTouchesHigh = 3 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.ThreeDivsionToCorners Or _
                            intNumberOfTouchesHigh > 2 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.DivisionFromCorners Then
                                'Calculate Octagon Side Length
                                Dim OctagonOffset As Double
                                If window.Width > window.Height Then
                                    OctagonOffset = CSng(objGlass.DOHeight * Tan(Math.PI / 8.0))
                                    OctagonOffset = (objGlass.DOHeight - OctagonOffset) / 2.0
                                Else
                                    OctagonOffset = CSng(objGlass.DOWidth * Tan(Math.PI / 8.0))
                                    OctagonOffset = (objGlass.DOWidth - OctagonOffset) / 2.0
                                End If
                                dblHorizontalBars(0) = objGlass.DOStartY + OctagonOffset + JoineryI.OctagonOffsetFromCorner + sngStandardGrilleApp / 2
                                dblHorizontalBars(1) = objGlass.DOStartY + objGlass.DOHeight - OctagonOffset - JoineryI.OctagonOffsetFromCorner - sngStandardGrilleApp / 2
                                OctagonGlasses = True

                                ' Bars beyond the two corner bars are spread evenly between them.
                                ' BarLength is the clear gap. With corner bars at 20 and 40, 5
                                ' touches and thickness 1, the gap is (20 - 1 - 2)/3 = 5.667, so
                                ' the middle bars sit at 26.667 and 33.333. Index 1 holds the top
                                ' corner bar, so the array is unsorted until later.
                                If intNumberOfTouchesHigh > 3 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.DivisionFromCorners Then
                                    'Calculate Other Divisions Evenly
                                    'Get Middle Section height
                                    BarLength = ((dblHorizontalBars(1) - dblHorizontalBars(0) - sngStandardGrilleApp - sngStandardGrilleApp * (intNumberOfTouchesHigh - 3)) / (intNumberOfTouchesHigh - 2))
                                    dblHorizontalBars(2) = dblHorizontalBars(0) + BarLength + sngStandardGrilleApp
                                    For intBarCount = 3 To UBound(dblHorizontalBars)
                                        dblHorizontalBars(intBarCount) = dblHorizontalBars(intBarCount - 1) + BarLength + sngStandardGrilleApp
                                    Next
                                End If
                            End If
                        End If

                        If OctagonGlasses = False Then
                            ' Equal daylights give every lite the same clear height. With sill 0,
                            ' height 30, 3 touches and 1-thick bars: BarLength = (30 - 2)/3 =
                            ' 9.333, so the bars sit at 9.833 and 20.167. That leaves clear lites
                            ' of 9.333 each.
                            If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                                'Equal Daylights
                                BarLength = (Daylight_Height - FixedBarTotal) / intNumberOfTouchesHigh
                                dblHorizontalBars(0) = Daylight_sill + BarLength + sngBarLength(0) / 2
                                For intBarCount = 1 To intNumberOfTouchesHigh - 2
                                    dblHorizontalBars(intBarCount) = dblHorizontalBars(intBarCount - 1) + BarLength + sngBarLength(intBarCount - 1) / 2 + sngBarLength(intBarCount) / 2
                                Next
                            ElseIf JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines Then

                                'Equal Centerlines
                                BarLength = Daylight_Height / intNumberOfTouchesHigh
                                ' Equal centerlines split the daylight height evenly between bar
                                ' centers, ignoring thickness. With sill 0, height 30 and 3
                                ' touches, the bars sit at 10 and 20.
                                dblHorizontalBars(0) = Daylight_sill + BarLength
                                For intBarCount = 1 To intNumberOfTouchesHigh - 2
                                    dblHorizontalBars(intBarCount) = dblHorizontalBars(intBarCount - 1) + BarLength
                                Next
                            End If
                        End If ' If octagon
                    End If ' If horizontal equal is selected


                    Dim csVertorizontalX As Single
                    ' Rectangle and cross patterns become straight horizontal bars here. Diamond
                    ' only turns the positions into edge points for the diagonals.
                    If JoineryI.PatternType = GP25.PatternTypes.Rectangle Or JoineryI.PatternType = GP25.PatternTypes.Cross Then

                        'Force equal horizontal bar spacing if RoundBarYLocationsfromGlass is true
                        If JoineryI.RoundBarYLocationsfromGlass = True And SpecifyY Is Nothing Then

                            ' Rounding runs only when the tolerance converts to integer zero with
                            ' CInt, that is, a fractional step of about half a unit or less. It
                            ' also requires that no Y values were specified.
                            Dim RoundBarTolerance As Single = JoineryI.RoundBarLocationsTolerance
                            If CInt(RoundBarTolerance) = 0 Then

                                'Create array of equal bar spacing
                                Dim dblHorizontalBarsEqualSpacing() As Double
                                ' The gaps array has one more entry than the bars. Entry 0 runs
                                ' from glass StartY to the first bar, the middle entries run
                                ' between bars, and the last runs from the last bar to the top of
                                ' the glass.
                                ReDim dblHorizontalBarsEqualSpacing(UBound(dblHorizontalBars) + 1)
                                For intBarCount = 0 To UBound(dblHorizontalBars)
                                    If intBarCount = 0 Then
                                        dblHorizontalBarsEqualSpacing(intBarCount) = dblHorizontalBars(intBarCount) - objGlass.StartY
                                    Else
                                        dblHorizontalBarsEqualSpacing(intBarCount) = dblHorizontalBars(intBarCount) - dblHorizontalBars(intBarCount - 1)
                                    End If

                                    If intBarCount = UBound(dblHorizontalBars) Then
                                        dblHorizontalBarsEqualSpacing(intBarCount + 1) = objGlass.StartY + objGlass.Height - dblHorizontalBars(intBarCount)
                                    End If
                                Next

                                'Round it
                                Dim dblDifference As Double = 0
                                ' Only the inner gaps are rounded to multiples of the tolerance.
                                ' The total removed is added back half to the first gap and half
                                ' to the last, so the bars still fit the glass height. With
                                ' tolerance 0.125 and gaps 10.05, 10.06 and 9.89, the middle gap
                                ' becomes 10.0, and the ends become 10.08 and 9.92.
                                For intBarCount = 1 To UBound(dblHorizontalBarsEqualSpacing) - 1

                                    'Add Difference to Dif Variable.
                                    dblDifference = dblDifference + dblHorizontalBarsEqualSpacing(intBarCount) - CLng(dblHorizontalBarsEqualSpacing(intBarCount) / RoundBarTolerance) * RoundBarTolerance

                                    'Round Value
                                    dblHorizontalBarsEqualSpacing(intBarCount) = CLng(dblHorizontalBarsEqualSpacing(intBarCount) / RoundBarTolerance) * RoundBarTolerance

                                Next

                                'Set the First and Last Bar to the Average of the Differences
                                dblHorizontalBarsEqualSpacing(0) = dblHorizontalBarsEqualSpacing(0) + (dblDifference / 2)
                                dblHorizontalBarsEqualSpacing(UBound(dblHorizontalBarsEqualSpacing)) = dblHorizontalBarsEqualSpacing(UBound(dblHorizontalBarsEqualSpacing)) + (dblDifference / 2)

                                'Redefine Positions
                                For intBarCount = 0 To UBound(dblHorizontalBars)
                                    ' Bar positions are rebuilt by accumulating the adjusted gaps
                                    ' from glass StartY.
                                    If intBarCount = 0 Then
                                        dblHorizontalBars(intBarCount) = objGlass.StartY + dblHorizontalBarsEqualSpacing(intBarCount)
                                    Else
                                        dblHorizontalBars(intBarCount) = dblHorizontalBars(intBarCount - 1) + dblHorizontalBarsEqualSpacing(intBarCount)
                                    End If
                                Next
                            End If
                        End If

                        'Set Vorizontal Start Point for Horizontal/Cross
                        Select Case window.WindowType
                            ' For these window types, the straight fallback bar is anchored at the
                            ' horizontal center of this glass. All other types use the window's
                            ' left edge.
                            Case WindowTypes.Semi_Circle_Radius, WindowTypes.Palladian_Window, WindowTypes.Trapezoid, WindowTypes.Four_Sided_Bay_Or_Bow, WindowTypes.Trapezoid_With_Sill, WindowTypes.Six_Sided_Bay_Or_Bow, WindowTypes.Five_Sided_Bay_Or_Bow, WindowTypes.Five_Sided_Angular_Bay_Or_Bow
                                'Center these Windows on the Glass since we have multiple Glasses.
                                csVertorizontalX = objGlass.StartX + objGlass.Width / 2
                            Case Else
                                'Keep the Line across the Window
                                csVertorizontalX = window.StartX
                        End Select

                        'Sort Horizontals in Order
                        Array.Sort(dblHorizontalBars)

                        ' MatchHeadSillOffset moves arc-matched bars outward in radius and
                        ' line-matched bars in Y.
                        Dim MatchHeadSillOffset As Single = JoineryI.MatchHeadSillOffset
                        Dim CompLengthSettings As GP25.CompSettings
                        ' The head and sill comparison segments come from the glass DO segments.
                        ' When a surround or cut-length TempGlass exists, they come from that
                        ' glass's segments instead.
                        Dim CGSegs As GP25.CompSegment() = GetCompSegments(objGlass.DOSegments, objGlass.GlassShape, objGlass.GlassFacing)
                        If Not IsNothing(TempGlass) Then
                            CGSegs = GetCompSegments(TempGlass.GlassSegments, objGlass.GlassShape, objGlass.GlassFacing)
                        End If
                        Dim CSSegments As GP25.CompSegment() = CalcCompLengths(CGSegs, CompLengthSettings)

                        ' One bar per horizontal position. sngBarLength(HorVert) supplies that
                        ' bar's thickness, so a checkrail bar is built thicker.
                        For HorVert As Integer = 0 To intNumberOfTouchesHigh - 2

                            Dim grbp As GrilleBar = Nothing
                            Dim csHorizontalY, csVerticalY As Single
                            Dim dblVertorizontalY As Double

                            ' A cross places its bar a fixed "Grille Bar Spacing" below the top of
                            ' the daylight, at the same Y on every pass. With sill 0, height 40,
                            ' spacing 10 and thickness 1, that gives 29.5. A rectangle uses the
                            ' computed position instead.
                            If JoineryI.PatternType = GP25.PatternTypes.Cross Then
                                dblVertorizontalY = Daylight_sill + Daylight_Height - objGlass.Questions("Grille Bar Spacing").CurrentFloatValue - sngStandardGrilleApp / 2

                            Else
                                dblVertorizontalY = dblHorizontalBars(HorVert)
                            End If


                            csVerticalY = objGlass.Height + window.StartY

                            Dim HorizontalBarTypeQ As Question = objGlass.Questions("Horizontal Bar Type")

                            Dim sHorizontalBarType As String
                            ' When the question or its answer is missing, the type stays Nothing.
                            ' No case matches, and the straight fallback bar is used.
                            If Not IsNothing(HorizontalBarTypeQ) AndAlso Not IsNothing(HorizontalBarTypeQ.CurrentAnswer) Then
                                sHorizontalBarType = HorizontalBarTypeQ.CurrentAnswer.BackendName
                            End If

                            Select Case sHorizontalBarType
                                ' "Match Head" follows head comparison segments and "Match Sill"
                                ' follows sill ones. Each matching segment rebuilds grbp, so the
                                ' last matching segment decides the bar's shape.
                                Case "Match Head", "Match Sill"

                                    For Each csSeg As GP25.CompSegment In CSSegments

                                        Dim radSeg As RadiusSegment = Nothing
                                        Dim lineSeg As LineSegment = Nothing

                                        Select Case csSeg.Orientation
                                            Case GP25.CSOrientation.Head
                                                Select Case sHorizontalBarType
                                                    Case "Match Head"
                                                        If Not IsNothing(csSeg.RadSeg) Then
                                                            radSeg = csSeg.RadSeg
                                                        ElseIf Not IsNothing(csSeg.LineSeg) Then
                                                            lineSeg = csSeg.LineSeg
                                                        End If
                                                End Select

                                            Case GP25.CSOrientation.Sill
                                                Select Case sHorizontalBarType
                                                    Case "Match Sill"
                                                        If Not IsNothing(csSeg.RadSeg) Then
                                                            radSeg = csSeg.RadSeg
                                                        ElseIf Not IsNothing(csSeg.LineSeg) Then
                                                            lineSeg = csSeg.LineSeg
                                                        End If
                                                End Select
                                        End Select
                                        If Not IsNothing(radSeg) Then
                                            Dim EndAngle As Single
                                            Dim StartAngle As Single
                                            Dim HalfAngle As Single
                                            StartAngle = GetAngle(radSeg.CenterX, radSeg.CenterY, csSeg.StartPoint.X, csSeg.StartPoint.Y)
                                            EndAngle = GetAngle(radSeg.CenterX, radSeg.CenterY, csSeg.EndPoint.X, csSeg.EndPoint.Y)
                                            ' Adding half the swept angle to the end angle gives
                                            ' the arc's middle direction. For a start of pi and an
                                            ' end of 0 this is pi/2, the top of a semicircle. The
                                            ' new arc's center is set one segment radius below the
                                            ' bar's Y, and its radius is the segment's OSRadius
                                            ' plus the offset.
                                            HalfAngle = Abs((EndAngle - StartAngle) / 2) + EndAngle
                                            grbp = GetRadiusGrilleBar(radSeg.CenterX, CSng(dblVertorizontalY - radSeg.Radius), csSeg.OSRadius + MatchHeadSillOffset, HalfAngle, sngBarLength(HorVert), objGlass, TempGlass, NoDOGlass, JoineryI)

                                        ElseIf Not IsNothing(lineSeg) Then
                                            ' For a straight head or sill, the bar takes the
                                            ' segment's angle. Its center X is the segment's
                                            ' smaller end X plus half the segment's length.
                                            csVerticalY = lineSeg.StartY
                                            If csVerticalY < lineSeg.EndY Then
                                                csVerticalY = lineSeg.EndY
                                            End If
                                            csHorizontalY = lineSeg.StartX
                                            If csHorizontalY > lineSeg.EndX Then
                                                csHorizontalY = lineSeg.EndX
                                            End If

                                            grbp = GetLineGrilleBar(csHorizontalY + (lineSeg.Length / 2), CSng(dblVertorizontalY) + MatchHeadSillOffset, lineSeg.CalculateAngle(), sngBarLength(HorVert), objGlass, TempGlass, NoDOGlass, JoineryI)

                                        End If
                                    Next

                                Case "Match Sill"
                                    For Each csSeg As GP25.CompSegment In CSSegments
                                        Select Case csSeg.Orientation
                                            Case GP25.CSOrientation.Sill
                                                If Not IsNothing(csSeg.RadSeg) Then
                                                    'Check the Orientation of the RadSeg
                                                    Dim angleDif As Single
                                                    Dim EndAngle As Single
                                                    Dim StartAngle As Single
                                                    angleDif = Abs((StartAngle - EndAngle) / 2)
                                                    StartAngle = GetAngle(csSeg.RadSeg.CenterX, csSeg.RadSeg.CenterY, csSeg.StartPoint.X, csSeg.StartPoint.Y)
                                                    EndAngle = GetAngle(csSeg.RadSeg.CenterX, csSeg.RadSeg.CenterY, csSeg.EndPoint.X, csSeg.EndPoint.Y)
                                                    grbp = GetRadiusGrilleBar(csSeg.RadSeg.CenterX, CSng(dblVertorizontalY - (csSeg.RadSeg.CenterY + csSeg.RadSeg.Radius) + csSeg.RadSeg.CenterY), csSeg.OSRadius, angleDif, sngBarLength(HorVert), objGlass, TempGlass, NoDOGlass, JoineryI)
                                                ElseIf Not IsNothing(csSeg.LineSeg) Then
                                                    'Line Segment
                                                End If

                                        End Select
                                    Next

                            End Select

                            ' A missing bar, or one left with no segments, is replaced by a plain
                            ' horizontal bar at angle 0 through the anchor X, so every position
                            ' still yields a bar.
                            Dim bNotDrawn As Boolean = False
                            If IsNothing(grbp) Then
                                bNotDrawn = True
                            Else
                                If grbp.GrilleBarSegments.Count <= 0 Then
                                    bNotDrawn = True
                                End If
                            End If

                            If bNotDrawn Then

                                'Get a Line for the Glass Profile
                                grbp = GetLineGrilleBar(csVertorizontalX, CSng(dblVertorizontalY), 0.0!, sngBarLength(HorVert), objGlass, TempGlass, NoDOGlass, JoineryI)

                            End If

                            If Not IsNothing(grbp) Then
                                DrawingGrilleBars.Add(grbp)
                            End If

                        Next


                    ElseIf JoineryI.PatternType = GP25.PatternTypes.Diamond Then

                        ' For the diamond, the left and right edge points run from the sill,
                        ' through each horizontal position in array order, to the top of the
                        ' daylight. With sill 0, height 30 and equal centerlines at 3 touches,
                        ' this gives 0, 10, 20, 30.
                        ReDim CsHeightArray(0)
                        CsHeightArray(0) = Daylight_sill

                        For HorVert As Integer = 0 To intNumberOfTouchesHigh - 2

                            ReDim Preserve CsHeightArray(HorVert + 1)
                            CsHeightArray(HorVert + 1) = dblHorizontalBars(HorVert)

                        Next

                        ReDim Preserve CsHeightArray(UBound(CsHeightArray) + 1)
                        CsHeightArray(UBound(CsHeightArray)) = Daylight_sill + Daylight_Height


                    End If

                Else  'If horizontals = 1

                    ' With a single touch high, a diamond has only the sill and top as edge
                    ' points.
                    If JoineryI.PatternType = GP25.PatternTypes.Diamond Then

                        ReDim CsHeightArray(1)
                        CsHeightArray(0) = Daylight_sill
                        CsHeightArray(1) = Daylight_sill + Daylight_Height

                    End If
                End If

                '*****************
                'Get Vertical Positions
                '*****************

                Dim CsLengthArray() As Double ' temp storing variable
                Dim dblVerticalBars() As Double
                Dim Daylight_Left As Single
                Dim Daylight_Width As Single
                Dim UseExistingVerticals As Boolean

                ' Daylight_Left and Daylight_Width are the horizontal daylight extent, filled the
                ' same way as the height values.
                Call GetDOWidth(objGlass, window, Daylight_Left, Daylight_Width, JoineryI)

                If intNumberOfTouchesWide > 1 Then


                    'Ability to state that we want to bring vertical bars through
                    UseExistingVerticals = False
                    ' Verticals are brought through only when the question is visible and answered
                    ' "Yes" or "Custom Aligned". The all-DOs-same alternative used for horizontals
                    ' does not apply here.
                    If (objGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes" _
                    Or objGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned") _
                    And objGlass.Questions("Bring Vertical Bars Through").Visible = True Then
                        UseExistingVerticals = True
                    End If

                    If UseExistingVerticals = True Then
                        If objGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                            ' "Custom Aligned" takes its positions from GetPreviousPoints, and
                            ' "Yes" from the previous glass's vertical bars. Either way, the touch
                            ' count becomes that list's count plus one.
                            PreviousVerticalGrilleBars = GetPreviousPoints(objGlass)
                            intNumberOfTouchesWide = PreviousVerticalGrilleBars.Count + 1
                        Else
                            PreviousVerticalGrilleBars = GetPreviousVerticalGrilleBars(objGlass)
                            intNumberOfTouchesWide = PreviousVerticalGrilleBars.Count + 1
                        End If
                    End If

                    ' Vertical thicknesses reuse sngBarLength, which is resized here. The
                    ' horizontal values are no longer needed by this point.
                    ReDim dblVerticalBars(intNumberOfTouchesWide - 2)
                    ReDim sngBarLength(UBound(dblVerticalBars))

                    For intBarCount = 0 To UBound(sngBarLength)
                        sngBarLength(intBarCount) = sngStandardGrilleApp
                    Next

                    If JoineryI.HasCheckrail = True Then

                        ' Vertical checkrails mirror the horizontal rules, using the "Vertical
                        ' Applied n" answers or a "Vertical" checkrail orientation.
                        If JoineryI.CheckrailSetup = GP25.CheckRailSetups.SelectperBar Then
                            For intBarCount = 1 To intNumberOfTouchesWide - 1
                                If IsNothing(objGlass.Questions("Vertical Applied " & intBarCount)) = False Then
                                    'only change checkrail sizes if the vertical applied button is yes
                                    If objGlass.Questions("Vertical Applied " & intBarCount).CurrentAnswer.BackendName = "Yes" Then
                                        sngBarLength(intBarCount - 1) = JoineryI.CheckrailThickness
                                    End If
                                End If
                            Next
                        Else
                            Try
                                If JoineryI.CheckrailThickness > 0 AndAlso objGlass.Questions("Checkrail Orientation").CurrentStringValue = "Vertical" Then
                                    sngBarLength(CInt(objGlass.Questions("Checkrail Bar Number").CurrentFloatValue - 1)) = JoineryI.CheckrailThickness
                                End If
                            Catch
                            End Try
                        End If
                    End If


                    ' FixedBarTotal is the total thickness across all vertical bars, for the
                    ' equal-daylights split of the width.
                    Dim FixedBarTotal As Single = 0.0!
                    For intBarCount = 0 To UBound(sngBarLength)
                        FixedBarTotal = FixedBarTotal + sngBarLength(intBarCount)
                    Next

                    ' Positions come from DrawStartX of the bars brought through, then from
                    ' specified X values, then octagon rules, then even spacing.
                    If UseExistingVerticals = True Then
                        For intBarCount = 0 To intNumberOfTouchesWide - 2
                            dblVerticalBars(intBarCount) = PreviousVerticalGrilleBars(intBarCount).DrawStartX
                        Next

                    ElseIf (InStr(objGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Or JoineryI.AlwaysUseCustomSpecify) And Not SpecifyX Is Nothing Then
                        dblVerticalBars = SpecifyX
                    Else

                        'WindowOPening is the height of the Glass DO
                        'Or, if this glass specifies a custom extent, we can use that as Rough Openings
                        Dim OctagonGlasses As Boolean = False
                        ' Same octagon corner rule as for the horizontals, measured from DOStartX.
                        ' The window-proportion test picks between DOHeight and DOWidth in the
                        ' same way.
                        If window.WindowType = WindowTypes.Octagon_Window Then
                            If intNumberOfTouchesWide = 3 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.ThreeDivsionToCorners Or _
                            intNumberOfTouchesWide > 2 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.DivisionFromCorners Then
                                'Calculate Octagon Side Length
                                Dim OctagonOffset As Double
                                If window.Width > window.Height Then
                                    OctagonOffset = CSng(objGlass.DOHeight * Math.Tan(Math.PI / 8.0))
                                    OctagonOffset = (objGlass.DOHeight - OctagonOffset) / 2.0
                                Else
                                    OctagonOffset = CSng(objGlass.DOWidth * Math.Tan(Math.PI / 8.0))
                                    OctagonOffset = (objGlass.DOWidth - OctagonOffset) / 2.0
                                End If
                                dblVerticalBars(0) = objGlass.DOStartX + OctagonOffset + JoineryI.OctagonOffsetFromCorner + sngStandardGrilleApp / 2
                                dblVerticalBars(1) = objGlass.DOStartX + objGlass.DOWidth - OctagonOffset - JoineryI.OctagonOffsetFromCorner - sngStandardGrilleApp / 2
                                OctagonGlasses = True

                                If intNumberOfTouchesWide > 3 And JoineryI.OctagonDivision = GP25.OctagonDivisionType.DivisionFromCorners Then
                                    'Calculate Other Divisions Evenly
                                    'Get Middle Section width
                                    BarLength = ((dblVerticalBars(1) - dblVerticalBars(0) - sngStandardGrilleApp - sngStandardGrilleApp * (intNumberOfTouchesWide - 3)) / (intNumberOfTouchesWide - 2))
                                    dblVerticalBars(2) = dblVerticalBars(0) + BarLength + sngStandardGrilleApp
                                    For intBarCount = 3 To UBound(dblVerticalBars)
                                        dblVerticalBars(intBarCount) = dblVerticalBars(intBarCount - 1) + BarLength + sngStandardGrilleApp
                                    Next
                                End If
                            End If
                        End If

                        If OctagonGlasses = False Then
                            ' Equal daylights across the width. With left 0, width 30, 3 touches
                            ' and 1-thick bars, the bars sit at 9.833 and 20.167. Equal
                            ' centerlines would place them at 10 and 20.
                            If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                                'Equal Daylights
                                BarLength = (Daylight_Width - FixedBarTotal) / intNumberOfTouchesWide
                                dblVerticalBars(0) = Daylight_Left + BarLength + sngBarLength(0) / 2
                                For intBarCount = 1 To intNumberOfTouchesWide - 2
                                    dblVerticalBars(intBarCount) = dblVerticalBars(intBarCount - 1) + BarLength + sngBarLength(intBarCount) / 2 + sngBarLength(intBarCount - 1) / 2
                                Next
                            ElseIf JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines Then
                                'Equal Centerlines
                                BarLength = Daylight_Width / intNumberOfTouchesWide
                                dblVerticalBars(0) = Daylight_Left + BarLength
                                For intBarCount = 1 To intNumberOfTouchesWide - 2
                                    dblVerticalBars(intBarCount) = dblVerticalBars(intBarCount - 1) + BarLength
                                Next
                            End If
                        End If  'If octagon

                    End If '  If verticals are equally spaced

                    Dim sngVertorizontalX As Single

                    If JoineryI.PatternType = GP25.PatternTypes.Rectangle Or JoineryI.PatternType = GP25.PatternTypes.Cross Then

                        ' X rounding mirrors the Y rounding. The gaps are measured from glass
                        ' StartX to the right edge of the glass.
                        If JoineryI.RoundBarXLocationsfromGlass = True And SpecifyX Is Nothing Then

                            'Force equal Vertical bar spacing if RoundBarXLocationsfromGlass is true
                            Dim RoundBarTolerance As Single = JoineryI.RoundBarLocationsTolerance
                            If CInt(RoundBarTolerance) = 0 Then

                                'Create array of equal bar spacing
                                Dim dblVerticalBarsEqualSpacing() As Double
                                ReDim dblVerticalBarsEqualSpacing(UBound(dblVerticalBars) + 1)

                                For intBarCount = 0 To UBound(dblVerticalBars)
                                    If intBarCount = 0 Then
                                        dblVerticalBarsEqualSpacing(intBarCount) = dblVerticalBars(intBarCount) - objGlass.StartX
                                    Else
                                        dblVerticalBarsEqualSpacing(intBarCount) = dblVerticalBars(intBarCount) - dblVerticalBars(intBarCount - 1)
                                    End If

                                    If intBarCount = UBound(dblVerticalBars) Then
                                        dblVerticalBarsEqualSpacing(intBarCount + 1) = objGlass.StartX + objGlass.Width - dblVerticalBars(intBarCount)
                                    End If
                                Next

                                'Round it
                                Dim dblDifference As Double = 0
                                For intBarCount = 1 To UBound(dblVerticalBarsEqualSpacing) - 1

                                    'Add Difference to Dif Variable.
                                    dblDifference = dblDifference + dblVerticalBarsEqualSpacing(intBarCount) - CLng(dblVerticalBarsEqualSpacing(intBarCount) / RoundBarTolerance) * RoundBarTolerance

                                    'Round Value
                                    dblVerticalBarsEqualSpacing(intBarCount) = CLng(dblVerticalBarsEqualSpacing(intBarCount) / RoundBarTolerance) * RoundBarTolerance

                                Next

                                'Set the First and Last Bar to the Average of the Differences
                                dblVerticalBarsEqualSpacing(0) = dblVerticalBarsEqualSpacing(0) + (dblDifference / 2)
                                dblVerticalBarsEqualSpacing(UBound(dblVerticalBarsEqualSpacing)) = dblVerticalBarsEqualSpacing(UBound(dblVerticalBarsEqualSpacing)) + (dblDifference / 2)

                                'Redefine Positions
                                For intBarCount = 0 To UBound(dblVerticalBars)
                                    If intBarCount = 0 Then
                                        dblVerticalBars(intBarCount) = objGlass.StartX + dblVerticalBarsEqualSpacing(intBarCount)
                                    Else
                                        dblVerticalBars(intBarCount) = dblVerticalBars(intBarCount - 1) + dblVerticalBarsEqualSpacing(intBarCount)
                                    End If
                                Next
                            End If
                        End If

                        'Set Vertorizontal Start Point for Horizontal/Cross
                        Select Case window.WindowType
                            ' sngVertorizontalX is used as the Y reference for vertical bars. For
                            ' these two types it is the vertical middle of the DO; all others use
                            ' the window's StartY.
                            Case WindowTypes.Trapezoid_With_Sill, WindowTypes.Five_Sided_Angular_Bay_Or_Bow
                                'Center these Windows on the Glass since we have multiple Glasses.
                                sngVertorizontalX = objGlass.DOStartY + objGlass.DOHeight / 2
                            Case WindowTypes.Six_Sided_Bay_Or_Bow, WindowTypes.Four_Sided_Box_Bay, WindowTypes.Four_Sided_Bow
                                'Keep the Line across the Entire Window
                                sngVertorizontalX = window.StartY
                            Case Else
                                'Keep the Line across the Window
                                sngVertorizontalX = window.StartY
                        End Select

                        ' Sorting is needed because octagon or specified positions can arrive out
                        ' of order, while thicknesses are still matched by index.
                        Array.Sort(dblVerticalBars)

                        For HorVert As Integer = 0 To intNumberOfTouchesWide - 2
                            Dim dblBarX As Double
                            dblBarX = dblVerticalBars(HorVert)
                            ' Each vertical bar is built at pi/2 radians and tagged as a vertical
                            ' bar type straight away. It is the last one added, which is why Count
                            ' - 1 finds it.
                            DrawingGrilleBars.Add(GetLineGrilleBar(CSng(dblBarX), sngVertorizontalX, 1.5707964!, sngBarLength(HorVert), objGlass, TempGlass, NoDOGlass, JoineryI))
                            DrawingGrilleBars(DrawingGrilleBars.Count - 1).GrilleBarType = GrilleBarTypes.Vertical_Bar
                        Next

                    Else
                        ' For the diamond, the sill and top edge points run from the left daylight
                        ' edge, through each vertical position, to the right edge.
                        ReDim CsLengthArray(0)
                        CsLengthArray(0) = Daylight_Left

                        For HorVert As Integer = 0 To intNumberOfTouchesWide - 2

                            ReDim Preserve CsLengthArray(HorVert + 1)
                            CsLengthArray(HorVert + 1) = dblVerticalBars(HorVert)

                        Next

                        ReDim Preserve CsLengthArray(UBound(CsLengthArray) + 1)
                        CsLengthArray(UBound(CsLengthArray)) = Daylight_Left + Daylight_Width

                    End If

                Else  'If verticals = 0
                    If JoineryI.PatternType = GP25.PatternTypes.Diamond Then

                        ' With a single touch wide, a diamond has only the left and right daylight
                        ' edges as points.
                        ReDim CsLengthArray(1)
                        CsLengthArray(0) = Daylight_Left
                        CsLengthArray(1) = Daylight_Left + Daylight_Width

                    End If
                End If


                '**********
                'Make Diamond
                '***********
                If JoineryI.PatternType = GP25.PatternTypes.Diamond And Not objGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then
                    ' Only diamond patterns whose division type is not "None" get diagonals. Each
                    ' pass joins one edge point to another and centers a bar of the standard
                    ' thickness at the midpoint, at the angle between the two points.
                    Dim intLoopCount As Integer
                    Dim intArrayCount As Integer = UBound(CsLengthArray)
                    Dim X1, Y1, X2, Y2 As Double
                    Dim MidX, MidY As Double
                    Dim BarAngle As Single

                    ' Diagonals per direction = UBound(CsLengthArray) + UBound(CsHeightArray) - 1.
                    ' With edge points 0, 10, 20, 30 both ways, that is 3 + 3 - 1 = 5.
                    intArrayCount = intArrayCount + (UBound(CsHeightArray) - 1)

                    ' First direction: the start point walks along the sill, then up the right
                    ' edge; the end point walks up the left edge, then along the top. With 0, 10,
                    ' 20, 30 both ways, pass 1 joins (10,0)-(0,10), pass 3 joins (30,0)-(0,30),
                    ' and pass 5 joins (30,20)-(20,30).
                    For intLoopCount = 1 To intArrayCount


                        If intLoopCount <= UBound(CsLengthArray) Then
                            X1 = CsLengthArray(intLoopCount)
                            Y1 = Daylight_sill
                        Else
                            X1 = Daylight_Left + Daylight_Width
                            Y1 = CsHeightArray(intLoopCount - UBound(CsLengthArray))
                        End If

                        If intLoopCount <= UBound(CsHeightArray) Then
                            X2 = Daylight_Left
                            Y2 = CsHeightArray(intLoopCount)
                        Else
                            X2 = CsLengthArray(intLoopCount - UBound(CsHeightArray))
                            Y2 = Daylight_sill + Daylight_Height
                        End If
                        If objGlass.GlassShape = WindowTypes.Semi_Circle_Radius Then
                            MidX = Abs(X1 + (X2 - X1) / 2)
                            MidY = Abs(Y1 + (Y2 - Y1) / 2)
                        Else
                            MidX = Abs(X1 + (X2 - X1) / 2)
                            MidY = Abs(Y1 + (Y2 - Y1) / 2)
                        End If
                        ' MidX and MidY are the same for both shapes. BarAngle from the two end
                        ' points sets the bar's direction.
                        BarAngle = GetAngle(X1, Y1, X2, Y2)
                        Select Case objGlass.GlassShape
                            Case WindowTypes.Semi_Circle_Radius
                                ' In a semicircle, a diagonal starting within 0.0625 of the right
                                ' DO edge is shifted left. The distance is half the thickness plus
                                ' 0.01, divided by the sine of the bar angle. This horizontal
                                ' shift moves the sloped bar that distance at right angles to
                                ' itself.
                                If Abs(X1 - (objGlass.DOStartX + objGlass.DOWidth)) < 0.0625 Then
                                    MidX = MidX - CSng((sngStandardGrilleApp / 2 + 0.01) / Math.Sin(Math.PI - BarAngle))
                                End If
                            Case Else
                        End Select

                        ' With corner bars skipped, a diagonal whose squared length exactly equals
                        ' the squared daylight diagonal is not drawn. Only the corner-to-corner
                        ' bar, such as (30,0)-(0,30), meets this, because its end points are the
                        ' daylight corners themselves.
                        If JoineryI.SkipDiamondCornerBars And Abs(X1 - X2) ^ 2 + Abs(Y1 - Y2) ^ 2 = Daylight_Width ^ 2 + Daylight_Height ^ 2 Then
                            Continue For
                        End If
                        DrawingGrilleBars.Add(GetLineGrilleBar(CSng(MidX), CSng(MidY), BarAngle, sngStandardGrilleApp, objGlass, TempGlass, NoDOGlass, JoineryI))
                    Next

                    ' Second direction, mirrored: the start point walks down the left edge, then
                    ' along the sill; the end point walks along the top, then down the right edge.
                    ' With 0, 10, 20, 30 both ways, pass 1 joins (0,20)-(10,30) and pass 4 joins
                    ' (10,0)-(30,20).
                    For intLoopCount = 1 To intArrayCount
                        If intLoopCount <= UBound(CsHeightArray) Then
                            X1 = Daylight_Left
                            Y1 = CsHeightArray(UBound(CsHeightArray) - intLoopCount)
                        Else
                            X1 = CsLengthArray(intLoopCount - UBound(CsHeightArray))
                            Y1 = Daylight_sill
                        End If

                        If intLoopCount <= UBound(CsLengthArray) Then
                            X2 = CsLengthArray(intLoopCount)
                            Y2 = Daylight_sill + Daylight_Height
                        Else
                            X2 = Daylight_Left + Daylight_Width
                            Y2 = CsHeightArray(UBound(CsHeightArray) - (intLoopCount - UBound(CsLengthArray)))
                        End If

                        If objGlass.GlassShape = WindowTypes.Semi_Circle_Radius Then
                            MidX = Abs(X1 + (X2 - X1) / 2)
                            MidY = Abs(Y1 + (Y2 - Y1) / 2)
                        Else
                            MidX = Abs(X1 + (X2 - X1) / 2)
                            MidY = Abs(Y1 + (Y2 - Y1) / 2)
                        End If
                        BarAngle = GetAngle(X1, Y1, X2, Y2)

                        Select Case objGlass.GlassShape
                            Case WindowTypes.Semi_Circle_Radius
                                ' The mirror of the semicircle adjustment: a diagonal starting at
                                ' the left DO edge is shifted right.
                                If Abs(X1 - objGlass.DOStartX) < 0.0625 Then
                                    MidX = MidX + CSng((sngStandardGrilleApp / 2 + 0.01) / Math.Sin(Math.PI - BarAngle))
                                End If
                            Case Else
                        End Select

                        If JoineryI.SkipDiamondCornerBars And Abs(X1 - X2) ^ 2 + Abs(Y1 - Y2) ^ 2 = Daylight_Width ^ 2 + Daylight_Height ^ 2 Then
                            Continue For
                        End If
                        DrawingGrilleBars.Add(GetLineGrilleBar(CSng(MidX), CSng(MidY), BarAngle, sngStandardGrilleApp, objGlass, TempGlass, NoDOGlass, JoineryI))
                    Next

                    ' A horizontal checkrail on a diamond is a flat bar at the edge point picked
                    ' by "Checkrail Bar Number". Index 0 is the sill, so bar 1 is the first
                    ' interior position. Its X is the midpoint of the last diagonal built. Other
                    ' orientations, or an index out of range, add nothing.
                    If JoineryI.HasCheckrail Then
                        Try
                            Select Case objGlass.Questions("Checkrail Orientation").CurrentStringValue
                                Case "Horizontal"

                                    Dim Y_World As Double

                                    Y_World = CsHeightArray(CInt(objGlass.Questions("Checkrail Bar Number").CurrentFloatValue))
                                    DrawingGrilleBars.Add(GetLineGrilleBar(CSng(MidX), CSng(Y_World), 0.0!, sngStandardGrilleApp, objGlass, TempGlass, NoDOGlass, JoineryI))

                            End Select
                        Catch
                        End Try
                    End If
                End If

                'TDL options
                If JoineryI.TDLSettings.HasTDLGlass Then
                    ' TDL glass is built from this glass's bars only, using the joinery's offsets
                    ' from the glass and from the centerline grille.
                    Dim LiteTempArray As ArrayList
                    LiteTempArray = objGlass.GenerateTDLGlass(DrawingGrilleBars, JoineryI.TDLSettings.TDLGlassOffsetfromGlass, JoineryI.TDLSettings.TDLGlassOffsetfromCLGrille)
                End If

                'Do Work for Lite Counter
                If JoineryI.LiteCounterSettings.CountTDLLites And InStr(DataAccess.WorkingPath, ":\test", CompareMethod.Text) > 0 Then

                    ' This second pass runs only with TDL lite counting on and a working path
                    ' containing ":\test" (compared case-insensitively). It uses fixed offsets of
                    ' 0.1.
                    Dim LiteTempArray As ArrayList
                    LiteTempArray = objGlass.GenerateTDLGlass(DrawingGrilleBars, 0.1!, 0.1!)

                End If

                ' This glass's bars join the window-wide list before the miter test, so any miter
                ' bars end up after them.
                GrilleBars.AddRange(DrawingGrilleBars)

                ' The specify answers are refreshed only after this glass's bars have been placed.
                SetSpecifyValues(objGlass)

                Dim blnWideStandard As Boolean
                Dim blnHighStandard As Boolean
                Dim blnStandard As Boolean
                Dim intStandardWide(1) As Integer
                Dim intStandardHigh(1) As Integer
                ' Miter bars are added at most once per glass, and only when some bar's midpoint
                ' lies inside the DO rectangle of objGlass. A glass whose bars all fall outside
                ' gets no miter bars.
                UnitSurround = UnitHasSurround(JoineryI)

                If UnitSurround Then
                    For Each g As GrilleBar In DrawingGrilleBars
                        Dim x As Single = g.DrawStartX + ((g.DrawEndX - g.DrawStartX) / 2)
                        Dim y As Single = g.DrawStartY + ((g.DrawEndY - g.DrawStartY) / 2)

                        'If x, y is inside of the original Glass Profile, then add Miter Bars.
                        If x >= objGlass.DOStartX And x <= objGlass.DOStartX + objGlass.DOWidth And y >= objGlass.DOStartY And y <= objGlass.DOStartY + objGlass.DOHeight Then

                            '---Add the Miter (Corner) Bars---
                            GrilleBars.AddRange(MiterBars)
                            Exit For
                        End If
                    Next

                End If

                ' GetStandardNum reports whether standard sizes exist for this glass index and
                ' fills the two-element arrays. The raw "Number Wide" and "Number High" answers
                ' are then matched against any entry, each independently. So the width can match
                ' one entry and the height the other.
                blnStandard = GetStandardNum(i, intStandardWide, intStandardHigh)
                blnWideStandard = False
                blnHighStandard = False
                For intBarCount = 0 To UBound(intStandardWide)
                    If intStandardWide(intBarCount) = objGlass.Questions("Number Wide").CurrentFloatValue Then
                        blnWideStandard = True
                        Exit For
                    End If
                Next

                For intBarCount = 0 To UBound(intStandardHigh)
                    If intStandardHigh(intBarCount) = objGlass.Questions("Number High").CurrentFloatValue Then
                        blnHighStandard = True
                        Exit For
                    End If
                Next

                'Add the standard change
                If blnWideStandard And blnHighStandard Then
                    objGlass.Questions("Standard").CurrentAnswer = objGlass.Questions("Standard").Answers("Yes")
                Else
                    objGlass.Questions("Standard").CurrentAnswer = objGlass.Questions("Standard").Answers("No")
                End If

                ' The matching window is twice the rounding step when bar rounding is active with
                ' a small step. Otherwise it is 5% of the bar thickness, for example 0.0375 for a
                ' 0.75 bar.
                Dim sngBarTolerance As Single
                If (JoineryI.RoundBarXLocationsfromGlass Or JoineryI.RoundBarYLocationsfromGlass) _
                    AndAlso (CInt(JoineryI.RoundBarLocationsTolerance) = 0) Then
                    sngBarTolerance = JoineryI.RoundBarLocationsTolerance * 2
                Else
                    sngBarTolerance = (sngStandardGrilleApp * 0.05)
                End If
                ' FindMiddle drives the "Equal Spacing" answer. It starts True, so a glass that
                ' brings nothing through is reported as equally spaced.
                Dim FindMiddle As Boolean = True
                If UseExistingHorizontals = True Then


                    Dim CSXPosition As Double

                    'Calculate offsets off of Daylights so that the bars are at centeroffset
                    If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                        ' The ideal evenly spaced positions assume every bar has the standard
                        ' thickness. With sill 0, height 30, 3 touches and thickness 1, equal
                        ' daylights give 9.833 and 20.167.
                        BarLength = (Daylight_Height - (sngStandardGrilleApp * (intNumberOfTouchesHigh - 1))) / intNumberOfTouchesHigh
                    Else
                        BarLength = Daylight_Height / intNumberOfTouchesHigh
                    End If

                    For intBarCount = 0 To intNumberOfTouchesHigh - 2
                        If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                            If intBarCount = 0 Then
                                CSXPosition = Daylight_sill + BarLength + sngStandardGrilleApp / 2
                            Else
                                CSXPosition = CSXPosition + BarLength + sngStandardGrilleApp
                            End If
                        Else
                            If intBarCount = 0 Then
                                CSXPosition = Daylight_sill + BarLength
                            Else
                                CSXPosition = CSXPosition + BarLength
                            End If
                        End If

                        'Check to see if the Stacking bar is outside the HE of the Standard 'Grille
                        FindMiddle = False

                        ' An ideal position counts as matched when some brought-through bar's
                        ' DrawStartY lies strictly within the tolerance of it. The first unmatched
                        ' position ends the check as False.
                        For Each cb As GrilleBar In PreviousHorizontalGrilleBars
                            If CSXPosition + sngBarTolerance > cb.DrawStartY And CSXPosition - sngBarTolerance < cb.DrawStartY Then
                                FindMiddle = True
                                Exit For
                            End If
                        Next

                        If FindMiddle = False Then Exit For
                    Next
                End If

                ' Verticals are checked only when the horizontals passed, or when no horizontals
                ' were brought through. Any unmatched vertical position also makes the answer
                ' False.
                If UseExistingVerticals = True And FindMiddle = True Then

                    Dim CSXPosition As Double
                    If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                        BarLength = (Daylight_Width - (sngStandardGrilleApp * (intNumberOfTouchesWide - 1))) / intNumberOfTouchesWide
                    Else
                        BarLength = Daylight_Width / intNumberOfTouchesWide
                    End If
                    For intBarCount = 0 To intNumberOfTouchesWide - 2
                        If JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                            If intBarCount = 0 Then
                                CSXPosition = Daylight_Left + BarLength + sngStandardGrilleApp / 2
                            Else
                                CSXPosition = CSXPosition + BarLength + sngStandardGrilleApp
                            End If
                        Else
                            If intBarCount = 0 Then
                                CSXPosition = Daylight_Left + BarLength
                            Else
                                CSXPosition = CSXPosition + BarLength
                            End If
                        End If

                        'Check to see if the Stacking bar is outside the HE of the Standard 'Grille
                        FindMiddle = False

                        For Each cb As GrilleBar In PreviousVerticalGrilleBars
                            If CSXPosition + sngBarTolerance > cb.DrawStartX And CSXPosition - sngBarTolerance < cb.DrawStartX Then
                                FindMiddle = True
                                Exit For
                            End If
                        Next

                        If FindMiddle = False Then Exit For
                    Next
                End If

                ' The answer is looked up by the text "True" or "False" produced by CStr on the
                ' flag.
                objGlass.Questions("Equal Spacing").CurrentAnswer = objGlass.Questions("Equal Spacing").Answers(CStr(FindMiddle))
                '-- Assign the number of lites in the window --
                CalcNumLites(objGlass)

                Dim StandardGrillWide As Single = 0.0!
                ' Each pass overwrites the same three answers, so the last standard entry is the
                ' one kept. With the daylight-opening reference, the standards are touches and
                ' lites = wide * high. Otherwise they are bar counts, so 2 by 3 bars give
                ' (2+1)*(3+1) = 12 lites.
                If blnStandard = True Then
                    If JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                        'SET STANDARD GRILLE WIDE, HIGH and Lites using Number of Touches
                        For intBarCount = 0 To UBound(intStandardWide)
                            objGlass.Questions("Standard Number Wide").CurrentFloatValue = intStandardWide(intBarCount)
                            objGlass.Questions("Standard Number High").CurrentFloatValue = intStandardHigh(intBarCount)
                            objGlass.Questions("Standard Number of Lites").CurrentFloatValue = intStandardWide(intBarCount) * intStandardHigh(intBarCount)
                        Next
                    Else

                        'SET STANDARD GRILLE WIDE, HIGH and Lites using Number of Bars
                        For intBarCount = 0 To UBound(intStandardWide)
                            objGlass.Questions("Standard Number Wide").CurrentFloatValue = intStandardWide(intBarCount)
                            objGlass.Questions("Standard Number High").CurrentFloatValue = intStandardHigh(intBarCount)
                            objGlass.Questions("Standard Number of Lites").CurrentFloatValue = (intStandardWide(intBarCount) + 1) * (intStandardHigh(intBarCount) + 1)
                        Next
                    End If

                Else
                    ' A glass without standard sizes has all three standard answers set to zero.
                    objGlass.Questions("Standard Number Wide").CurrentFloatValue = 0
                    objGlass.Questions("Standard Number High").CurrentFloatValue = 0
                    objGlass.Questions("Standard Number of Lites").CurrentFloatValue = 0
                End If


                ' Advances the glass index so the next glass looks up its own standard sizes.
                i = i + 1

                ' The answers are validated after every answer for this glass has been written.
                ValidateCurrentAnswers(objGlass)

            Next


        End If  ' End of Using Apps

        'Change the Filltype of the Grille Bars
        If JoineryI.Filltype <> GrilleBarFillType.None Then
            ' The joinery's fill type overrides every bar in GrilleBars, miter bars included,
            ' unless it is None. JoineryI here is whatever the last glass left, or the
            ' window-level joinery when no glass was laid out.
            For Each gb As GrilleBar In GrilleBars
                gb.FillType = JoineryI.Filltype
            Next gb
        End If

        'Test the Clipping extents for the Glasses
        For Each objGlass As Glass In glass

            ' Visibility is refreshed for every glass, including when no grille app was applied.
            Call SetVisibility(objGlass)

        Next

        ' Undoes the reordering done before layout, using the flag captured at that time.
        If blnGlassReordered = True Then
            Call ReorderGlass(True)
        End If

    End Sub
#End Region
End Class
