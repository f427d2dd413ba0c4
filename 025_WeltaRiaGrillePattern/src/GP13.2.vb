' Draws a gothic grille into one pane. ApplyGothicPattern reads the pane's question answers and
' joinery settings, builds any surround bars and cut-length outlines, and places lower-rectangle
' horizontals and vertical stems. It then sizes an arch radius and draws an arch at each stem
' position. Positions are mostly held relative to window.StartX and window.StartY and made
' absolute when a bar is requested. Bars gather in a local list and reach the class's GrilleBars
' only at the end, followed by surround bars. Problems are recorded with AddPatternLimitation, and
' JoineryI and window are changed along the way, so a repeat call sees the changed values.
Imports WeltaRia.CommonLibrary
Imports System.Math

Partial Public Class GP13
    Inherits clsGrillePattern

#Region "****************** GOTHIC **********************"
    ''' <summary>
    ''' Expects window, JoineryI and Grilleapp to be set before the call, and replaces JoineryI
    ''' partway through with the joinery chosen for this glass. The questions "Number of Radius
    ''' Bars", "Number Wide", "Number High", "Bring Horizontal Bars Through", "Bring Vertical Bars
    ''' Through", "Lower Rectangle Pattern" and "Grille Division Type" can each be read without a
    ''' Nothing check, so each must exist on the glass or a NullReferenceException follows. The
    ''' method's output is what it appends to GrilleBars and the limitations it records on oGlass.
    ''' </summary>
    Private Sub ApplyGothicPattern(ByVal oGlass As Glass)
        Dim barEndY As Double, barStartY As Double
        Dim xLoc() As Double, yLoc() As Double
        Dim iarcBarlength As Double
        Dim DOHeight As Single, DOStartx As Single, DOStartY As Single, DOWidth As Single
        Dim IntersectedPt As Double
        Dim GlassFacing As FacingTypes
        Dim GlassShape As WindowTypes
        Dim MullHorzoffset As Single, gothicBaseY As Single
        Dim radiusValue As Double
        Dim OARadSeg As RadiusSegment
        Dim GothicBars As GrilleBarList
        Dim springBar As GrilleBar
        Dim internalGlass As Glass, interiorGlass As Glass
        Dim lowerCollection As Boolean
        Dim radius As Single
        Dim specX() As Double, specY() As Double
        Dim lowerBar As GrilleBar
        Dim CLGlassOffset As Double
        Dim vertStartX As Single, vertWidth As Single
        Dim exteriorSurround As GrilleBarList, internalSurround As GrilleBarList
        Dim maxSpecY As Double
        Dim gothicFlag As Integer
        Dim CrossMullPt As System.Drawing.PointF
        Dim OALowerRadSeg As RadiusSegment
        Dim radBarLeadJoin As Single
        Dim GothCornerRadSeg As RadiusSegment
        Dim BoolGothicOverlaps As Boolean, topsaddle As Boolean
        Dim LowerRadSeg As LineSegment

        'set to nothing
        If Not oGlass.Questions.Item("Pattern Limitations") Is Nothing Then
            ' The stored limitation text is cleared before any work starts, so nothing reported by
            ' an earlier run on this glass is left behind once this run begins recording its own
            ' limitations.
            oGlass.Questions.Item("Pattern Limitations").CurrentStringValue = Nothing
        End If

        Dim degCT As Double, degCT2 As Double, degQT As Double, degQT2 As Double
        Dim barEndX As Double, barLength As Double, barStartX As Double
        Dim BarWid As Single
        Dim gridToThru As Boolean, flipDivision As Boolean
        Dim CutBarArr() As Double
        Dim doubleBarThick As Single
        Dim glassEndX As Single, glassEndY As Single, glassOffsetX As Single, glassOffsetY As Single
        Dim glassSpan As Double
        Dim fullHeightBar As Boolean, hasSurround As Boolean
        Dim lightHeightOffset As Single
        Dim horzBars As GrilleBarList
        Dim i As Integer
        Dim AngModulus As Double, secondaryradius As Double, AngGamma As Double
        Dim seg As ISegment
        Dim radiusBar As GrilleBar
        Dim numBars As Integer, numHorzGrillBars As Integer, numRadBars As Integer, numDOGrillBars As Integer
        Dim bar As GrilleBar
        ' AdjGrilleBars gathers every bar this method builds: spring bar, horizontals, stems and
        ' arches. TDL glass is generated from it, and it is appended to the shared GrilleBars only
        ' at the very end. horzBars holds only the lower-rectangle horizontals, so the one with
        ' the greatest Y can be picked out later when horizontals come through from another pane.
        Dim AdjGrilleBars As New GrilleBarList
        horzBars = New GrilleBarList
        ' GlassShape drives every shape switch from here on. It may be remapped further down,
        ' while oGlass.GlassShape keeps the pane's own shape and is read directly in a few places.
        GetGlassShape(oGlass, GlassShape, GlassFacing)
        lightHeightOffset = JoineryI.LightSpeedHeightOffset
        Dim questAns As Question
        Dim surroundSegs As SegmentList
        Dim barStartArr() As Double, barEndArr() As Double, GlassDivisionBars() As Double, Segs() As Double
        Dim GrilleBarsPrev As GrilleBarList
        Dim DrawnRadius As Double
        Dim lowerBars As GrilleBarList
        Dim drawVertBar As Boolean
        Dim SurrPts As GrilleBarList
        Dim ellipseCenY As Double, degCT3 As Double, spacing As Double
        Dim DOEndX As Single, convertDOHeight As Single, height As Single, StartY As Single
        Dim numGothicDiv As Integer
        Dim lightWidthOffset As Single = JoineryI.LightSpeedWidthOffset

        ' Pane extents relative to the window origin. With oGlass.DOStartX 12, window.StartX 10
        ' and DOWidth 30, glassOffsetX is 2 and glassEndX is 32; the same holds on Y. These four
        ' values frame most later window-relative positions.
        glassOffsetX = oGlass.DOStartX - window.StartX
        glassOffsetY = oGlass.DOStartY - window.StartY
        glassEndX = glassOffsetX + oGlass.DOWidth
        glassEndY = glassOffsetY + oGlass.DOHeight
        ' GetDOWidth and GetDOHeight supply the daylight-opening start and size for the current
        ' joinery, and both starts are then shifted to window-relative. StartY keeps the absolute
        ' start and height keeps a copy of DOHeight; both are refreshed by the later GetDOHeight
        ' call that follows the shape switch.
        GetDOWidth(oGlass, window, DOStartx, DOWidth, JoineryI)
        GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)
        DOStartx -= window.StartX
        DOStartY -= window.StartY
        StartY = DOStartY + window.StartY
        height = DOHeight

        ' radius stays 0 when the window has no "Frame Radius Point Offset" dimension. It feeds
        ' the Pentagon spring-line value further down.
        If Not window.Dimensions.Item("Frame Radius Point Offset") Is Nothing Then
            radius = window.Dimensions.Item("Frame Radius Point Offset").Value
        End If

        numRadBars = CInt(oGlass.Questions.Item("Number of Radius Bars").CurrentFloatValue)
        numDOGrillBars = CInt(oGlass.Questions.Item("Number Wide").CurrentFloatValue)
        ' Under the Number_Of_Bars reference the question counts bars, but the spacing code treats
        ' numDOGrillBars as a count of equal divisions and places one fewer bar than that. An
        ' answer of 2 bars therefore becomes 3 divisions, giving stems at one third and two thirds
        ' of the width.
        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
            numDOGrillBars += 1
        End If

        numHorzGrillBars = CInt(oGlass.Questions.Item("Number High").CurrentFloatValue)
        ' Answering "No" to the lower rectangle drops every horizontal bar, so the whole
        ' lower-rectangle block further down is skipped.
        If Not IsNothing(oGlass.Questions.Item("Lower Rectangle Pattern")) Then
            If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                numHorzGrillBars = 0
            End If
        End If

        BarWid = Grilleapp.BarThickness

        ' With Equal_CenterLines the bar centres are spaced evenly and bar width is ignored, so
        ' doubleBarThick is 0. With any other division type the widths of the bars are taken out
        ' of the span first, so the clear openings between bars come out equal.
        If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
            doubleBarThick = 0
        Else
            doubleBarThick = BarWid
        End If

        ' Both the answer and its visibility must hold, so a hidden "Yes" counts as not bringing
        ' horizontal bars through. VB's And evaluates both sides, so the question must exist on
        ' the glass even when the first test fails.
        If oGlass.Questions.Item("Bring Horizontal Bars Through").CurrentStringValue = "Yes" And oGlass.Questions.Item("Bring Horizontal Bars Through").Visible = True Then
            gridToThru = True
        Else : gridToThru = False
        End If

        ' flipDivision decides where stem positions come from. When True they are copied from bars
        ' already placed, through GetPreviousPoints, GetPreviousHorizontalGrilleBars or
        ' GetPreviousVerticalGrilleBars, instead of being spaced across this pane. Chamfered and
        ' triangular windows flip when horizontals come through; any shape flips when verticals
        ' come through as "Yes" or "Custom Aligned" and that question is visible.
        If ((window.WindowType = WindowTypes.ChamferCorners) Or (window.WindowType = WindowTypes.Triangle)) And gridToThru = True Then
            flipDivision = True
        ElseIf (oGlass.Questions.Item("Bring Vertical Bars Through").CurrentStringValue = "Yes" Or oGlass.Questions.Item("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned") And oGlass.Questions.Item("Bring Vertical Bars Through").Visible = True Then
            flipDivision = True
        Else
            flipDivision = False
        End If

        ' From here on JoineryI is the joinery chosen for this glass. The light-speed offsets, the
        ' WideHighReference test, the division type and the DO extents computed before this point
        ' all used the JoineryI current on entry.
        JoineryI = GetJoineryTypeForPattern(oGlass)

        SurrPts = New GrilleBarList
        surroundSegs = New SegmentList
        ' hasSurround chooses between two paths. The surround path draws the surround bars and
        ' builds interiorGlass from the surround outline; the other path builds interiorGlass from
        ' the interior grille's cut-length glass.
        hasSurround = UnitHasSurround(JoineryI)

        Dim gothicSpacing As Double, qtCenX As Double, qtCenY As Double
        Dim surroundBar As GrilleBar, airBar As GrilleBar
        Dim surrIndex As Integer, intIndex As Integer
        Dim ySpaceRemainder As Single
        Dim ySpaces() As Single
        Dim yTolerance As Single
        Dim topHorzBar As GrilleBar
        Dim xTolerance As Single
        Dim xSpaceRemainder As Double
        Dim xSpaces() As Double
        Dim gothDiff As Single
        Dim tRadSeg As RadiusSegment
        Dim antecedentCornerPoint As System.Drawing.PointF
        Dim CornerGlassOffsetX As Single, MullVertOffset As Single
        Dim LowerGothicSolid As Boolean
        Dim GothStep As Single, GothEndStep As Single
        Dim gotWhileArray As Boolean
        Dim curSeg As ISegment
        Dim GothStartStep As Single, stepFactor As Single, GothStepInc As Single, GothStepDist As Single
        Dim barcentervert As Single, CornerOffSet As Single, YCutLengthBar As Single
        Dim validCorner As Boolean
        Dim lineSeg As LineSegment
        Dim LowestArcIntersect As Integer
        Dim GothicPattern As Glass.Gothic
        Dim TheHighestValue As Single
        Dim addHorizBarGlass As ArrayList

        If hasSurround Then
            surroundSegs = New SegmentList
            ' For the exterior layer, the coping offsets are moved into the surround offsets and
            ' then zeroed, so later bar placement is not inset a second time. When the coping
            ' start point is Glass the surround widths are added as well, so each offset reaches
            ' the inner edge of the surround. Daylight_Opening leaves the copied offsets as they
            ' are.
            If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround Then
                JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetHead
                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSide
                JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.ExteriorGrilles.CopingOffsetSill
                JoineryI.ExteriorGrilles.CopingOffsetSill = 0
                JoineryI.ExteriorGrilles.CopingOffsetSide = 0
                JoineryI.ExteriorGrilles.CopingOffsetHead = 0
                Select Case JoineryI.ExteriorGrilles.CopingStartPoint
                    Case DivisionStartPointEnum.Daylight_Opening
                    Case DivisionStartPointEnum.Glass
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO += JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO += JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth
                        JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO += JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth
                End Select
                ' surroundSegs is handed to every DrawSurround call in this block, and its count
                ' decides afterwards whether interiorGlass is built from the surround outline.
                exteriorSurround = DrawSurround(oGlass, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.ExteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.ExteriorGrilles.SurroundSettings.SurroundHeadWidth, surroundSegs, JoineryI.ExteriorGrilles.CopingStartPoint)
            End If
            ' The internal layer follows the same rule as the exterior one: coping offsets replace
            ' the surround offsets, the coping offsets are zeroed, and surround widths are added
            ' for a Glass start point.
            If JoineryI.InternalGrilles.SurroundSettings.HasSurround Then
                JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetHead
                JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSide
                JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO = JoineryI.InternalGrilles.CopingOffsetSill
                JoineryI.InternalGrilles.CopingOffsetSill = 0
                JoineryI.InternalGrilles.CopingOffsetSide = 0
                JoineryI.InternalGrilles.CopingOffsetHead = 0
                Select Case JoineryI.InternalGrilles.CopingStartPoint
                    Case DivisionStartPointEnum.Daylight_Opening
                    Case DivisionStartPointEnum.Glass
                        JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO += JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth
                        JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO += JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth
                        JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO += JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth
                End Select
                internalSurround = DrawSurround(oGlass, JoineryI.InternalGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InternalGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InternalGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InternalGrilles.SurroundSettings.SurroundHeadWidth, surroundSegs, JoineryI.InternalGrilles.CopingStartPoint)
            End If
            ' The interior layer is handled even when it has no surround of its own. Unlike the
            ' other two layers, its coping offsets are added to the surround offsets it already
            ' holds rather than replacing them.
            JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO += JoineryI.InteriorGrilles.CopingOffsetHead
            JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO += JoineryI.InteriorGrilles.CopingOffsetSide
            JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO += JoineryI.InteriorGrilles.CopingOffsetSill
            JoineryI.InteriorGrilles.CopingOffsetSill = 0
            JoineryI.InteriorGrilles.CopingOffsetSide = 0
            JoineryI.InteriorGrilles.CopingOffsetHead = 0
            Select Case JoineryI.InteriorGrilles.CopingStartPoint
                Case DivisionStartPointEnum.Daylight_Opening
                Case DivisionStartPointEnum.Glass
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO += JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO += JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth
                    JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO += JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth
            End Select
            ' The interior surround is drawn first from the daylight opening. When interior bars
            ' are drawn to cut length, it is drawn again from the configured coping start point,
            ' and that second result replaces SurrPts.
            SurrPts = DrawSurround(oGlass, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, surroundSegs, DivisionStartPointEnum.Daylight_Opening)
            If JoineryI.InteriorGrilles.DrawGrilleBars And JoineryI.InteriorGrilles.DrawToCutLength Then
                SurrPts = DrawSurround(oGlass, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadOffsetfromDLO, JoineryI.InteriorGrilles.SurroundSettings.SurroundSillWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundSideWidth, JoineryI.InteriorGrilles.SurroundSettings.SurroundHeadWidth, surroundSegs, JoineryI.InteriorGrilles.CopingStartPoint)
            End If
            ' Without an interior surround the bars are kept but emptied. The list then still
            ' lines up index for index with the exterior and internal lists for the merge that
            ' follows, and the surround bars added at the end carry only air-space and internal
            ' segments.
            If Not JoineryI.InteriorGrilles.SurroundSettings.HasSurround Then
                For Each bar In SurrPts
                    bar.GrilleBarSegments.Clear()
                Next
            End If
            If Not IsNothing(SurrPts) Then
                ' Exterior surround segments are copied onto the matching interior surround bar as
                ' air-space segments, pairing by index. If the two lists differ in length no
                ' pairing is done: four exterior against four interior bars pair 0-0 through 3-3,
                ' while three against four add nothing.
                If Not IsNothing(exteriorSurround) AndAlso exteriorSurround.Count = SurrPts.Count Then
                    For surrIndex = 0 To exteriorSurround.Count - 1
                        surroundBar = SurrPts(surrIndex)
                        airBar = exteriorSurround(surrIndex)
                        If Not IsNothing(surroundBar) AndAlso Not IsNothing(airBar) Then
                            surroundBar.GrilleBarSegmentsAirSpace.AddRange(airBar.GrilleBarSegments)
                        End If
                    Next
                End If
                ' The same index pairing is applied to the internal layer, whose segments go to
                ' GrilleBarSegmentsInternal instead.
                If Not IsNothing(internalSurround) AndAlso internalSurround.Count = SurrPts.Count Then
                    For intIndex = 0 To internalSurround.Count - 1
                        surroundBar = SurrPts(intIndex)
                        airBar = internalSurround(intIndex)
                        If Not IsNothing(surroundBar) AndAlso Not IsNothing(airBar) Then
                            surroundBar.GrilleBarSegmentsInternal.AddRange(airBar.GrilleBarSegments)
                        End If
                    Next
                End If
            End If
            ' interiorGlass is a new Glass. Its daylight bounds come from the surround outline
            ' through GetOAValues, its DOSegments are the surround segments, and its other shape
            ' and size properties come from oGlass. It is passed to every bar-building call as the
            ' interior outline, and stays Nothing when no surround segments were produced.
            If surroundSegs.Count > 0 Then
                interiorGlass = New Glass
                GetOAValues(surroundSegs, interiorGlass.DOStartX, interiorGlass.DOStartY, interiorGlass.DOWidth, interiorGlass.DOHeight)
                interiorGlass.GlassFacing = oGlass.GlassFacing
                interiorGlass.GlassSegments = oGlass.GlassSegments
                interiorGlass.GlassShape = oGlass.GlassShape
                interiorGlass.Height = oGlass.Height
                interiorGlass.StartX = oGlass.StartX
                interiorGlass.StartY = oGlass.StartY
                interiorGlass.Width = oGlass.Width
                interiorGlass.DOSegments = surroundSegs
            End If
        ElseIf JoineryI.InteriorGrilles.DrawToCutLength Then
            ' Without a surround, the interior outline comes from GetCutLengthGlass, which leaves
            ' its result in JoineryI.InteriorGrilles.Glass.
            GetCutLengthGlass(oGlass, JoineryI.InteriorGrilles)
            interiorGlass = JoineryI.InteriorGrilles.Glass
        End If

        lowerBars = New GrilleBarList
        ' internalGlass is built only for an internal layer with a positive bar thickness drawn to
        ' cut length. Otherwise it stays Nothing, which also turns off the corner-arch
        ' repositioning further down. The exterior layer's cut-length glass is computed every
        ' time.
        If JoineryI.InternalGrilles.BarThickness > 0 And JoineryI.InternalGrilles.DrawToCutLength Then
            GetCutLengthGlass(oGlass, JoineryI.InternalGrilles)
            internalGlass = JoineryI.InternalGrilles.Glass
        End If
        GetCutLengthGlass(oGlass, JoineryI.ExteriorGrilles)

        ' A visible "No" for the lower rectangle turns LightSpeed into Arch and Pentagon into
        ' ChamferCorners for the rest of the method, so those panes take the arch or chamfer
        ' branch of every later shape switch. oGlass.GlassShape itself is left unchanged.
        If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "No" And oGlass.Questions.Item("Lower Rectangle Pattern").Visible Then
            Select Case GlassShape
                Case WindowTypes.LightSpeed
                    GlassShape = WindowTypes.Arch
                Case WindowTypes.Pentagon
                    GlassShape = WindowTypes.ChamferCorners
            End Select
        End If

        Select Case GlassShape
            ' For these shapes a "No" answer zeroes the horizontal count whatever the question's
            ' visibility, so the lower-rectangle block is skipped.
            Case WindowTypes.LightSpeed, WindowTypes.Pentagon, WindowTypes.Eyebrow, WindowTypes.RoundBottom, WindowTypes.TripleElliptical, WindowTypes.GothicCottage, WindowTypes.GothicQTSquare, WindowTypes.GothicCurve
                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                    numHorzGrillBars = 0
                End If
        End Select

        ' Specified coordinates are shifted to window-relative so they can stand in directly for
        ' the computed yLoc and xLoc positions.
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            GetSpecifyCoordinates(oGlass, specX, specY)
            If Not specX Is Nothing Then
                For i = 0 To UBound(specX)
                    specX(i) -= window.StartX
                Next
            End If
            If Not specY Is Nothing Then
                For i = 0 To UBound(specY)
                    specY(i) -= window.StartY
                Next
            End If
        End If

        If JoineryI.EyebrowMultiplier > 0.0 Then
            DrawnRadius = JoineryI.EyebrowMultiplier
        Else
            DrawnRadius = 1.0
        End If

        Select Case GlassShape
            ' For these shapes the shared window is switched to interior facing, and it stays that
            ' way after the method returns. ChamferCorners, Pentagon and RoundBottom are not in
            ' the list, so their facing tests in the next switch see whatever facing the window
            ' already had.
            Case WindowTypes.Arch, WindowTypes.LightSpeed, WindowTypes.Eyebrow, WindowTypes.RoundTop, WindowTypes.Trapezoid, WindowTypes.Elliptical, WindowTypes.TripleElliptical, WindowTypes.GothicEllipse, WindowTypes.GothicQTCirc, WindowTypes.GothicQTSquare, WindowTypes.Gothic, WindowTypes.VerticalOct, WindowTypes.GothicCurve, WindowTypes.Curve
                window.Facing = FacingTypes.Interior
        End Select

        ' Of the values set in this switch, CLGlassOffset is the one the rest of the method reads.
        ' It is the window-relative Y of the line between the shaped top and the lower rectangle,
        ' used for the spring bar and as the end of the stems. Shapes that do not set it leave it
        ' at 0.
        Select Case GlassShape
            Case WindowTypes.Rectangle
            Case WindowTypes.Arch
                AngGamma = window.Width / 2 - (window.Height - glassEndY)
            Case WindowTypes.ChamferCorners
                If window.Facing = FacingTypes.Exterior Then
                    AngGamma = Sqrt((glassOffsetY - radius) ^ 2 + (window.Width - radius - glassOffsetX) ^ 2)
                Else : AngGamma = Sqrt((glassOffsetY - radius) ^ 2 + (glassEndX - radius) ^ 2)
                End If

            Case WindowTypes.LightSpeed
                ' For LightSpeed the spring line lies at the glass height less half the glass
                ' width, measured from the glass start. A glass at window Y 0 with Height 60 and
                ' Width 40 gives CLGlassOffset 40.
                CLGlassOffset = oGlass.StartY + (oGlass.Height - oGlass.Width / 2) - window.StartY
                AngGamma = glassEndY - CLGlassOffset

            Case WindowTypes.Pentagon
                ' For Pentagon the spring line is window.Height − window.Width + radius; a 60 by
                ' 40 window with radius 2 gives 22.
                CLGlassOffset = window.Height - window.Width + radius

                If window.Facing = FacingTypes.Exterior Then
                    AngGamma = window.Width - glassOffsetX - radius
                Else : AngGamma = glassEndX - radius
                End If

            Case WindowTypes.Eyebrow
                If Not IsNothing(window.Dimensions.Item("Frame Radius")) Then
                    AngGamma = window.Dimensions.Item("Frame Radius").Value - window.Height + glassEndY
                Else : AngGamma = oGlass.DOWidth / 2
                End If

            Case WindowTypes.RoundBottom
                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    ' For RoundBottom the spring line is read straight from the "Frame Short Side"
                    ' dimension, but only when the lower rectangle is "Yes"; otherwise it stays 0
                    ' here.
                    CLGlassOffset = window.Dimensions.Item("Frame Short Side").Value
                End If

                If window.Facing = FacingTypes.Exterior Then
                    AngGamma = window.Width - glassOffsetX - radius
                Else : AngGamma = glassEndX - radius
                End If

            Case WindowTypes.RoundTop
                AngGamma = window.Dimensions.Item("Frame Radius").Value - window.Height + glassEndY

            Case WindowTypes.Triangle
            Case WindowTypes.Trapezoid
                AngGamma = window.Width / 2 - glassOffsetY

            Case WindowTypes.Elliptical
                AngModulus = window.Dimensions.Item("Frame Major Radius").Value - window.Height + glassEndY
                secondaryradius = window.Dimensions.Item("Frame Minor Radius").Value - window.Dimensions.Item("Frame Major Radius").Value + AngModulus
            Case WindowTypes.TripleElliptical
                AngModulus = window.Dimensions.Item("Frame Major Radius").Value - window.Height + glassEndY
                secondaryradius = window.Dimensions.Item("Frame Minor Radius").Value - window.Dimensions.Item("Frame Major Radius").Value + AngModulus
                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    ' TripleElliptical takes its spring line from "Frame Short Side" in the same
                    ' way, again only for a "Yes" lower rectangle.
                    CLGlassOffset = window.Dimensions.Item("Frame Short Side").Value
                End If
            Case WindowTypes.DoubleEye
            Case WindowTypes.GothicCottage

            Case WindowTypes.GothicEllipse
                AngModulus = window.Dimensions.Item("Frame Major Radius").Value - window.Height + glassEndY
                secondaryradius = window.Dimensions.Item("Frame Minor Radius").Value - window.Width + glassEndX
                degCT = 2 * Atan((window.Height / 2 - window.Dimensions.Item("FRAME MINOR RADIUS").Value) / (window.Width / 2 - window.Dimensions.Item("FRAME MINOR RADIUS").Value))
                degCT2 = PI / 2 - degCT
                ellipseCenY = AngModulus * Sin(degCT)
                spacing = window.Height / 2 - window.Dimensions.Item("Frame Major Radius").Value + AngModulus * Cos(degCT)
                degCT3 = (Atan(spacing / ellipseCenY))
            Case WindowTypes.GothicQTCirc
                ' The factor 57.29577951308232 is 180/π, so degQT and degQT2 are in degrees, and
                ' the PI/180 factor converts their difference back to radians before Sin and Cos.
                degQT = (57.29577951308232 * Atan((window.Width / 2 / window.Height)))
                degQT2 = 90 - 57.29577951308232 * Asin(((Sqrt((window.Width / 2) ^ 2 + window.Height ^ 2) / 2) / window.Dimensions.Item("FRAME RADIUS").Value))
                qtCenX = window.Dimensions.Item("FRAME RADIUS").Value * Sin((PI / 180) * (degQT2 - degQT))
                qtCenY = window.Dimensions.Item("FRAME RADIUS").Value * Cos((PI / 180) * (degQT2 - degQT)) - window.Height
                AngGamma = Sqrt((qtCenX + glassEndX - window.Width / 2) ^ 2 + (qtCenY + glassOffsetY) ^ 2)
            Case WindowTypes.GothicQTSquare
                ' GothicQTSquare always reads "FRAME SHORT SIDE" as its spring line, and the same
                ' value is taken off the height in the angle calculation that follows.
                CLGlassOffset = window.Dimensions.Item("FRAME SHORT SIDE").Value

                degQT = (57.29577951308232 * Atan((window.Width / 2 / (window.Height - CLGlassOffset))))
                degQT2 = 90 - 57.29577951308232 * Asin(((Sqrt((window.Width / 2) ^ 2 + (window.Height - CLGlassOffset) ^ 2) / 2) / window.Dimensions.Item("FRAME RADIUS").Value))
                qtCenX = window.Dimensions.Item("FRAME RADIUS").Value * Sin((PI / 180) * (degQT2 - degQT))
                qtCenY = window.Dimensions.Item("FRAME RADIUS").Value * Cos((PI / 180) * (degQT2 - degQT)) - window.Height
                AngGamma = Sqrt((qtCenX) ^ 2 + (qtCenY + glassEndY) ^ 2)
        End Select

        ' StartY and height are fetched again in absolute coordinates. convertDOHeight is then the
        ' absolute far edge of the daylight opening; it is the default limit for horizontal
        ' spacing, and StartY later serves as the arch base for arch-topped shapes.
        GetDOHeight(oGlass, window, StartY, height, JoineryI)

        convertDOHeight = StartY + height

        'Finding the height of lower rectangle
        barLength = 0
        ' A visible answer containing "Phantom" sets lowerCollection. The spring bar is still
        ' computed and used to end the stems, but it is never added to the output list.
        questAns = oGlass.Questions.Item("Lower Rectangle Pattern")

        If Not IsNothing(questAns) Then
            If questAns.Visible = True Then
                If InStr(questAns.CurrentStringValue, "Phantom") > 0 Then
                    lowerCollection = True
                End If
            End If
        End If

        'Finding bars in lower rectangle
        If numHorzGrillBars > 0 Then
            ' A spring bar exists only for shapes with a straight lower rectangle under a shaped
            ' top, and for the shapes listed here it spans the full pane width at CLGlassOffset.
            ' Rectangle, Arch, ChamferCorners and Triangle leave barLength at 0, so no spring bar
            ' is made for them.
            Select Case GlassShape
                Case WindowTypes.Rectangle
                Case WindowTypes.Arch
                Case WindowTypes.ChamferCorners
                Case WindowTypes.LightSpeed, WindowTypes.Pentagon, WindowTypes.GothicQTSquare
                    barStartX = glassOffsetX
                    barStartY = CLGlassOffset
                    barEndX = glassEndX
                    barEndY = CLGlassOffset
                    barLength = barEndX - barStartX
                ' For Eyebrow, RoundBottom and TripleElliptical the spring line comes from
                ' GetSprBarYLoc using the "Number High" answer. When horizontals are brought
                ' through, barLength stays 0 and no spring bar is built here; the horizontal bar
                ' with the greatest Y takes its place further down.
                Case WindowTypes.Eyebrow, WindowTypes.RoundBottom, WindowTypes.TripleElliptical
                    If UCase(oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue) = UCase("Yes") Or lowerCollection Then
                        numBars = CInt(oGlass.Questions.Item("Number High").CurrentFloatValue)
                        CLGlassOffset = GetSprBarYLoc(oGlass, window, JoineryI, numBars)
                        barStartX = glassOffsetX
                        barStartY = CLGlassOffset
                        barEndX = glassEndX
                        barEndY = CLGlassOffset
                        If Not gridToThru Then
                            barLength = barEndX - barStartX
                        End If
                    End If
                Case WindowTypes.Triangle
            End Select

            ' The springline offset always moves the bar itself. It also moves CLGlassOffset,
            ' where the stems end, unless stems run to the springline or the bar is a phantom; in
            ' those cases the stems stop at the unshifted line.
            If barLength > 0 Then
                barStartY += JoineryI.SpringlineBarOffset
                If Not (JoineryI.VertToSpringline Or lowerCollection) Then
                    CLGlassOffset += JoineryI.SpringlineBarOffset
                End If
                ' When Y positions were specified, the largest positive one overrides both the
                ' spring-bar position and CLGlassOffset. maxSpecY starts at 0, so zero and
                ' negative entries never count: specified values 8, 20 and 14 place the spring bar
                ' at 20.
                If specY IsNot Nothing AndAlso UBound(specY) >= 0 Then
                    For i = 0 To UBound(specY)
                        If specY(i) > maxSpecY Then
                            maxSpecY = specY(i)
                        End If
                    Next
                    If maxSpecY > 0 Then
                        barStartY = maxSpecY
                        CLGlassOffset = barStartY
                    End If
                End If
                ' Angle 0 makes a horizontal bar centred on the pane's mid X, with its Y converted
                ' back to absolute by adding window.StartY.
                lowerBar = GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(barStartY + window.StartY), 0, BarWid, oGlass, interiorGlass, internalGlass, JoineryI)
                barLength = 0
                If Not lowerCollection Then
                    AdjGrilleBars.Add(lowerBar)
                End If
                ' springBar keeps this first lower bar, so that each stem, and later the arch
                ' base, can rebuild its own lower bar from it.
                If JoineryI.VertToSpringline Or lowerCollection Then
                    springBar = lowerBar
                End If
            End If

            numBars = numHorzGrillBars
            If specY IsNot Nothing Then
                yLoc = specY
            End If

            ' Horizontal positions are worked out only for more than one horizontal bar, or when
            ' horizontals come through from another pane. Otherwise yLoc keeps only the specified
            ' values, if any were given.
            If numHorzGrillBars > 1 Or gridToThru Then
                numBars = numHorzGrillBars
                If lowerBar IsNot Nothing Then
                    ' The horizontals are spaced between StartY and convertDOHeight. For
                    ' Equal_Daylights that limit is the spring bar's edge at DrawStartY −
                    ' BarWid/2, for other types its centre line, and without a spring bar the far
                    ' edge of the glass DO.
                    If JoineryI.DivisionType = DivisionType.Equal_Daylights Then
                        convertDOHeight = lowerBar.DrawStartY - BarWid / 2
                    Else
                        convertDOHeight = lowerBar.DrawStartY
                    End If
                Else
                    convertDOHeight = oGlass.DOStartY + oGlass.DOHeight
                End If
                ' ResetArray is called with each index before yLoc is written at that index.
                ResetArray(yLoc, 0)
                If Not gridToThru Then
                    If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 And Not specY Is Nothing Then
                        yLoc = specY
                    ElseIf numBars > 1 Then
                        If JoineryI.DivisionType = DivisionType.Equal_Daylights Then
                            ' Equal_Daylights: the height, less the widths of numBars − 1 bars, is
                            ' shared into numBars equal openings, and numBars − 1 bars are placed.
                            ' StartY 0, limit 31, three openings and BarWid 0.5 give spacing 10
                            ' and centres at 10.25 and 20.75, leaving 10 clear at each end.
                            spacing = (convertDOHeight - StartY - (numBars - 1) * BarWid) / numBars
                            yLoc(0) = CSng(StartY + spacing + BarWid / 2)
                            yLoc(0) -= window.StartY
                            For i = 1 To numBars - 2
                                ResetArray(yLoc, i)
                                yLoc(i) = CSng(yLoc(i - 1) + spacing + BarWid)
                            Next
                        ElseIf JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                            ' Equal_CenterLines: the centres split the height evenly and bar width
                            ' is ignored, so StartY 0, limit 30 and three divisions give centres
                            ' at 10 and 20.
                            spacing = (convertDOHeight - StartY) / numBars
                            yLoc(0) = CSng(StartY + spacing)
                            yLoc(0) -= window.StartY
                            For i = 1 To numBars - 2
                                ResetArray(yLoc, i)
                                yLoc(i) = CSng(yLoc(i - 1) + spacing)
                            Next
                        End If
                    End If
                Else
                    ' When horizontals come through, Y values are copied from the earlier pane's
                    ' horizontal bars, skipping any bar of type Radius, and made window-relative.
                    GrilleBarsPrev = GetPreviousHorizontalGrilleBars(oGlass)
                    i = 0
                    For i = 0 To GrilleBarsPrev.Count - 1
                        bar = GrilleBarsPrev(i)
                        If bar.GrilleBarType <> GrilleBarTypes.Radius Then
                            ResetArray(yLoc, i)
                            yLoc(i) = bar.DrawStartY - window.StartY
                        End If
                    Next
                End If

                ' Rounding measures the Y gaps from the glass start through each bar to the spring
                ' bar, if any, and on to the glass end. Every gap but the first and last is
                ' rounded to the nearest multiple of RoundBarLocationsTolerance, and the bars are
                ' then rebuilt from the glass start. The leftovers go to the first gap when there
                ' is a spring bar, otherwise they are split between the first and last gaps.
                If UBound(yLoc) >= 0 AndAlso JoineryI.RoundBarYLocationsfromGlass Then
                    yTolerance = JoineryI.RoundBarLocationsTolerance
                    ReDim ySpaces(UBound(yLoc) + 1)
                    For i = 0 To UBound(yLoc)
                        If i = 0 Then
                            ySpaces(i) = CSng(yLoc(i) - (oGlass.StartY - window.StartY))
                        Else
                            ySpaces(i) = CSng(yLoc(i) - yLoc(i - 1))
                        End If
                        If i = UBound(yLoc) Then
                            If lowerBar IsNot Nothing Then
                                ' With a spring bar the array needs one more slot, for the gap
                                ' from the spring bar to the glass end, so it grows by one while
                                ' keeping the gaps already stored.
                                ReDim Preserve ySpaces(UBound(ySpaces) + 1)
                                ySpaces(i + 1) = CSng(lowerBar.DrawStartY - window.StartY - yLoc(i))
                                ySpaces(i + 2) = oGlass.StartY + oGlass.Height - lowerBar.DrawStartY
                            Else
                                ySpaces(i + 1) = CSng(oGlass.StartY + oGlass.Height - window.StartY - yLoc(i))
                            End If
                        End If
                    Next
                    ySpaceRemainder = 0
                    ' Worked example without a spring bar, tolerance 0.125: gaps 5, 10.3, 10.3 and
                    ' 5 become 5, 10.25, 10.25 and 5, with a leftover of 0.1. First and last gaps
                    ' each gain 0.05, so bars at 5, 15.3 and 25.6 move to 5.05, 15.3 and 25.55.
                    ' CLng rounds halves to even, and a zero tolerance makes the division infinite
                    ' so CLng throws an OverflowException.
                    For i = 1 To UBound(ySpaces) - 1
                        ySpaceRemainder += ySpaces(i) - CLng(ySpaces(i) / yTolerance) * yTolerance
                        ySpaces(i) = CLng(ySpaces(i) / yTolerance) * yTolerance
                    Next
                    If lowerBar IsNot Nothing Then
                        ySpaces(0) += ySpaceRemainder
                    Else
                        ySpaces(0) += ySpaceRemainder / 2
                        ySpaces(UBound(ySpaces)) += ySpaceRemainder / 2
                    End If
                    For i = 0 To UBound(yLoc)
                        If i = 0 Then
                            yLoc(i) = oGlass.StartY - window.StartY + ySpaces(i)
                        Else
                            yLoc(i) = yLoc(i - 1) + ySpaces(i)
                        End If
                    Next
                End If

                ' Horizontal bars are drawn only for a "Yes" or phantom lower rectangle, and only
                ' at positive positions; 0 marks an unused slot. Each bar spans the full pane
                ' width, is centred on the pane's mid X, and is also recorded in horzBars.
                If UBound(yLoc) >= 0 AndAlso (oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Or lowerCollection) Then
                    For i = 0 To UBound(yLoc)
                        barLength = 0
                        If yLoc(i) > 0 Then
                            ' With specified Y values and no through bars, the last specified
                            ' value is drawn only when there is no spring bar, because a spring
                            ' bar already sits at the largest specified value.
                            If i = UBound(yLoc) And InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 And Not specY Is Nothing And Not gridToThru Then
                                If lowerBar Is Nothing Then
                                    barStartX = glassOffsetX
                                    barEndX = glassEndX
                                    barLength = barEndX - barStartX
                                End If
                            Else
                                barStartX = glassOffsetX
                                barEndX = glassEndX
                                barLength = barEndX - barStartX
                            End If
                            If barLength > 0 Then
                                AdjGrilleBars.Add(GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(yLoc(i) + window.StartY), 0, BarWid, oGlass, interiorGlass, internalGlass, JoineryI))
                                horzBars.Add(AdjGrilleBars(AdjGrilleBars.Count - 1))
                                barLength = 0
                            End If
                        End If
                    Next
                    ' For shapes whose spring line comes from GetSprBarYLoc, bringing horizontals
                    ' through makes the horizontal bar with the greatest DrawStartY the lower bar.
                    ' CLGlassOffset follows it, converted back to window-relative, so the stems
                    ' end there.
                    Select Case GlassShape
                        Case WindowTypes.Eyebrow, WindowTypes.RoundBottom, WindowTypes.TripleElliptical
                            If gridToThru Then
                                topHorzBar = Nothing
                                For Each bar In horzBars
                                    If topHorzBar Is Nothing OrElse bar.DrawStartY > topHorzBar.DrawStartY Then
                                        topHorzBar = bar
                                    End If
                                Next
                                If Not IsNothing(topHorzBar) Then
                                    lowerBar = topHorzBar
                                    CLGlassOffset = lowerBar.DrawStartY
                                    CLGlassOffset -= window.StartY
                                End If
                            End If
                    End Select
                End If
            End If
        End If

        ' Stems are placed when radius bars are requested or the width has more than one division.
        ' Their positions in xLoc also anchor the gothic arches further down.
        If numRadBars >= 1 Or numDOGrillBars > 1 Then
            numBars = numDOGrillBars
            GetDOWidth(oGlass, window, DOStartx, DOWidth, JoineryI)
            If Not flipDivision Then
                ' Specified X values win. Otherwise numBars divisions are spaced across the DO
                ' width, or, for a GothicEllipse at least as wide as it is tall, across the DO
                ' height, so xLoc then holds Y-based values. VB evaluates And before Or, so the
                ' test reads: a GothicEllipse narrower than tall, or any other shape.
                If specX IsNot Nothing AndAlso UBound(specX) >= 0 Then
                    xLoc = specX
                ElseIf GlassShape = WindowTypes.GothicEllipse And window.Width < window.Height Or GlassShape <> WindowTypes.GothicEllipse Then
                    GetDOWidth(oGlass, window, vertStartX, vertWidth, JoineryI)
                    vertStartX -= window.StartX
                    DOEndX = vertStartX + vertWidth
                    ResetArray(xLoc, 0)
                    If numBars > 1 Then
                        ' The arithmetic matches the horizontals. A DO from 0 to 31, three
                        ' divisions and doubleBarThick 0.5 give spacing 10 and stems at 10.25 and
                        ' 20.75. With Equal_CenterLines doubleBarThick is 0, and a 30 span gives
                        ' 10 and 20.
                        spacing = (DOEndX - vertStartX - (numBars - 1) * doubleBarThick) / numBars
                        xLoc(0) = vertStartX + spacing + doubleBarThick / 2
                        For i = 1 To numBars - 2
                            ResetArray(xLoc, i)
                            xLoc(i) = xLoc(i - 1) + spacing + doubleBarThick
                        Next
                    End If
                Else
                    GetDOHeight(oGlass, window, StartY, height, JoineryI)
                    StartY -= window.StartY
                    convertDOHeight = StartY + height
                    ResetArray(xLoc, 0)
                    If numBars > 1 Then
                        spacing = (convertDOHeight - StartY - (numBars - 1) * doubleBarThick) / numBars
                        xLoc(0) = StartY + spacing + doubleBarThick / 2
                        For i = 1 To numBars - 2
                            ResetArray(xLoc, i)
                            xLoc(i) = xLoc(i - 1) + spacing + doubleBarThick
                        Next
                    End If
                End If
            ElseIf GlassShape = WindowTypes.ChamferCorners And gridToThru Then
                If oGlass.Questions.Item("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                    GrilleBarsPrev = GetPreviousPoints(oGlass)
                Else
                    GrilleBarsPrev = GetPreviousHorizontalGrilleBars(oGlass)
                End If
                ResetArray(xLoc, 0)
                i = 0
                For Each bar In GrilleBarsPrev
                    ResetArray(xLoc, i)
                    xLoc(i) = bar.DrawStartY - window.StartY
                    i += 1
                Next
            Else
                ' Any other flipped case copies DrawStartX from the earlier pane's vertical bars,
                ' or from its point list for "Custom Aligned", shifted to window-relative.
                If oGlass.Questions.Item("Bring Vertical Bars Through").CurrentStringValue = "Custom Aligned" Then
                    GrilleBarsPrev = GetPreviousPoints(oGlass)
                Else
                    GrilleBarsPrev = GetPreviousVerticalGrilleBars(oGlass)
                End If
                ResetArray(xLoc, 0)
                i = 0
                For Each bar In GrilleBarsPrev
                    ResetArray(xLoc, i)
                    xLoc(i) = bar.DrawStartX - window.StartX
                    i += 1
                Next
            End If

            ReDim barStartArr(UBound(xLoc))
            ReDim barEndArr(UBound(xLoc))
            If UBound(xLoc) >= 0 Then
                If JoineryI.RoundBarXLocationsfromGlass And specX Is Nothing Then
                    xTolerance = JoineryI.RoundBarLocationsTolerance
                    ' CInt rounds to nearest with ties to even, so this rounding runs only for
                    ' a nonzero tolerance from −0.5 to 0.5 inclusive (0.5 itself converts to 0).
                    If xTolerance <> 0 AndAlso CInt(xTolerance) = 0 Then
                        ' X rounding applies only to computed positions, not specified ones. Gaps
                        ' run from the glass start to each stem and on to the glass end. The inner
                        ' gaps are rounded to the tolerance and the total leftover is split
                        ' equally between the two outer gaps: with tolerance 0.25, an inner gap of
                        ' 10.1 becomes 10.0 and each end gap gains 0.05.
                        ReDim xSpaces(UBound(xLoc) + 1)
                        For i = 0 To UBound(xLoc)
                            If i = 0 Then
                                xSpaces(i) = xLoc(i) - oGlass.StartX
                            Else
                                xSpaces(i) = xLoc(i) - xLoc(i - 1)
                            End If
                            If i = UBound(xLoc) Then
                                xSpaces(i + 1) = oGlass.StartX + oGlass.Width - xLoc(i)
                            End If
                        Next
                        xSpaceRemainder = 0
                        For i = 1 To UBound(xSpaces) - 1
                            xSpaceRemainder += xSpaces(i) - CLng(xSpaces(i) / xTolerance) * xTolerance
                            xSpaces(i) = CLng(xSpaces(i) / xTolerance) * xTolerance
                        Next
                        xSpaces(0) += xSpaceRemainder / 2
                        xSpaces(UBound(xSpaces)) += xSpaceRemainder / 2
                        For i = 0 To UBound(xLoc)
                            If i = 0 Then
                                xLoc(i) = oGlass.StartX + xSpaces(i)
                            Else
                                xLoc(i) = xLoc(i - 1) + xSpaces(i)
                            End If
                        Next
                    End If
                End If
                ' Sorting puts the positions in ascending order. The corner handling relies on
                ' this, treating index 0 and the last index as the outermost positions.
                Array.Sort(xLoc)
                For i = 0 To UBound(xLoc)
                    ' Only positive positions get a stem; 0 marks a dropped or unused position.
                    If xLoc(i) > 0 Then
                        ' With both a spring bar and a lower bar, each stem rebuilds its lower bar
                        ' from springBar. A phantom bar is placed half a bar width past the spring
                        ' bar's Y; otherwise the springline offset is taken off first, so the stem
                        ' ends at the unshifted line. The rebuilt bar replaces lowerBar only when
                        ' the call returns one.
                        If Not lowerBar Is Nothing And Not springBar Is Nothing Then
                            bar = Nothing
                            If lowerCollection Then
                                bar = GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(springBar.DrawStartY + BarWid / 2), 0, BarWid, oGlass, interiorGlass, internalGlass, JoineryI)
                            Else
                                bar = GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(springBar.DrawStartY - JoineryI.SpringlineBarOffset + BarWid / 2), 0, BarWid, oGlass, interiorGlass, internalGlass, JoineryI)
                            End If
                            If bar IsNot Nothing Then
                                lowerBar = bar
                            End If
                        End If
                        fullHeightBar = False
                        drawVertBar = True
                        barLength = 0
                        ' Only a Rectangle gets a full-height stem. Shapes with a lower rectangle
                        ' run from the glass start to the spring line, or to lowerBar.DrawStartY +
                        ' BarWid/2, when the answer is "Yes". Every other shape leaves barLength
                        ' at 0, so it gets no straight stem and only arches are drawn for it.
                        Select Case GlassShape
                            Case WindowTypes.Rectangle
                                barStartY = glassOffsetY
                                barEndY = glassEndY
                                barLength = barEndY - barStartY
                                fullHeightBar = True
                            Case WindowTypes.Arch
                            Case WindowTypes.ChamferCorners
                            Case WindowTypes.LightSpeed, WindowTypes.Pentagon, WindowTypes.Eyebrow, WindowTypes.RoundBottom, WindowTypes.TripleElliptical, WindowTypes.GothicQTSquare
                                barStartY = glassOffsetY
                                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                                    barEndY = CLGlassOffset
                                    If Not IsNothing(lowerBar) Then
                                        barEndY = lowerBar.DrawStartY + BarWid / 2
                                    End If
                                End If
                                barLength = barEndY - barStartY
                            Case WindowTypes.RoundTop
                            Case WindowTypes.Triangle
                            Case WindowTypes.Trapezoid
                            Case WindowTypes.Elliptical
                            Case WindowTypes.DoubleEye
                            Case WindowTypes.GothicCottage
                            Case WindowTypes.GothicEllipse
                        End Select
                        ' Angle PI/2 makes the bar vertical. When a lower bar exists it is passed,
                        ' with True, to the other GetLineGrilleBar overload.
                        If barLength > 0 Then
                            If lowerBar Is Nothing Then
                                AdjGrilleBars.Add(GetLineGrilleBar(CSng(xLoc(i) + window.StartX), CSng(barStartY + window.StartY), CSng(PI / 2), BarWid, oGlass, interiorGlass, internalGlass, JoineryI))
                            Else
                                AdjGrilleBars.Add(GetLineGrilleBar(CSng(xLoc(i) + window.StartX), CSng(barStartY + window.StartY), CSng(PI / 2), BarWid, True, lowerBar, oGlass, interiorGlass, internalGlass, JoineryI))
                            End If
                            ' The drawn geometry is then set directly: a vertical line at the
                            ' position, starting at barStartY. It ends at barEndY, or at the lower
                            ' bar's edge DrawStartY − BarWid/2 when one exists, and is marked
                            ' Straight with EndTouch False.
                            AdjGrilleBars(AdjGrilleBars.Count - 1).DrawStartX = CSng(xLoc(i) + window.StartX)
                            AdjGrilleBars(AdjGrilleBars.Count - 1).DrawStartY = CSng(barStartY + window.StartY)
                            AdjGrilleBars(AdjGrilleBars.Count - 1).DrawEndX = AdjGrilleBars(AdjGrilleBars.Count - 1).DrawStartX
                            AdjGrilleBars(AdjGrilleBars.Count - 1).GrilleBarType = GrilleBarTypes.Straight
                            If lowerBar Is Nothing Then
                                AdjGrilleBars(AdjGrilleBars.Count - 1).DrawEndY = CSng(barEndY)
                            Else
                                AdjGrilleBars(AdjGrilleBars.Count - 1).DrawEndY = lowerBar.DrawStartY - BarWid / 2
                            End If
                            AdjGrilleBars(AdjGrilleBars.Count - 1).EndTouch = False
                            barLength = 0
                        End If
                        barLength = 0
                    End If
                Next
                If radiusValue > 0 Then
                    For Each bar In AdjGrilleBars
                        If (bar.GrilleBarType = GrilleBarTypes.Radius Or bar.GrilleBarType = GrilleBarTypes.Arc) AndAlso bar.Radius = radiusValue Then
                            radiusBar = bar
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' xLoc is given at least one entry so the later loops over it can run even when no stems
        ' were placed.
        If xLoc Is Nothing Then
            ResetArray(xLoc, 0)
        End If
        numGothicDiv = 2
        glassSpan = glassEndX - glassOffsetX
        gothicSpacing = glassSpan / (numGothicDiv + 1)
        ' lowerBar is rebuilt once more, this time by oGlass.GetLineGrilleBar without the
        ' cut-length outlines. It sits half a bar width short of springBar's Y, after the
        ' springline offset is removed for a non-phantom bar. This bar sets gothicBaseY and
        ' supplies the level segment the arches are drawn against.
        If Not lowerBar Is Nothing And Not springBar Is Nothing Then
            If lowerCollection Then
                lowerBar = oGlass.GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(springBar.DrawStartY - BarWid / 2), 0, BarWid)
            Else
                lowerBar = oGlass.GetLineGrilleBar(oGlass.StartX + oGlass.Width / 2, CSng(springBar.DrawStartY - JoineryI.SpringlineBarOffset - BarWid / 2), 0, BarWid)
            End If
        End If
        ReDim GlassDivisionBars(numGothicDiv)
        ReDim Segs(numGothicDiv)

        ' gothicBaseY is the absolute Y where arches start. Arch-topped shapes use the DO start.
        ' LightSpeed and GothicQTSquare use the lower bar plus GothicYOffset, or the glass start
        ' plus the LightSpeed height offset. Eyebrow and RoundBottom use the lower bar's edge or
        ' the DO start. Other shapes, Rectangle included, leave it at 0.
        Select Case GlassShape
            Case WindowTypes.Arch, WindowTypes.RoundTop, WindowTypes.GothicQTCirc
                gothicBaseY = StartY
            Case WindowTypes.LightSpeed, WindowTypes.GothicQTSquare
                If Not IsNothing(oGlass.Questions.Item("Lower Rectangle Pattern")) Then
                    If Not IsNothing(lowerBar) Then
                        gothicBaseY = lowerBar.DrawStartY + JoineryI.GothicYOffset
                    Else
                        gothicBaseY = oGlass.StartY + JoineryI.LightSpeedHeightOffset
                    End If
                End If
            Case WindowTypes.Eyebrow, WindowTypes.RoundBottom
                If Not IsNothing(oGlass.Questions.Item("Lower Rectangle Pattern")) Then
                    If Not IsNothing(lowerBar) Then
                        gothicBaseY = lowerBar.DrawStartY + BarWid / 2
                    Else
                        gothicBaseY = StartY
                    End If
                End If
                ' Corner gothics add two extra arch positions, inset by CornerGothicOffset from
                ' the left and right DO edges. ReDim Preserve grows xLoc by two, and the re-sort
                ' keeps index 0 and the last index as the outermost positions for the corner
                ' logic.
                If JoineryI.CornerGothicValid Then
                    ReDim Preserve xLoc(UBound(xLoc) + 2)
                    xLoc(UBound(xLoc) - 1) = DOStartx - window.StartX + JoineryI.CornerGothicOffset
                    xLoc(UBound(xLoc)) = DOStartx - window.StartX + DOWidth - JoineryI.CornerGothicOffset
                    Array.Sort(xLoc)
                End If
            Case WindowTypes.Rectangle
        End Select

        ' A zero minimum distance falls back to the application default, and that value is written
        ' into JoineryI so it persists after this call.
        If JoineryI.MinDistanceToRadius = 0.0 Then
            JoineryI.MinDistanceToRadius = Grilleapp.MinDistance
        End If

        ' The last RadiusARC segment of the daylight outline is kept, because the loop does not
        ' stop at the first one.
        For Each seg In oGlass.DOSegments
            If seg.SegmentType = SegmentTypes.RadiusARC Then
                OARadSeg = seg
            End If
        Next

        If Not IsNothing(OARadSeg) Then
            For i = 0 To UBound(xLoc)
                'Test each point to see whether it is far enough from the radius; drop it if it isn't.
                CutBarArr = GetLineRadiusConnection(xLoc(i) + window.StartX, DOStartY, PI / 2, OARadSeg.CenterX, OARadSeg.CenterY, OARadSeg.Radius)

                ' The second value of the connection result is used as the Y where the vertical
                ' through the position crosses the arc. Measured from gothicBaseY, a crossing at
                ' 50 with a base of 40 gives 10; against a minimum of 12 the position is set to 0
                ' and "Minimum Distance To Radius" is recorded.
                If CutBarArr.Length >= 2 Then
                    IntersectedPt = CutBarArr(1)
                End If
                If IntersectedPt > 0.0 Then
                    iarcBarlength = IntersectedPt - gothicBaseY
                End If
                If iarcBarlength < JoineryI.MinDistanceToRadius Then
                    xLoc(i) = 0
                    AddPatternLimitation(oGlass, "Minimum Distance To Radius")
                End If
            Next
        End If

        If GlassShape <> WindowTypes.Rectangle Then
            ' The arch radius, MullHorzoffset, is either the configured GothicRadius or, when that
            ' is not positive, found by the search that follows. The first RadiusARC of the
            ' outline becomes OALowerRadSeg and the last becomes GothCornerRadSeg; with a single
            ' arc they are the same segment.
            If JoineryI.GothicRadius <= 0 Then
                For i = 0 To oGlass.DOSegments.Count - 1
                    curSeg = oGlass.DOSegments(i)
                    If curSeg.SegmentType = SegmentTypes.RadiusARC Then
                        OALowerRadSeg = curSeg
                        Exit For
                    End If
                Next
                For i = oGlass.DOSegments.Count - 1 To 0 Step -1
                    curSeg = oGlass.DOSegments(i)
                    If curSeg.SegmentType = SegmentTypes.RadiusARC Then
                        GothCornerRadSeg = curSeg
                        Exit For
                    End If
                Next
                ' LowerGothicSolid starts as the opposite of GothicNoCross. The search may switch
                ' it off to try a non-crossing arch, and it decides which arc segment each attempt
                ' is tested against.
                LowerGothicSolid = Not JoineryI.GothicNoCross

                ' The default step is one clear division width: DOWidth 31, three divisions and
                ' doubleBarThick 0.5 give (31 − 1) / 3 = 10. A positive GothicStepDistance
                ' replaces it as the distance each step factor multiplies.
                GothStep = (DOWidth - doubleBarThick * (numDOGrillBars - 1)) / numDOGrillBars
                ' Step factors default to a sweep from 1.0 down to 0.5 in steps of 0.1, and each
                ' setting is replaced only by a positive configured value. The increment's sign is
                ' then forced to move from start toward end, so a configured 0.1 with start 1.0
                ' and end 0.5 runs 1.0, 0.9 and on down, while equal start and end run once.
                GothStartStep = 1.0
                GothEndStep = 0.5
                GothStepInc = -0.1
                GothStepDist = GothStep
                If JoineryI.GothicStepDistance > 0.0 Then
                    GothStepDist = JoineryI.GothicStepDistance
                End If
                If JoineryI.GothicStartstep > 0.0 Then
                    GothStartStep = JoineryI.GothicStartstep
                End If
                If JoineryI.GothicEndStep > 0.0 Then
                    GothEndStep = JoineryI.GothicEndStep
                End If
                If JoineryI.GothicStepIncrement > 0.0 Then
                    GothStepInc = JoineryI.GothicStepIncrement
                End If
                If GothStartStep > GothEndStep Then
                    If GothStepInc > 0.0 Then
                        GothStepInc = -GothStepInc
                    End If
                ElseIf GothEndStep > GothStartStep Then
                    If GothStepInc < 0.0 Then
                        GothStepInc = -GothStepInc
                    End If
                End If

                ' The outer loop repeats the whole sweep until some step factor yields an arch
                ' without overlap. gothicFlag counts sweeps: after the eleventh failed sweep,
                ' MullHorzoffset is doubled from its last value and the loop is forced to end.
                Do While Not BoolGothicOverlaps
                    BoolGothicOverlaps = True
                    LowerGothicSolid = Not JoineryI.GothicNoCross
                    For stepFactor = GothStartStep To GothEndStep Step GothStepInc

                        CornerGlassOffsetX = 0.0
                        antecedentCornerPoint = New System.Drawing.PointF
                        LowerGothicSolid = Not JoineryI.GothicNoCross
                        ' Each attempt scales the step distance by the current factor;
                        ' GothStepDist 10 and factor 0.8 give GothStep 8.
                        GothStep = stepFactor * GothStepDist
                        gotWhileArray = True
                        ' The inner loop repeats a step only after a crossing arch failed and
                        ' LowerGothicSolid was switched off. Each step is therefore tried at most
                        ' once crossing and once not crossing.
                        While gotWhileArray
                            gotWhileArray = False
                            CornerGlassOffsetX = 0.0
                            antecedentCornerPoint = New System.Drawing.PointF
                            BoolGothicOverlaps = True

                            ' GetGothicPoints works from the positions, the crossing choice and
                            ' the step. Its results are read back through CornerGlassOffsetX and
                            ' antecedentCornerPoint.
                            GetGothicPoints(oGlass, xLoc, LowerGothicSolid, CornerGlassOffsetX, antecedentCornerPoint, GothStep, OALowerRadSeg, GothCornerRadSeg)

                            ' A crossing arch is tested against the last arc of the outline, a
                            ' non-crossing one against the first.
                            If LowerGothicSolid Then
                                tRadSeg = GothCornerRadSeg
                            Else : tRadSeg = OALowerRadSeg
                            End If

                            If Not tRadSeg Is Nothing Then
                                MullVertOffset = gothicBaseY

                                ' Take what we have, and diddle w/ the numbers to choose a nice point for the side.
                                If (tRadSeg.Radius + radBarLeadJoin - lightHeightOffset + JoineryI.GothicHeadOffset) ^ 2 > (antecedentCornerPoint.X - tRadSeg.CenterX) ^ 2 Then
                                    ' The corner point is placed on a circle about the arc centre.
                                    ' Its radius R is the arc radius plus radBarLeadJoin and
                                    ' GothicHeadOffset, less the LightSpeed height offset, and Y =
                                    ' centre Y + √(R² − dx²): centre (0, 0), R 20 and corner X 12
                                    ' give Y 16. When the corner X lies outside that circle, the
                                    ' head offset is left out of R.
                                    antecedentCornerPoint.Y = tRadSeg.CenterY + Sqrt((tRadSeg.Radius + radBarLeadJoin - lightHeightOffset + JoineryI.GothicHeadOffset) ^ 2 - (antecedentCornerPoint.X - tRadSeg.CenterX) ^ 2)
                                Else : antecedentCornerPoint.Y = tRadSeg.CenterY + Sqrt((tRadSeg.Radius + radBarLeadJoin - lightHeightOffset) ^ 2 - (antecedentCornerPoint.X - tRadSeg.CenterX) ^ 2)
                                End If

                                CrossMullPt.Y = MullVertOffset
                                ' CrossMullPt is the point on the base line Y = MullVertOffset
                                ' that lies equally far from the corner point and from the stem
                                ' edge (CornerGlassOffsetX − half the stem thickness,
                                ' MullVertOffset), so it is the centre of an arch through both.
                                ' Corner (10, 10), stem edge (0, 0) and base 0 give X = (200/20 −
                                ' 0)/(10/10) = 10. The formula divides by zero when the corner
                                ' sits on the base line or directly above the stem edge.
                                CrossMullPt.X = ((antecedentCornerPoint.X ^ 2 - (CornerGlassOffsetX - JoineryI.GothicStemThickness / 2) ^ 2 + antecedentCornerPoint.Y ^ 2 - MullVertOffset ^ 2) / (2 * (antecedentCornerPoint.Y - MullVertOffset)) - MullVertOffset) / ((antecedentCornerPoint.X - _
                                (CornerGlassOffsetX - JoineryI.GothicStemThickness / 2)) / (antecedentCornerPoint.Y - MullVertOffset))
                                ' The arch radius is measured from CornerGlassOffsetX itself, not
                                ' from the stem edge used to locate the centre.
                                MullHorzoffset = Abs(CrossMullPt.X - CornerGlassOffsetX)
                                ' iarcBarlength is the distance between the arch centre and the
                                ' arc centre. If that distance plus the arch radius, less half a
                                ' bar, does not exceed the arc radius, the arch circle lies inside
                                ' the arc and the attempt fails. A crossing arch is switched to
                                ' non-crossing for a retry, and the limitations are recorded. Arc
                                ' radius 30, distance 15, arch radius 12 and bar 1 give 26.5 ≤ 30,
                                ' a failure.
                                iarcBarlength = Sqrt((CrossMullPt.X - tRadSeg.CenterX) ^ 2 + (CrossMullPt.Y - tRadSeg.CenterY) ^ 2)
                                If iarcBarlength + MullHorzoffset - Grilleapp.BarThickness / 2 <= tRadSeg.Radius Then
                                    If LowerGothicSolid Then
                                        AddPatternLimitation(oGlass, "Gothic Radius No Cross")
                                        LowerGothicSolid = False
                                        gotWhileArray = True
                                    End If
                                    AddPatternLimitation(oGlass, "Gothic Radius Invalid")
                                    BoolGothicOverlaps = False
                                Else
                                    MullHorzoffset = Abs(CrossMullPt.X - CornerGlassOffsetX)
                                End If

                                If BoolGothicOverlaps Then
                                    ' Check all points for radius overlap.
                                    For i = 0 To UBound(xLoc)
                                        ' After the first point passes, every positive position is
                                        ' tested with that same arch radius, using the position
                                        ' itself as CornerGlassOffsetX with no stem offset. The
                                        ' first failure ends the check, records "Invalid Radius"
                                        ' and, for a crossing arch, sets up the non-crossing
                                        ' retry.
                                        If xLoc(i) > 0.0 Then
                                            CornerGlassOffsetX = xLoc(i)
                                            GetGothicPoints(oGlass, xLoc, LowerGothicSolid, CornerGlassOffsetX, antecedentCornerPoint, GothStep, OALowerRadSeg, GothCornerRadSeg)

                                            CrossMullPt.X = ((antecedentCornerPoint.X ^ 2 - CornerGlassOffsetX ^ 2 + antecedentCornerPoint.Y ^ 2 - MullVertOffset ^ 2) / (2 * (antecedentCornerPoint.Y - MullVertOffset)) - MullVertOffset) / ((antecedentCornerPoint.X - _
                                                    CornerGlassOffsetX) / (antecedentCornerPoint.Y - MullVertOffset))
                                            iarcBarlength = Sqrt((CrossMullPt.X - tRadSeg.CenterX) ^ 2 + (CrossMullPt.Y - tRadSeg.CenterY) ^ 2)

                                            ' If it overlaps
                                            If iarcBarlength + MullHorzoffset - Grilleapp.BarThickness / 2.0 <= tRadSeg.Radius Then
                                                BoolGothicOverlaps = False
                                                AddPatternLimitation(oGlass, "Invalid Radius")
                                                If LowerGothicSolid Then
                                                    ' Check no cross gothic.
                                                    AddPatternLimitation(oGlass, "Gothic Radius No Cross")
                                                    LowerGothicSolid = False
                                                    gotWhileArray = True
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' With no arc in the outline, the top is taken as the far Y edge
                                ' of the daylight opening, and the arch centre is found the same
                                ' way. The arch fails when its radius less half a bar is smaller
                                ' than the rise from gothicBaseY to that edge: radius 10, bar 1
                                ' and rise 12 give 9.5 < 12.
                                MullVertOffset = gothicBaseY
                                antecedentCornerPoint.Y = DOHeight + DOStartY + window.StartY
                                CrossMullPt.Y = MullVertOffset

                                CrossMullPt.X = ((antecedentCornerPoint.X ^ 2 - CornerGlassOffsetX ^ 2 + antecedentCornerPoint.Y ^ 2 - MullVertOffset ^ 2) / (2 * (antecedentCornerPoint.Y - MullVertOffset)) - MullVertOffset) / ((antecedentCornerPoint.X - CornerGlassOffsetX) / _
                                                                       (antecedentCornerPoint.Y - MullVertOffset))
                                ' Mull phantom with radius, X intercept.
                                MullHorzoffset = Abs(CrossMullPt.X - CornerGlassOffsetX)
                                barcentervert = MullHorzoffset - BarWid / 2
                                If barcentervert < antecedentCornerPoint.Y - MullVertOffset Then
                                    If LowerGothicSolid Then
                                        ' Check no cross gothic.
                                        AddPatternLimitation(oGlass, "Gothic Radius No Cross")
                                        LowerGothicSolid = False
                                        gotWhileArray = True
                                    End If
                                    AddPatternLimitation(oGlass, "Gothic Radius Invalid")

                                    BoolGothicOverlaps = False
                                End If

                            End If
                        End While

                        ' The sweep stops at the first step factor that passes, so later factors
                        ' are never tried.
                        If BoolGothicOverlaps Then Exit For
                    Next
                    gothicFlag += 1
                    If gothicFlag > 10 Then
                        MullHorzoffset = MullHorzoffset * 2
                        BoolGothicOverlaps = True
                    End If
                Loop

            Else
                ' A positive GothicRadius skips the search and becomes the arch radius directly.
                MullHorzoffset = JoineryI.GothicRadius
            End If

            ' The arch radius is raised to at least DOHeight − gothicBaseY + BarWid/2, with a
            ' limitation recorded when that happens. DOHeight 40, gothicBaseY 30 and BarWid 0.5
            ' give a minimum of 10.25.
            gothDiff = DOHeight - gothicBaseY
            gothDiff += BarWid / 2

            If MullHorzoffset < gothDiff Then
                MullHorzoffset = gothDiff
                AddPatternLimitation(oGlass, "Override gothic radius with minimum")
            End If

        End If

        Select Case GlassShape
            Case WindowTypes.Arch, WindowTypes.RoundTop, WindowTypes.GothicQTCirc
                For i = 0 To UBound(xLoc)
                    If xLoc(i) > 0 Then
                        ' Arch-topped shapes draw one arch per positive position. Each arch ends
                        ' where a circle of radius MullHorzoffset about the position sits
                        ' GothicYStart from the base line: radius 10 and GothicYStart 6 put the
                        ' end √(100 − 36) = 8 across, at gothicBaseY − 6. A GothicYStart larger
                        ' than the radius leaves no real square root.
                        CornerOffSet = CSng(window.StartX + xLoc(i) + Sqrt(MullHorzoffset ^ 2 - JoineryI.GothicYStart ^ 2))
                        YCutLengthBar = gothicBaseY - JoineryI.GothicYStart
                        GothicBars = Nothing
                        Try
                            ' Drawing is tried Vertical_Away first, then ReverseConsistent, then
                            ' Horizontal_Away. Any fallback records "Could not draw gothic in both
                            ' directions". If all three throw, GothicBars stays Nothing and
                            ' nothing is added for this position.
                            GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(CornerOffSet), CSng(YCutLengthBar), BarWid, WeltaRia.Glass.Direction.Vertical_Away, WeltaRia.Glass.Gothic.Regular, oGlass, interiorGlass, internalGlass, JoineryI)
                        Catch ex1 As Exception
                            Try
                                GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(CornerOffSet), CSng(YCutLengthBar), BarWid, WeltaRia.Glass.Direction.ReverseConsistent, WeltaRia.Glass.Gothic.Regular, oGlass, interiorGlass, internalGlass, JoineryI)
                                AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                            Catch ex2 As Exception
                                Try
                                    GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(CornerOffSet), CSng(YCutLengthBar), BarWid, WeltaRia.Glass.Direction.Horizontal_Away, WeltaRia.Glass.Gothic.Regular, oGlass, interiorGlass, internalGlass, JoineryI)
                                    AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                Catch ex3 As Exception
                                    AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                End Try
                            End Try
                        End Try
                        ' Bars that come back without segments are still added, but each one
                        ' records "Bar not drawn".
                        If IsNothing(GothicBars) = False Then
                            For Each bar In GothicBars
                                If bar.GrilleBarSegments.Count = 0 Then
                                    AddPatternLimitation(oGlass, "Bar not drawn")
                                End If
                            Next
                        End If
                        If IsNothing(GothicBars) = False Then AdjGrilleBars.AddRange(GothicBars)
                    End If
                Next

            Case WindowTypes.LightSpeed, WindowTypes.Eyebrow, WindowTypes.RoundBottom, WindowTypes.GothicQTSquare
                ' For shapes with a lower rectangle, arches are drawn against the lower bar. Its
                ' level line segments, with start and end Y within 0.002, are scanned starting
                ' from −99, and the one with the greatest Y becomes LowerRadSeg for
                ' GetGothicGrilleBar.
                LowestArcIntersect = 1
                TheHighestValue = -99.0

                ' "Yes" selects the Lower arch pattern and anything else Regular. A pane whose own
                ' shape is Rectangle uses LeftCircle; this reads oGlass.GlassShape, not the local
                ' GlassShape that may have been remapped.
                If oGlass.Questions.Item("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    GothicPattern = WeltaRia.Glass.Gothic.Lower
                Else : GothicPattern = WeltaRia.Glass.Gothic.Regular
                End If

                If oGlass.GlassShape = WindowTypes.Rectangle Then
                    GothicPattern = WeltaRia.Glass.Gothic.LeftCircle
                End If

                If Not IsNothing(lowerBar) Then
                    For i = 0 To lowerBar.GrilleBarSegments.Count - 1
                        If lowerBar.GrilleBarSegments(i).SegmentType = SegmentTypes.LineSeg Then
                            lineSeg = lowerBar.GrilleBarSegments(i)
                            If lineSeg.SegmentType = SegmentTypes.LineSeg And (Abs(lineSeg.StartY - lineSeg.EndY) < 0.002) Then
                                If lineSeg.StartY > TheHighestValue Then
                                    TheHighestValue = lineSeg.StartY
                                    LowestArcIntersect = i
                                    LowerRadSeg = lineSeg
                                End If
                            End If
                        End If
                    Next
                End If

                For i = 0 To UBound(xLoc)
                    If xLoc(i) > 0 Then
                        GothicBars = Nothing
                        If Not IsNothing(LowerRadSeg) Then
                            Select Case GlassShape
                                ' topsaddle is set once corner gothics are enabled on an Eyebrow
                                ' or RoundBottom pane, and it stays set for the rest of the loop.
                                Case WindowTypes.Eyebrow, WindowTypes.RoundBottom
                                    If JoineryI.CornerGothicValid = True Then
                                        topsaddle = True
                                    End If
                            End Select
                            ' The outermost positions become corner arches. Each is checked with
                            ' ValidateCornerGothic; on failure, if an internal outline exists, the
                            ' position moves to CornerGothicOffset inside that outline's left or
                            ' right edge and "Corner gothic invalid" is recorded.
                            If topsaddle And (i = 0 Or i = UBound(xLoc)) Then
                                validCorner = True
                                If i = 0 Then
                                    validCorner = ValidateCornerGothic(CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, MullHorzoffset, True, oGlass, internalGlass, interiorGlass, JoineryI)
                                ElseIf i = UBound(xLoc) Then
                                    validCorner = ValidateCornerGothic(CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, MullHorzoffset, False, oGlass, internalGlass, interiorGlass, JoineryI)
                                End If

                                If validCorner = False And Not IsNothing(internalGlass) Then
                                    If i = 0 Then
                                        xLoc(i) = internalGlass.DOStartX - window.StartX + JoineryI.CornerGothicOffset
                                    ElseIf i = UBound(xLoc) Then
                                        xLoc(i) = internalGlass.DOStartX - window.StartX + internalGlass.DOWidth - JoineryI.CornerGothicOffset
                                    End If
                                    AddPatternLimitation(oGlass, "Corner gothic invalid")
                                End If
                                ' The left corner is drawn Horizontal_Away and the right
                                ' ReverseConsistent, with no fallback chain, so an exception from
                                ' either is not caught here.
                                If i = 0 And JoineryI.CornerGothicValid = True Then
                                    GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Horizontal_Away, GothicPattern, LowerRadSeg, oGlass, interiorGlass, internalGlass, JoineryI)
                                ElseIf i = UBound(xLoc) And JoineryI.CornerGothicValid = True Then
                                    GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.ReverseConsistent, GothicPattern, LowerRadSeg, oGlass, _
                                     interiorGlass, internalGlass, JoineryI)
                                End If

                            Else
                                ' Inner positions, and every position when corner arches are not
                                ' in play, use the same three-direction fallback as the
                                ' arch-topped shapes, passing the lower bar's level segment.
                                Try
                                    GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Vertical_Away, GothicPattern, LowerRadSeg, oGlass, interiorGlass, internalGlass, JoineryI)
                                Catch ex1 As Exception
                                    Try
                                        GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.ReverseConsistent, GothicPattern, LowerRadSeg, oGlass, interiorGlass, internalGlass, JoineryI)
                                        AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                    Catch ex2 As Exception
                                        Try
                                            GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Horizontal_Away, GothicPattern, LowerRadSeg, oGlass, interiorGlass, internalGlass, JoineryI)
                                            AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                        Catch ex3 As Exception
                                            AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                        End Try
                                    End Try
                                End Try

                            End If
                        Else
                            ' Without a level lower segment, the choice goes by the pane's own
                            ' shape. Eyebrow and RoundBottom draw corner arches at the ends when
                            ' corner gothics are enabled, without the validation used above, and
                            ' use the fallback chain elsewhere. Every other shape uses the
                            ' fallback chain at every position.
                            Select Case oGlass.GlassShape
                                Case WindowTypes.Eyebrow, WindowTypes.RoundBottom

                                    If i = 0 And JoineryI.CornerGothicValid = True Then
                                        GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Horizontal_Away, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                    ElseIf i = UBound(xLoc) And JoineryI.CornerGothicValid = True Then
                                        GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.ReverseConsistent, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                    Else
                                        Try
                                            GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Vertical_Away, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                        Catch ex1 As Exception
                                            Try
                                                GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.ReverseConsistent, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                                AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                            Catch ex2 As Exception
                                                Try
                                                    GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Horizontal_Away, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                                    AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                                Catch ex3 As Exception
                                                    AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                                End Try
                                            End Try
                                        End Try
                                    End If
                                Case Else
                                    ' When glass is gothic top, we want the glass shape.
                                    Try
                                        GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Vertical_Away, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                    Catch ex1 As Exception
                                        Try
                                            GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.ReverseConsistent, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                            AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                        Catch ex2 As Exception
                                            Try
                                                GothicBars = GetGothicGrilleBar(CSng(window.StartX + xLoc(i)), CSng(gothicBaseY), CSng(window.StartX + xLoc(i) + MullHorzoffset), gothicBaseY, BarWid, WeltaRia.Glass.Direction.Horizontal_Away, GothicPattern, oGlass, interiorGlass, internalGlass, JoineryI)
                                                AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                            Catch ex3 As Exception
                                                AddPatternLimitation(oGlass, "Could not draw gothic in both directions")
                                            End Try
                                        End Try
                                    End Try
                            End Select
                        End If

                        ' As for arch-topped shapes, an empty bar records "Bar not drawn" but is
                        ' still added with the rest.
                        If IsNothing(GothicBars) = False Then
                            For Each bar In GothicBars
                                If bar.GrilleBarSegments.Count = 0 Then
                                    AddPatternLimitation(oGlass, "Bar not drawn")
                                End If
                            Next
                        End If

                        If IsNothing(GothicBars) = False Then AdjGrilleBars.AddRange(GothicBars)

                    End If
                Next
            Case WindowTypes.Rectangle
        End Select

        ' TDL glass is generated from every bar collected so far, including lower bars, stems and
        ' arches, using the two configured TDL offsets.
        If JoineryI.TDLSettings.HasTDLGlass Then
            addHorizBarGlass = oGlass.GenerateTDLGlass(AdjGrilleBars, JoineryI.TDLSettings.TDLGlassOffsetfromGlass, JoineryI.TDLSettings.TDLGlassOffsetfromCLGrille)
        End If

        ' Only here do this pane's bars reach the shared GrilleBars list; everything before this
        ' point worked on AdjGrilleBars.
        GrilleBars.AddRange(AdjGrilleBars)

        ' SetSpecifyValues runs only after all of this pane's bars have been added.
        SetSpecifyValues(oGlass)

        hasSurround = UnitHasSurround(JoineryI)
        ' Surround bars are added only when the pane got at least one other bar. Without a
        ' surround, SurrPts is still the empty list created near the start.
        If hasSurround AndAlso AdjGrilleBars.Count > 0 Then
            GrilleBars.AddRange(SurrPts)
        End If
    End Sub
#End Region
End Class
