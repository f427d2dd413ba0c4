' Geometry helpers for the GP15 grille pattern that turn a pane's glass or daylight-opening
' outline, the window's frame dimensions and the joinery offsets into a springline bar position,
' an opening height and a solid hub size. GetSprBarYLoc is the main calculation: it gets the
' offset opening's start and size from GetDOWidth and GetDOHeight, reads the frame radius and axis
' dimensions, and derives the bar's Y position relative to window.StartY. GetDOWidth builds
' compensated segments from the pane outline and returns its start and width through ByRef
' arguments. The other two helpers also return their results through ByRef arguments. Besides
' their arguments, the methods read the class-level window and Grilleapp objects, and
' GetSprBarYLoc uses window and its oWindow argument side by side.
Imports ZALDETIA.ClassLibrary
Imports WeltaRia.Interface

Partial Public Class GP15
    Inherits clsGrillePattern

#Region "Public Functions"


#Region "Calculation Subs"


#Region "SubRoutine - Calculation Helpers"

    ''' <summary>
    ''' Returns the springline bar's Y position as an offset from window.StartY, centred on the bar
    ''' except for ellipses. It first finds SprBarStartX, the Y where the curve begins. For
    ''' rectangle windows it may move the bar to an even division of the height. For curved shapes
    ''' it may reduce the value when the rows below, scaled by the joinery multiplier, would be
    ''' taller than the rows in the radius. numhigh is the row count below the bar and is used as a
    ''' divisor.
    ''' </summary>
    Private Function GetSprBarYLoc(ByVal oGlass As Glass, ByVal oWindow As AWindow, ByRef joineryI As JoineryInfo, ByVal numhigh As Single) As Single
        Dim WinWidth As Single
        Dim OffSet As Single
        Dim LSWidthOffset As Single
        Dim SprBarStartX As Single
        Dim FacingFound As FacingTypes = FacingTypes.Combined
        Dim shape As WindowTypes
        Dim FirstX1, FirstY1 As Single

        Dim SprBarDepth, lightspeedsquareradius, lightspeedsquareheight As Single
        Dim WinFrameWidth As Single
        Dim PaneStartY, RadiusBarCount, Height, GlassTop As Single
        Dim areaterms As Single
        Dim jlongestline As LineSegment

        Dim jpslopetangle, tmpos As Single

        ' shape, set by GetGlassShape, chooses the branches below; oGlass.GlassShape is consulted
        ' separately inside the eyebrow branch.
        GetGlassShape(oGlass, shape, FacingFound)

        OffSet = joineryI.LightSpeedHeightOffset
        LSWidthOffset = joineryI.LightSpeedWidthOffset
        'pull glass height by taking glass startY + height
        GlassTop = oGlass.DOStartY + oGlass.DOHeight
        ' GetDOWidth hands back FirstX1 and WinWidth through ByRef arguments, and GetDOHeight does
        ' the same for FirstY1 and Height; these are the base for every position below.
        GetDOWidth(oGlass, oWindow, FirstX1, WinWidth, joineryI)
        GetDOHeight(oGlass, oWindow, FirstY1, Height, joineryI)

        ' WinFrameWidth starts as the frame radius shifted by the gap between the glass top and
        ' the window height; for eyebrow shapes the segment loop below replaces it with an arc's
        ' own radius.
        If Not window.Dimensions("Frame Radius") Is Nothing Then
            WinFrameWidth = window.Dimensions("Frame Radius").Value - window.Height + GlassTop
        End If
        ' jpslopetangle starts from the frame short side only with the lower rectangle pattern;
        ' the ellipse case below adds it to window.StartY, so otherwise it adds 0.
        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
            If Not window.Dimensions("Frame Short Side") Is Nothing Then
                jpslopetangle = window.Dimensions("Frame Short Side").Value
            End If
        End If

        Dim SprBarCount As Single
        Dim RectBarCount As Integer
        Dim diff As Single
        SprBarCount = numhigh

        ' Only eyebrow shapes inspect segments, taking the arc radius and the vertical side lines
        ' from the pane outline.
        Select Case shape
            Case WindowTypes.Eyebrow, WindowTypes.HalfEyebrow

                Dim pglassjoinerysegs As SegmentList = oGlass.DOSegments
                ' Division from the glass edge uses the glass outline, otherwise the
                ' daylight-opening outline.
                If joineryI.DivisionStartPoint = DivisionStartPointEnum.Glass Then
                    pglassjoinerysegs = oGlass.GlassSegments
                End If

                Select Case oGlass.GlassShape
                    'incase of curve paritals don't moving from Do or glass points
                    Case WindowTypes.Eyebrow
                        ' A full eyebrow pane is rebuilt by GetCutLengthGlass with the LightSpeed
                        ' offsets as coping offsets, so the radius and sides below come from that
                        ' cut outline; if it yields no glass the earlier list stays.
                        Dim jbaseglasscutinfo As New baseGrilleStructure
                        jbaseglasscutinfo.DrawToCutLength = True
                        jbaseglasscutinfo.DrawGrilleBars = True
                        jbaseglasscutinfo.BarThickness = 0.5
                        jbaseglasscutinfo.CopingStartPoint = DivisionStartPointEnum.Glass
                        jbaseglasscutinfo.CopingOffsetHead = joineryI.LightSpeedHeightOffset
                        jbaseglasscutinfo.CopingOffsetSill = joineryI.LightSpeedHeightOffset
                        jbaseglasscutinfo.CopingOffsetSide = joineryI.LightSpeedWidthOffset
                        GetCutLengthGlass(oGlass, jbaseglasscutinfo)
                        If Not IsNothing(jbaseglasscutinfo.Glass) Then
                            pglassjoinerysegs = jbaseglasscutinfo.Glass.DOSegments
                        End If
                End Select

                Dim jgseg As ISegment
                Dim jgsegeyebrow As RadiusSegment
                Dim jgline As LineSegment

                ' Each radius segment overwrites WinFrameWidth, so with several arcs the last one
                ' counts.
                For Each jgseg In pglassjoinerysegs
                    If jgseg.SegmentType = SegmentTypes.Radius Then
                        jgsegeyebrow = jgseg
                        WinFrameWidth = jgsegeyebrow.Radius
                    ElseIf jgseg.SegmentType = SegmentTypes.Line Then
                        jgline = jgseg

                        ' A line counts as vertical when its angle, rounded to 4 and then 3
                        ' decimals, equals π/2 or 3π/2 rounded the same way (about 1.571 or
                        ' 4.712). Among those lines, the test keeps the shortest one in
                        ' jlongestline.
                        If Math.Round(Math.Round(GetAngle(jgline), 4), 3) = Math.Round(Math.Round(Math.PI / 2, 4), 3) Or Math.Round(Math.Round(GetAngle(jgline), 4), 3) = Math.Round(Math.Round(Math.PI * 1.5, 4), 3) Then
                            If IsNothing(jlongestline) Then jlongestline = jgline
                            If jgline.Length < jlongestline.Length Then
                                jlongestline = jgline
                            End If
                        End If
                    End If
                Next jgseg

                ' This fallback applies only when the glass itself is a Rectangle and no arc was
                ' found: half the opening width plus the height offset, e.g. width 40 and offset
                ' 0.5 give 20.5.
                If WinFrameWidth = 0 And oGlass.GlassShape = WindowTypes.Rectangle Then
                    WinFrameWidth = WinWidth / 2 + OffSet
                End If
        End Select

        ' XA/YA are preferred and X-Axis/Y-Axis are read only when XA is missing; the matching Y
        ' dimension must then exist, since its Value is read without a check.
        If Not oWindow.Dimensions("Frame XA") Is Nothing Then
            lightspeedsquareradius = oWindow.Dimensions("Frame XA").Value
            lightspeedsquareheight = oWindow.Dimensions("Frame YA").Value
        ElseIf Not oWindow.Dimensions("Frame X-Axis") Is Nothing Then
            lightspeedsquareradius = oWindow.Dimensions("Frame X-Axis").Value
            lightspeedsquareheight = oWindow.Dimensions("Frame Y-Axis").Value
        End If

        '' to decide if grill continued to SFrame
        Select Case shape
            ' The arc of radius R' = WinFrameWidth - OffSet has its centre R' from the edge
            ' FirstY1 + Height and is cut at half the opening width. Example: R' 50, width 60,
            ' edge 100, bar 1 gives Sqrt(2500 - 900) - (50 - 100) - 1 = 89. A vertical side line,
            ' when found, replaces this with its EndY less one bar.
            Case WindowTypes.Eyebrow
                SprBarStartX = Math.Sqrt((WinFrameWidth - OffSet) ^ 2 - (WinWidth / 2) ^ 2) - (WinFrameWidth - OffSet - (FirstY1 + Height)) - Grilleapp.BarThickness
                If Not IsNothing(jlongestline) Then
                    SprBarStartX = jlongestline.EndY - Grilleapp.BarThickness
                End If

            ' Ellipses take window.StartY plus the short side held in jpslopetangle, which is 0
            ' unless the lower rectangle pattern set it.
            Case WindowTypes.Ellipse, WindowTypes.Half_Ellipse
                SprBarStartX = window.StartY + jpslopetangle

            ' D = window.Width + XA - (FirstX1 - window.StartX) is the horizontal distance from
            ' FirstX1 to window.StartX + window.Width + XA. When R' is shorter than D, only the
            ' axis drop and one bar are applied. Otherwise the rise Sqrt(|R'² - D²|) is added. A
            ' side line found above wins, using its larger Y end.
            Case WindowTypes.HalfEyebrow
                If WinFrameWidth - OffSet < window.Width + lightspeedsquareradius - (FirstX1 - window.StartX) Then
                    SprBarStartX = window.StartY + 0 - lightspeedsquareheight - Grilleapp.BarThickness
                Else
                    SprBarStartX = window.StartY + Math.Sqrt(Math.Abs((WinFrameWidth - OffSet) ^ 2 - (window.Width + lightspeedsquareradius - (FirstX1 - window.StartX)) ^ 2)) - lightspeedsquareheight - Grilleapp.BarThickness
                End If

                If Not IsNothing(jlongestline) Then
                    If jlongestline.EndY > jlongestline.StartY Then
                        SprBarStartX = jlongestline.EndY - Grilleapp.BarThickness
                    Else
                        SprBarStartX = jlongestline.StartY - Grilleapp.BarThickness
                    End If
                End If

        End Select

        ' Converts the absolute start into an offset from window.StartY, plus half a bar outside
        ' ellipses so it marks the bar centre; shapes with no branch above still have SprBarStartX
        ' 0, giving BarThickness / 2 - window.StartY.
        If shape = WindowTypes.Ellipse Or shape = WindowTypes.Half_Ellipse Then
            jpslopetangle = SprBarStartX - window.StartY
        Else
            jpslopetangle = SprBarStartX + Grilleapp.BarThickness / 2 - window.StartY
        End If

        ' For rectangle windows, a visible option containing Perim lowers the value by the
        ' sunburst outside radius drop before the midpoint test.
        If window.WindowType = WindowTypes.Rectangle Then

            If Not oGlass.Questions("Additional Rectangle Options") Is Nothing AndAlso oGlass.Questions("Additional Rectangle Options").Visible AndAlso InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                jpslopetangle = jpslopetangle - joineryI.RectangleAppliedasSunburst_OutSideRadiusDrop
            End If            'position it from the dlostarty

            ' When the bar sits in the first half of the opening, the height is split into Number
            ' High + Number of Radius Bars + 1 equal spaces (one fewer with Perim). The bar goes
            ' after Number High of them. Example: Height 40, Number High 2 and one radius bar give
            ' 4 spaces of 10, so the bar sits 20 past FirstY1; with Perim there are 3 spaces and
            ' it sits at 26.67. CInt rounds halves to even.
            If jpslopetangle < FirstY1 + Height / 2 - window.StartY Then
                RectBarCount = CInt(oGlass.Questions("Number High").CurrentFloatValue)
                RectBarCount = RectBarCount + CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue)
                RectBarCount = RectBarCount + 1
                If Not oGlass.Questions("Additional Rectangle Options") Is Nothing AndAlso oGlass.Questions("Additional Rectangle Options").Visible AndAlso InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                    RectBarCount = RectBarCount - 1
                End If

                diff = Height / RectBarCount
                jpslopetangle = diff * oGlass.Questions("Number High").CurrentFloatValue + FirstY1 - window.StartY
            End If
        End If

        Dim phgdiff As Single
        PaneStartY = FirstY1
        ' tmpos is the clear height of each of the SprBarCount rows between the pane start and
        ' SprBarStartX, after the SprBarCount - 1 bars between them: start 30, pane 0, 3 rows, bar
        ' 1 gives (30 - 2) / 3 = 9.33.
        tmpos = (SprBarStartX - PaneStartY - (SprBarCount - 1) * Grilleapp.BarThickness) / SprBarCount

        ' areaterms is the joinery ratio between a radius row and a lower row; for other shapes it
        ' stays 0, and the next block does not run for them.
        Select Case shape
            Case WindowTypes.Eyebrow, WindowTypes.HalfEyebrow
                areaterms = joineryI.EyebrowMultiplier
            Case WindowTypes.Ellipse, WindowTypes.Half_Ellipse
                areaterms = joineryI.EllipseMultiplier
        End Select

        Select Case shape

            Case WindowTypes.Eyebrow, WindowTypes.HalfEyebrow, WindowTypes.Ellipse, WindowTypes.Half_Ellipse
                ' Rectangle windows were handled above and skip this. SprBarDepth is the clear
                ' height of each of the RadiusBarCount + 1 rows between SprBarStartX and the far
                ' edge of the opening.
                If window.WindowType <> WindowTypes.Rectangle Then
                    'check the row in radius just before the a.r bar
                    RadiusBarCount = CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue)
                    SprBarDepth = (window.StartY + FirstY1 + Height - SprBarStartX - Grilleapp.BarThickness - Grilleapp.BarThickness * RadiusBarCount) / (RadiusBarCount + 1)
                    ' If a lower row scaled by areaterms would exceed a radius row, the rows are
                    ' resized. The whole height then holds SprBarCount rows of tmpos,
                    ' RadiusBarCount + 1 rows of areaterms × tmpos, and the bars between them.
                    ' Example: Height 60, 2 rows, 1 radius bar, bar 1, multiplier 1 gives tmpos 57
                    ' / 4 = 14.25 and phgdiff 30 past FirstY1. The result only moves to the
                    ' smaller value.
                    If tmpos * areaterms > SprBarDepth Then
                        SprBarStartX = FirstY1 + Height
                        tmpos = (Height - (SprBarCount + RadiusBarCount) * Grilleapp.BarThickness) / (SprBarCount + (RadiusBarCount + 1) * areaterms)
                        phgdiff = (FirstY1 + tmpos * SprBarCount + Grilleapp.BarThickness * (SprBarCount - 1) + Grilleapp.BarThickness / 2 - window.StartY)
                        If phgdiff < jpslopetangle Then jpslopetangle = phgdiff
                    End If
                End If


        End Select

        GetSprBarYLoc = jpslopetangle
    End Function

    ''' <summary>
    ''' Returns through DLOHeight the straight-leg height of the daylight opening; only half-round
    ''' and quarter-round panes change it, and other shapes keep oGlass.DOHeight.
    ''' </summary>
    Private Sub GetSpecifyDLOWidthHeight(ByVal oGlass As Glass, ByRef DLOHeight As Single)
        Dim Frame, MaterialT As Single
        Dim JoineryType As JoineryInfo

        JoineryType = GetJoineryTypeForPattern(oGlass)
        MaterialT = Grilleapp.BarThickness

        ' Frame is used only by the quarter-round case; without a radius point offset it is read
        ' from the short side for arch windows, and otherwise stays 0.
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            Frame = window.Dimensions("Frame Radius Point Offset").Value
        ElseIf (window.WindowType = WindowTypes.Arch Or window.WindowType = WindowTypes.Quarter_Arch) AndAlso Not window.Dimensions("Frame Short Side") Is Nothing Then
            Frame = window.Dimensions("Frame Short Side").Value
        End If


        DLOHeight = oGlass.DOHeight

        Select Case oGlass.GlassShape
            Case WindowTypes.Ellipse
                'No specific condition for Ellipse

            Case WindowTypes.Eyebrow
                'No specific condition for  eyebrow 

            Case WindowTypes.Lancet
                'No specific condition for Lancet
            Case WindowTypes.Half_Round
                ' A half round rises half its width, so that is removed and the springline bar
                ' offset added: DOHeight 30 and DOWidth 40 give 10 plus the offset.
                DLOHeight = DLOHeight - oGlass.DOWidth / 2
                DLOHeight = DLOHeight + JoineryType.SpringlineBarOffset
            Case WindowTypes.Half_Ellipse
                'No specific condition for half ellipse
            Case WindowTypes.HalfEyebrow
                'No specific condition for half eyebrow
            Case WindowTypes.Quarter_Round
                ' Quarter round: the height runs from DOStartY to window.StartY + window.Height -
                ' window.Width + Frame, plus the springline bar offset.
                DLOHeight = window.StartY + window.Height - window.Width + Frame - oGlass.DOStartY + JoineryType.SpringlineBarOffset
        End Select

    End Sub

    ''' <summary>
    ''' Returns the solid hub size, using the window's type when the glass is Combined. With a
    ''' radius set, the hub is a circle cut at SolidHubOffsetFromDO (and, for quarter shapes,
    ''' SolidHubXOffsetFromDO). Otherwise width and height are copied from the settings.
    ''' </summary>
    Private Sub GetStandardSpecifyHubWidthHeight(ByVal oGlass As Glass, ByRef JoineryT As JoineryInfo, ByRef SHWidth As Single, ByRef SHHeight As Single)
        'SHHeight and the SH WIdth is the returning variables A and B in my notes
        Dim tmpshape As WindowTypes
        If oGlass.GlassShape = WindowTypes.Combined Then
            tmpshape = window.WindowType
        Else
            tmpshape = oGlass.GlassShape
        End If
        'case for circular base solid huds
        If JoineryT.SolidhubSettings.SolidHubRadius > 0 Then
            Select Case tmpshape
                ' For symmetric shapes the hub is the part of the circle beyond a chord at the
                ' offset: radius 5 and offset 3 give height 2 and chord width 2·Sqrt(25 - 9) = 8.
                ' An offset larger than the radius makes Math.Sqrt return NaN.
                Case WindowTypes.Arch, WindowTypes.Half_Round, WindowTypes.Eyebrow, WindowTypes.Rose, WindowTypes.Rectangle_Dome, WindowTypes.Ellipse, WindowTypes.Gothic, WindowTypes.Lancet
                    SHHeight = JoineryT.SolidhubSettings.SolidHubRadius - JoineryT.SolidhubSettings.SolidHubOffsetFromDO
                    SHWidth = 2 * Math.Sqrt(JoineryT.SolidhubSettings.SolidHubRadius ^ 2 - JoineryT.SolidhubSettings.SolidHubOffsetFromDO ^ 2)
                ' Quarter shapes cut the circle on two sides. Height is the rise at the X offset
                ' less the Y offset, and width is the run at the Y offset less the X offset.
                ' Radius 5, Y offset 3 and X offset 0 give height 2 and width 4.
                Case WindowTypes.Quarter_Arch, WindowTypes.Quarter_Round, WindowTypes.HalfEyebrow, WindowTypes.Half_Rose, WindowTypes.Round_Trapezoid, WindowTypes.Half_Ellipse
                    SHHeight = Math.Sqrt(JoineryT.SolidhubSettings.SolidHubRadius ^ 2 - JoineryT.SolidhubSettings.SolidHubXOffsetFromDO ^ 2) - JoineryT.SolidhubSettings.SolidHubOffsetFromDO
                    SHWidth = Math.Sqrt(JoineryT.SolidhubSettings.SolidHubRadius ^ 2 - JoineryT.SolidhubSettings.SolidHubOffsetFromDO ^ 2) - JoineryT.SolidhubSettings.SolidHubXOffsetFromDO

                ' These shapes leave both ByRef values as the caller passed them, and circles,
                ' ovals and round tops set only the width to the diameter; shapes not listed
                ' change nothing.
                Case WindowTypes.Rake_Left, WindowTypes.Octagonal, WindowTypes.Triangle
                Case WindowTypes.Circle, WindowTypes.Oval, WindowTypes.Round_Top
                    SHWidth = 2 * JoineryT.SolidhubSettings.SolidHubRadius
            End Select
        Else
            SHWidth = JoineryT.SolidhubSettings.SolidHubWidth
            SHHeight = JoineryT.SolidhubSettings.SolidHubHeight
        End If
    End Sub

    ''' <summary>
    ''' Finds the start X and width of the pane opening after the LightSpeed offsets, handed back
    ''' through DOStartX and DOWidth. It measures the glass or daylight opening against the window,
    ''' works out a shape-specific inset start and width, and builds compensated segments. The
    ''' values finally written come from the first of those segments.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartX As Single, ByRef DOWidth As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim topdiff, cDOWidth, Frame, LSWidthO, LSHeightO, WINLSHCO, extraOffsetSill As Single
        Dim Dim_CompSettings As New CompSettings
        Dim DiffGlassHC, DiffGlassWC As Single
        Dim cAPoints As CompSegment()
        Dim rangle1 As Single
        Dim tmpline As LineSegment
        Dim pitchangle As Single
        Dim cApointsL As CompSegment
        Dim offx, w As Single

        ' Frame holds the radius point offset, or else the short side; the arch-type cases use it
        ' as the vertical position of the arc centre.
        If Not owindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
            Frame = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not owindow.Dimensions("Frame Short Side") Is Nothing Then
            Frame = owindow.Dimensions("Frame Short Side").Value
        End If

        If Not owindow.Dimensions("Frame XA") Is Nothing Then
            WINLSHCO = owindow.Dimensions("Frame XA").Value
            extraOffsetSill = owindow.Dimensions("Frame YA").Value
        ElseIf Not owindow.Dimensions("Frame X-Axis") Is Nothing Then
            WINLSHCO = owindow.Dimensions("Frame X-Axis").Value
            extraOffsetSill = owindow.Dimensions("Frame Y-Axis").Value
        End If

        ' Math.Tan and Math.Sin take radians; if this dimension is missing pitchangle stays 0 and
        ' the angled cases divide by zero, giving infinity or NaN.
        If Not owindow.Dimensions("Frame Pitch Angle") Is Nothing Then
            pitchangle = owindow.Dimensions("Frame Pitch Angle").Value
        End If
        Dim topSegs As SegmentList

        ' DiffGlassWC and DiffGlassHC are the opening's offsets from the window start, taken from
        ' the DO or the glass edge to match the division start point.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            DiffGlassWC = oGlass.DOStartX - owindow.StartX
            DiffGlassHC = oGlass.DOStartY - owindow.StartY
        Else
            DiffGlassWC = oGlass.StartX - owindow.StartX
            DiffGlassHC = oGlass.StartY - owindow.StartY
        End If

        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            cDOWidth = oGlass.DOWidth
            topdiff = oGlass.DOHeight
            topSegs = oGlass.DOSegments

        Else
            cDOWidth = oGlass.Width
            topdiff = oGlass.Height
            topSegs = oGlass.GlassSegments
        End If

        LSWidthO = JoineryI.LightSpeedWidthOffset
        LSHeightO = JoineryI.LightSpeedHeightOffset

        Dim cAComps As CompSegment()

        Dim_CompSettings.HeadO = -LSHeightO
        Dim_CompSettings.SideO = -LSWidthO
        Dim_CompSettings.SillO = -LSHeightO


        ' Compensated segments exist only when the outline does; otherwise cAComps stays Nothing,
        ' Angle_Children falls back to the plain side offset, and the final start and width are 0.
        If Not IsNothing(topSegs) Then
            cAPoints = GetCompSegments(topSegs, oGlass.GlassShape, oGlass.GlassFacing)
            cAComps = CalcCompLengths(cAPoints, Dim_CompSettings)


        End If

        Select Case oGlass.GlassShape
            Case WindowTypes.Trapezoid

                If owindow.Facing = FacingTypes.Crown_Out Then '

                    ' Crown-out trapezoids move the start by h/tan(p) + h/sin(p): h = 1 at p = π/4
                    ' adds 1 + 1.414 = 2.414.
                    DOStartX = DiffGlassWC + LSHeightO / Math.Tan(pitchangle) + LSHeightO / Math.Sin(pitchangle)
                Else
                    DOStartX = DiffGlassWC + LSWidthO
                End If
            Case WindowTypes.Octagonal
                DOStartX = DiffGlassWC + LSHeightO / Math.Tan(pitchangle) + LSWidthO / Math.Sin(pitchangle)
            Case WindowTypes.Triangle

                DOStartX = DiffGlassWC + LSHeightO / Math.Tan(pitchangle) + LSHeightO / Math.Sin(pitchangle)
            ' rangle1 is the arc radius less the height offset, with the centre at Frame. The half
            ' chord at height DiffGlassHC + LSHeightO is Sqrt(r² - (that - Frame)²), so the start
            ' sits that far left of the window middle. For example, r 20 at 12 from the centre
            ' gives a half chord of 16.
            Case WindowTypes.Arch
                'for the arch like curve 
                rangle1 = DiffGlassHC - Frame + topdiff - LSHeightO
                DOStartX = owindow.Width / 2 - Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2)

                ' For doors, oGlass.DOStartY is also subtracted from both heights.
                If JoineryI.Door Then
                    'We have to do a different defintion in case of the DO Height intercepts the curve
                    rangle1 = DiffGlassHC - oGlass.DOStartY - Frame + topdiff - LSHeightO
                    DOStartX = owindow.Width / 2 - Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC - oGlass.DOStartY + LSHeightO - Frame) ^ 2)
                End If


            Case WindowTypes.Quarter_Arch
                'Adding support for not crown out special case

                If owindow.Facing = FacingTypes.Crown_Out Then '
                    ' Crown-out quarter arch: the radius is the distance from the glass corner to
                    ' the centre at (window.Width - Frame, Frame), less the height offset; the
                    ' start is that centre X minus the half chord at the offset height.
                    rangle1 = System.Math.Sqrt((owindow.Width - DiffGlassWC - Frame) ^ 2 + (DiffGlassHC - Frame) ^ 2) - LSHeightO
                    DOStartX = owindow.Width - Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC - Frame + LSHeightO) ^ 2) - Frame
                Else
                    rangle1 = System.Math.Sqrt((DiffGlassWC + cDOWidth - Frame) ^ 2 + (DiffGlassHC - Frame) ^ 2) - LSHeightO
                    DOStartX = DiffGlassWC + LSWidthO
                End If

            Case WindowTypes.Rose
                ' Rose places the centre FRAME RADIUS - window.Height from the window start and
                ' reads that dimension without a Nothing check, as Round_Trapezoid does with Frame
                ' Minor Radius, so they must exist for such panes.
                rangle1 = owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + DiffGlassHC + topdiff - LSHeightO
                DOStartX = owindow.Width / 2 - Math.Sqrt(rangle1 ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + DiffGlassHC + LSHeightO) ^ 2)

            Case WindowTypes.Half_Rose
                If owindow.Facing = FacingTypes.Crown_Out Then
                    rangle1 = System.Math.Sqrt((WINLSHCO + owindow.Width - DiffGlassWC) ^ 2 + (extraOffsetSill + DiffGlassHC) ^ 2) - LSHeightO
                    DOStartX = owindow.Width + WINLSHCO - Math.Sqrt(rangle1 ^ 2 - (extraOffsetSill + DiffGlassHC + LSHeightO) ^ 2)
                Else
                    rangle1 = System.Math.Sqrt((WINLSHCO + DiffGlassWC + cDOWidth) ^ 2 + (extraOffsetSill + DiffGlassHC) ^ 2) - LSHeightO
                    DOStartX = DiffGlassWC + LSWidthO
                End If

            Case WindowTypes.Rectangle_Dome
                ' Uses And, so both lookups run; with Frame Radius and no minor radius the dome is
                ' treated like an arch centred Frame Radius from the start, otherwise the Frame
                ' Minor Radius circle is used.
                If Not owindow.Dimensions("Frame Radius") Is Nothing And owindow.Dimensions("Frame Minor Radius") Is Nothing Then
                    rangle1 = DiffGlassHC - Frame + topdiff - LSHeightO
                    DOStartX = owindow.Dimensions("Frame Radius").Value - Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2)
                Else
                    rangle1 = System.Math.Sqrt((DiffGlassHC - Frame) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - DiffGlassWC) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Math.Sqrt((rangle1 - LSHeightO) ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2)
                End If

            Case WindowTypes.Round_Trapezoid
                If owindow.Facing = FacingTypes.Crown_Out Then '
                    rangle1 = System.Math.Sqrt((DiffGlassHC - Frame) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - DiffGlassWC) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Math.Sqrt((rangle1 - LSHeightO) ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2)
                Else
                    rangle1 = System.Math.Sqrt((DiffGlassHC - Frame) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - owindow.Width + DiffGlassWC + cDOWidth) ^ 2)
                    DOStartX = DiffGlassWC + LSWidthO
                End If

            Case WindowTypes.Gothic
                ' Gothic: each arc centre is shifted WINLSHCO past the middle and extraOffsetSill
                ' vertically; the width below is twice the half chord less that shift.
                rangle1 = System.Math.Sqrt(WINLSHCO ^ 2 + (extraOffsetSill + (DiffGlassHC + topdiff)) ^ 2) - LSHeightO
                DOStartX = owindow.Width / 2 + WINLSHCO - Math.Sqrt(rangle1 ^ 2 - (extraOffsetSill + DiffGlassHC + LSHeightO) ^ 2)

            Case WindowTypes.Angle_30
                ' Angle_30 divides the height offset by cos 30°, about 0.866, so an offset of 1
                ' moves the start by 1.155 and takes 2.309 off the width below.
                DOStartX = DiffGlassWC + LSHeightO / Math.Cos(Math.PI / 6)
            Case WindowTypes.Angle_45
                DOStartX = DiffGlassWC + LSHeightO / Math.Tan(pitchangle) + LSWidthO / Math.Sin(pitchangle)
            Case WindowTypes.Angle_Children
                If Not IsNothing(cAComps) Then

                    ' Despite their names, these hold the bounding box of the compensated line
                    ' segments. SHHeight and SHWidth keep the smallest start X and Y, and SBWidth
                    ' and SBHeight the largest end X and Y. They are seeded with ±999, so
                    ' coordinates must lie within that range. The start becomes the smallest start
                    ' X and the width the spread to the largest end X.
                    Dim SHHeight, SHWidth, SBWidth, SBHeight As Single
                    SHHeight = 999
                    SHWidth = 999
                    SBWidth = -999
                    SBHeight = -999
                    For Each cApointsL In cAComps
                        If Not IsNothing(cApointsL.LineSeg) Then
                            tmpline = New LineSegment(cApointsL.StartPoint.X, cApointsL.StartPoint.Y, cApointsL.EndPoint.X, cApointsL.EndPoint.Y)
                            If tmpline.StartX < SHHeight Then SHHeight = tmpline.StartX
                            If tmpline.StartY < SHWidth Then SHWidth = tmpline.StartY
                            If tmpline.EndX > SBWidth Then SBWidth = tmpline.EndX
                            If tmpline.EndY > SBHeight Then SBHeight = tmpline.EndY
                        End If

                    Next cApointsL
                    Dim cW, cH As Single
                    cW = SBWidth - SHHeight
                    cH = SBHeight - SHWidth
                    DOStartX = SHHeight
                    DOWidth = cW

                Else
                    DOStartX = DiffGlassWC + LSWidthO
                End If
            ' Other shapes inset the start by the side offset and the width by twice it: width 30
            ' with offset 0.5 gives 29.
            Case Else
                DOStartX = DiffGlassWC + LSWidthO
        End Select '

        Select Case oGlass.GlassShape
            Case WindowTypes.Trapezoid
                ' The trapezoid width loses the slope inset on one side and the plain side offset
                ' on the other, whatever the facing.
                DOWidth = cDOWidth - LSHeightO / Math.Tan(pitchangle) - LSHeightO / Math.Sin(pitchangle) - LSWidthO
            Case WindowTypes.Octagonal
                DOWidth = cDOWidth - 2 * LSHeightO / Math.Tan(pitchangle) - 2 * LSWidthO / Math.Sin(pitchangle)
            Case WindowTypes.Triangle
                DOWidth = cDOWidth - 2 * LSHeightO / Math.Tan(pitchangle) - 2 * LSWidthO / Math.Sin(pitchangle)
            Case WindowTypes.Arch

                ' rangle1 still holds the value set in the start Select above, so this Select must
                ' run after it.
                DOWidth = 2 * Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2)

                If JoineryI.Door Then
                    'We have to do a different defintion in case of the DO Height intercepts the curve
                    DOWidth = 2 * Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC - oGlass.DOStartY + LSHeightO - Frame) ^ 2)
                End If


            Case WindowTypes.Quarter_Arch
                If owindow.Facing = FacingTypes.Crown_Out Then '
                    DOWidth = System.Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC - Frame + LSHeightO) ^ 2) + Frame - (owindow.Width - (DiffGlassWC + cDOWidth) + LSWidthO)
                Else
                    DOWidth = System.Math.Sqrt(rangle1 ^ 2 - (DiffGlassHC + LSWidthO - Frame) ^ 2) - DOStartX + Frame
                End If

            Case WindowTypes.Rose
                DOWidth = 2 * Math.Sqrt(rangle1 ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + DiffGlassHC + LSHeightO) ^ 2)

            Case WindowTypes.Half_Rose

                If owindow.Facing = FacingTypes.Crown_Out Then
                    DOWidth = owindow.Width - DOStartX - (owindow.Width - DiffGlassWC - cDOWidth) - LSWidthO
                Else
                    DOWidth = System.Math.Sqrt(rangle1 ^ 2 - (extraOffsetSill + DiffGlassHC + LSHeightO) ^ 2) - WINLSHCO - DOStartX
                End If

            Case WindowTypes.Rectangle_Dome
                ' The dome is symmetric, so the width is what remains after the start inset on
                ' both sides.
                DOWidth = owindow.Width - DOStartX * 2
            Case WindowTypes.Round_Trapezoid
                If owindow.Facing = FacingTypes.Crown_Out Then '
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + System.Math.Sqrt((rangle1 - LSHeightO) ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2) - (owindow.Width - (DiffGlassWC + cDOWidth) + LSWidthO)
                Else
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + System.Math.Sqrt((rangle1 - LSHeightO) ^ 2 - (DiffGlassHC + LSHeightO - Frame) ^ 2) - (DiffGlassWC + LSWidthO)
                End If

            Case WindowTypes.Gothic
                DOWidth = 2 * (System.Math.Sqrt(rangle1 ^ 2 - (extraOffsetSill + DiffGlassHC + LSHeightO) ^ 2) - WINLSHCO)

            Case WindowTypes.Angle_30
                DOWidth = cDOWidth - 2 * LSHeightO / Math.Cos(Math.PI / 6)
            Case WindowTypes.Angle_45
                DOWidth = cDOWidth - 2 * LSHeightO / Math.Tan(pitchangle) - 2 * LSWidthO / Math.Sin(pitchangle)
            ' Angle_Children already set DOWidth in the first Select when segments exist.
            Case WindowTypes.Angle_Children

            Case Else
                DOWidth = cDOWidth - 2 * LSWidthO
        End Select
        ' Converts the window-relative start to an absolute X.
        DOStartX = DOStartX + owindow.StartX

        ' The first compensated segment's OAStartX and OAWidth become the values handed back,
        ' replacing the shape results above; with no segments offx and w stay 0, so GetSprBarYLoc
        ' then receives a zero start and width.
        If Not IsNothing(cAComps) AndAlso cAComps.Length > 0 Then
            offx = cAComps(0).OAStartX
            w = cAComps(0).OAWidth
        End If

        DOStartX = offx
        DOWidth = w
    End Function

#End Region
#End Region

#End Region

End Class
