Option Explicit On
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Extentions
Imports WeltaRia.ClassLibrary
Imports System.Drawing.Imaging
Imports ZALDETIA.RenderControl
Partial Public Class GP12
    Inherits clsGrillePattern


#Region "Variables"

#End Region

#Region "Functions"


    ''' <summary>
    ''' Sets the grille questions so that the outer bars become border bars.
    ''' </summary>
    ''' <param name="oglass"></param>
    ''' <param name="Joinery"></param>
    ''' <remarks></remarks>
    Private Sub SetBorderGrid(ByVal oglass As Glass, ByRef Joinery As JoineryInfo)
        Dim bordersize As Single = Joinery.BorderSize
        Dim i As Integer
        Dim NumAddVis As Integer
        Dim NumAddWide As Integer
        ' The wide count comes back in NumAddVis and drives the vertical bars; the high count
        ' comes back in NumAddWide and drives the horizontal bars. Passing False stops a
        ' non-daylight specify type from zeroing either count.
        GetCSNumVis(oglass, NumAddVis, NumAddWide, JoineryI, False)
        Dim grilleq As Question

        For i = 1 To NumAddVis
            ' Vertical bars change only when there are at least three. With one or two, no
            ' question is touched.
            If NumAddVis >= 3 Then
                If i = 1 Or i = NumAddVis Then
                    grilleq = oglass.Questions("Vertical Specify " & i)
                    If Not IsNothing(grilleq) Then grilleq.CurrentFloatValue = bordersize
                    grilleq = oglass.Questions("Vertical Changed " & i)
                    If Not IsNothing(grilleq) Then grilleq.CurrentStringValue = "TRUE"
                Else
                    grilleq = oglass.Questions("Vertical Changed " & i)
                    If Not IsNothing(grilleq) Then grilleq.CurrentStringValue = "FALSE"
                End If
            End If
        Next

        For i = 1 To NumAddWide
            If (i = 1 Or i = NumAddWide) And NumAddWide >= 3 Then
                grilleq = oglass.Questions("Horizontal Specify " & i)
                If Not IsNothing(grilleq) Then grilleq.CurrentFloatValue = bordersize
                grilleq = oglass.Questions("Horizontal Changed " & i)
                If Not IsNothing(grilleq) Then grilleq.CurrentStringValue = "TRUE"
            Else
                grilleq = oglass.Questions("Horizontal Changed " & i)
                If Not IsNothing(grilleq) Then grilleq.CurrentStringValue = "FALSE"
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the number of visible bars in addition to the Perimeter bars (border bars)
    ''' </summary>
    ''' <param name="oglass"></param>
    ''' <param name="NumVisWide">Number Wide of visible bars</param>
    ''' <param name="NumVisHigh">Number High of visible bars</param>
    ''' <remarks>We don't take into account specify for the cs bars</remarks>
    Private Sub GetCSNumVis(ByVal oglass As Glass, ByRef NumVisWide As Integer, ByRef NumVisHigh As Integer, ByRef JoineryI As JoineryInfo, _
                            Optional ByVal AccountSpecify As Boolean = True)
        Dim grilleq As Question
        Dim type As String
        Dim gtype As String
        Dim spec As String
        Dim hcenterbar As Integer
        Dim numcircle As Integer
        Dim vertcenterbar As Boolean
        Dim oShape As WindowTypes

        If oglass.GlassShape = WindowTypes.wtNA Then
            oShape = window.WindowType
        Else
            oShape = oglass.GlassShape
        End If


        ' If either lookup throws, hcenterbar falls back to 1. numcircle stays 0 when the first
        ' lookup is the one that fails.
        Try
            'since the hub center and circular bars are located on the vertical centerline, the number of 
            'visible bars with the Wide Reference = Radius Start may be possible.
            'also for the radiant hub pattern we want to add the number of bars for the circle
            numcircle = oglass.Questions("Number of spokes").CurrentFloatValue
            hcenterbar = oglass.Questions("Number of Radius Bars").CurrentFloatValue
        Catch
            hcenterbar = 1
        End Try


        ' The float answers are converted to Integer by rounding, so 2.5 becomes 2.
        NumVisWide = oglass.Questions("Number Wide").CurrentFloatValue
        NumVisHigh = oglass.Questions("Number High").CurrentFloatValue
        'If we are a 2 wide pattern, we are being treated as a 3 wide pattern, turn off the inner hub bars
        If NumVisWide = 2 Then

            Select Case oShape
                Case WindowTypes.wtRoundTop
                    oShape = WindowTypes.wtRect
                Case WindowTypes.wtTrapezoid
                Case Else
            End Select
        End If


        ' type and gtype are set only for specify division types. Otherwise they match none of the
        ' named cases below, and with AccountSpecify both counts are zeroed.
        If InStr(oglass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            spec = oglass.Questions("Custom Specify Type").CurrentStringValue
            gtype = spec
            type = spec


            '---------------------------------------------------------------------
            'This is messy because we do not detect this condition well enough
            'We must make this a manual inclusion.
            '---------------------------------------------------------------------

            grilleq = oglass.Questions("Lower Rectangle Specify Type")
            ' When the lower-rectangle question is visible, the high count follows that type while
            ' the wide count still follows the custom type.
            If Not IsNothing(grilleq) AndAlso grilleq.Visible Then type = grilleq.CurrentAnswer.StringValue

        End If
        ' A missing Pattern Configuration question falls back to Standard, which takes no ladder
        ' or hub adjustment.
        Dim PatternConfig As String = "Standard"
        Try
            PatternConfig = oglass.Questions("Pattern Configuration").CurrentStringValue
        Catch
        End Try
        If oShape <> WindowTypes.wtRect Then

            Select Case PatternConfig
                Case "Ladder"

                    ' This uses the glass's own shape, not oShape. A glass whose shape is wtNA
                    ' therefore takes Case Else here even when the window is a round top.
                    Select Case oglass.GlassShape
                        Case WindowTypes.wtRoundTop
                            ' Example: 5 spokes and 2 radius bars give 4 + 4 = 8 on a round top.
                            ' Other shapes give 5 + 2 = 7.
                            NumVisWide = numcircle - 1 'number of the number of spokes off the vertical centerline is one less than the 
                            '                         'number ofthe number of the circular pattern spokes
                            NumVisWide += hcenterbar * 2
                        Case Else
                            NumVisWide = numcircle
                            NumVisWide += hcenterbar * 1
                    End Select
                    ' Ladder patterns already count the centre bar, so this skips the extra wide
                    ' bar added for Number_Of_Bars below.
                    vertcenterbar = True

                Case "Closed Hub", "Solid Hub", "Split Hub"
                    Select Case oglass.GlassShape
                        Case WindowTypes.wtRoundTop
                            If NumVisHigh <= 0 Then NumVisWide = 3
                    End Select
                Case Else
            End Select
            Select Case JoineryI.HorizontalDivisionReference
                Case HorizontalDivisionReference.NumberHigh_At_Center
                Case HorizontalDivisionReference.NumberHigh_At_Side
                    NumVisHigh += 1
                Case HorizontalDivisionReference.NumberHighByRectangle
                    'In order to find the number of sections (number high) we can add the total of the number of hub rectangles (hcenterbar - 1 * 2)
                    'and add 1 for the the normal bottom section
                    '    NumDOs = (cgrilleinfo.NumberHigh + (hcenterbar - 1) * 2 + 1)

                    'but we already have the number of rectangles so Total = number of rectangles (cgrilleinfo.NumHigh) + hcenterbar
                    NumVisHigh += (hcenterbar + 1)
                Case Else
            End Select
        End If

        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars And Not vertcenterbar Then

            NumVisWide += 1

        End If
        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then NumVisHigh += 1

        Select Case type
            Case "CL Coordinates from OS Unit"
            Case "CL Coordinates from OS Glass (Baseline)"

            Case "Daylight Opening", _
            "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                ' For daylight and continuous types a count above one gains one bar, so 3 becomes
                ' 4; a count of 1 stays 1.
                If NumVisHigh > 1 Then NumVisHigh += 1
            Case Else
                If AccountSpecify Then NumVisHigh = 0
        End Select

        Select Case gtype
            Case "CL Coordinates from OS Unit"
            Case "CL Coordinates from OS Glass (Baseline)"

            Case "Daylight Opening", _
            "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                If NumVisWide > 1 Then NumVisWide += 1
            Case Else
                If gtype = "Hub(s) Width" OrElse gtype = "Outside to Outside" Then
                    Select Case oglass.GlassShape
                        Case WindowTypes.wtRoundTop
                            ' The side bars run as diagonals and the centre bars stay on the
                            ' centreline, so only half are counted plus the centre. Example: 7
                            ' becomes 6, then 3, then 4.
                            NumVisWide -= 1
                            'left bars are on OS as diagonal lines, center bars on centerline
                            'floating center bar(s)
                            NumVisWide = CInt(GeneralMath.Round(NumVisWide / 2, 0, GeneralMath.RoundDirection.Nearest)) + 1
                        Case WindowTypes.wtTrapezoid
                        Case Else
                    End Select

                Else
                    If AccountSpecify Then NumVisWide = 0
                End If
        End Select

    End Sub


    ''' <summary>
    ''' This follows the same shape, ladder, hub and reference adjustments as GetCSNumVis but
    ''' without the specify-type rules, so the two counts differ for specify grilles.
    ''' </summary>
    Private Sub GetCSNumDOs(ByVal oglass As Glass, ByRef NumWide As Integer, ByRef NumHigh As Integer, ByRef Joineryi As JoineryInfo)
        Dim numcircle As Integer
        Dim hcenterbar As Integer
        Dim vertcenterbar As Boolean

        Dim oShape As WindowTypes

        If oglass.GlassShape = WindowTypes.wtNA Then
            oShape = window.WindowType
        Else
            oShape = oglass.GlassShape
        End If


        Try
            'since the hub center and circular bars are located on the vertical centerline, the number of 
            'visible bars with the Wide Reference = Radius Start may be possible.
            'also for the radiant hub pattern we want to add the number of bars for the circle
            numcircle = oglass.Questions("Number of spokes").CurrentFloatValue
            hcenterbar = oglass.Questions("Number of Radius Bars").CurrentFloatValue
        Catch
            hcenterbar = 1
        End Try
        NumWide = oglass.Questions("Number Wide").CurrentFloatValue
        NumHigh = oglass.Questions("Number High").CurrentFloatValue

        'If we are a 2 wide pattern, we are being treated as a 3 wide pattern, turn off the inner hub bars
        If NumWide = 2 Then

            Select Case oShape
                Case WindowTypes.wtRoundTop
                    oShape = WindowTypes.wtRect
                Case WindowTypes.wtTrapezoid
                Case Else
            End Select
        End If

        If oShape <> WindowTypes.wtRect Then
            ' This lookup has no fallback and fails if the question is absent.
            Select Case oglass.Questions("Pattern Configuration").CurrentStringValue
                Case "Ladder"
                    'since the hub center and circular bars are located on the vertical centerline, the number of 
                    'visible bars with the Wide Reference = Radius Start may be possible.
                    'also for the radiant hub pattern we want to add the number of bars for the circle
                    Select Case oglass.GlassShape
                        Case WindowTypes.wtRoundTop
                            NumWide = numcircle - 1
                            NumWide += hcenterbar * 2
                        Case Else
                            NumWide = numcircle
                            NumWide += hcenterbar * 1
                    End Select
                    vertcenterbar = True
                Case "Border"
                ' With no number high, any non-rectangular hub pattern is forced to three wide.
                ' Unlike GetCSNumVis, this is not limited to round tops.
                Case "Closed Hub", "Solid Hub", "Split Hub"
                    'We must make the vertical division reference (WideHighReference) = to the number of bars if there is only one
                    'area along the top of the round top.  Normal stuff (the default) will blow us up.
                    If NumHigh <= 0 Then
                        NumWide = 3
                    End If
                Case Else
            End Select
            Select Case Joineryi.HorizontalDivisionReference
                Case HorizontalDivisionReference.NumberHigh_At_Center
                Case HorizontalDivisionReference.NumberHigh_At_Side
                    NumHigh += 1
                Case HorizontalDivisionReference.NumberHighByRectangle
                    'In order to find the number of sections (number high) we can add the total of the 
                    'number of hub rectangles (hcenterbar - 1 * 2)
                    'and add 1 for the the normal bottom section
                    '    NumDOs = (cgrilleinfo.NumberHigh + (hcenterbar - 1) * 2 + 1)

                    'but we already have the number of rectangles so Total = number of rectangles (cgrilleinfo.NumHigh) + hcenterbar
                    NumHigh += hcenterbar + 1
            End Select

        End If
        If Joineryi.WideHighReference = WideHighReference.Number_Of_Bars And Not vertcenterbar Then
            NumWide += 1
        End If
        If Joineryi.WideHighReference = WideHighReference.Number_Of_Bars Then NumHigh += 1


    End Sub

    ''' <summary>
    ''' Example: 7.3 with a tolerance of 0.5 gives 14.6, which rounds to 15, giving 7.5. Math.Round
    ''' rounds midpoints to even, so 0.25 at 0.5 gives 0. A zero tolerance returns NaN.
    ''' </summary>
    Public Function RoundNearest(ByVal Number As Single, ByVal RoundTolerance As Single) As Single
        'Purpose: Round a number to the nearest tolerance and specific decimal.

        RoundNearest = RoundTolerance * CSng(Math.Round(Number / RoundTolerance))
    End Function


    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartX As Single, ByRef DOWidth As Single, _
                                ByRef JoineryI As JoineryInfo) As Single
        Dim totoff As CompSettings
        Dim dolsidex As Single
        Dim dolsidey As Single
        Dim donumhigh As Single
        Dim edgedowidth As Single
        Dim RoundTopRadius As Single
        Dim comps() As CompSegment
        Dim ogsegments() As CompSegment
        Dim halfRadius As Single
        Dim totHeight As Single
        Dim rectangleWidth As Single
        Dim csegs As SegmentList
        Dim comp As CompSegment
        Dim DOWidth2b As Single
        Dim DOLsideY1b As Single
        Dim XALine As LineSegment
        Dim minStartX As Single
        Dim maxEndX As Single
        Dim minStartY As Single
        Dim maxEndY As Single
        Dim Radius As Single
        Dim dimxa As Single
        Dim dimya As Single
        ' FramePitchAngle goes straight to Tan and Sin, so it is read as radians.
        Dim FramePitchAngle As Single
        Dim SideO As Single
        Dim HeadO As Single

        ' If neither radius dimension exists, RoundTopRadius stays 0.
        If owindow.Dimensions("Frame Radius Point Offset") IsNot Nothing Then
            RoundTopRadius = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf owindow.Dimensions("Frame Short Side") IsNot Nothing Then
            RoundTopRadius = owindow.Dimensions("Frame Short Side").Value
        End If


        ' The YA or Y-Axis value is read only when its XA or X-Axis partner exists.
        If owindow.Dimensions("Frame XA") IsNot Nothing Then
            dimxa = owindow.Dimensions("Frame XA").Value
            dimya = owindow.Dimensions("Frame YA").Value
        ElseIf owindow.Dimensions("Frame X-Axis") IsNot Nothing Then
            dimxa = owindow.Dimensions("Frame X-Axis").Value
            dimya = owindow.Dimensions("Frame Y-Axis").Value
        End If
        If owindow.Dimensions("Frame Pitch Angle") IsNot Nothing Then
            FramePitchAngle = owindow.Dimensions("Frame Pitch Angle").Value
        End If


        ' Daylight start points measure from the glass daylight opening, and all other start
        ' points from the glass edge. Both are relative to the window start.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            dolsidex = oGlass.DOStartX - owindow.StartX
            dolsidey = oGlass.DOStartY - owindow.StartY
        Else
            dolsidex = oGlass.StartX - owindow.StartX
            dolsidey = oGlass.StartY - owindow.StartY
        End If


        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            rectangleWidth = oGlass.DOWidth
            totHeight = oGlass.DOHeight
            csegs = oGlass.DOSegments
        Else
            rectangleWidth = oGlass.Width
            totHeight = oGlass.Height
            csegs = oGlass.GlassSegments
        End If

        SideO = JoineryI.LightSpeedWidthOffset
        HeadO = JoineryI.LightSpeedHeightOffset

        ' The sill offset reuses the head offset. Offsets are negated so that CalcCompLengths
        ' shrinks the segments inward.
        totoff.HeadO = -HeadO
        totoff.SideO = -SideO
        totoff.SillO = -HeadO


        'If we need to find the total length of any rectangle segments, let's do it now.
        If Not IsNothing(csegs) Then
            ogsegments = GetCompSegments(csegs, oGlass.GlassShape, oGlass.GlassFacing)
            comps = CalcCompLengths(ogsegments, totoff)
        End If

        Select Case oGlass.GlassShape
            Case WindowTypes.wtTrapezoid
                If owindow.Facing = FacingTypes.Front Then
                    DOStartX = dolsidex + HeadO / Tan(FramePitchAngle) + HeadO / Sin(FramePitchAngle)
                Else
                    DOStartX = dolsidex + SideO
                End If
            Case WindowTypes.wtShortTrapezoid

                DOStartX = dolsidex + HeadO / Tan(FramePitchAngle) + SideO / Sin(FramePitchAngle)
                ' Trapezoid
            Case WindowTypes.wtRdTrapezoid
                DOStartX = dolsidex + HeadO / Tan(FramePitchAngle) + HeadO / Sin(FramePitchAngle)
                ' Rounded Trapezoid
            Case WindowTypes.wtDome
                Radius = dolsidey - RoundTopRadius + totHeight - HeadO
                DOStartX = owindow.Width / 2 - Math.Sqrt(Radius ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2)
                ' Dome
            Case WindowTypes.wtCircular
                If owindow.Facing = FacingTypes.Front Then
                    Radius = Math.Sqrt((owindow.Width - dolsidex - RoundTopRadius) ^ 2 + (dolsidey - RoundTopRadius) ^ 2) - HeadO
                    DOStartX = owindow.Width - Math.Sqrt(Radius ^ 2 - (dolsidey - RoundTopRadius + HeadO) ^ 2) - RoundTopRadius
                Else
                    Radius = Math.Sqrt((dolsidex + rectangleWidth - RoundTopRadius) ^ 2 + (dolsidey - RoundTopRadius) ^ 2) - HeadO
                    DOStartX = dolsidex + SideO
                End If
                ' Circular
            Case WindowTypes.wtRoundtopOct
                Radius = owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + dolsidey + totHeight - HeadO
                DOStartX = owindow.Width / 2 - Math.Sqrt(Radius ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + dolsidey + HeadO) ^ 2)
                ' Round Top Octagon
            Case WindowTypes.wtParallelArc
                If owindow.Facing = FacingTypes.Front Then
                    Radius = Math.Sqrt((dimxa + owindow.Width - dolsidex) ^ 2 + (dimya + dolsidey) ^ 2) - HeadO
                    DOStartX = owindow.Width + dimxa - Math.Sqrt(Radius ^ 2 - (dimya + dolsidey + HeadO) ^ 2)
                Else
                    Radius = Math.Sqrt((dimxa + dolsidex + rectangleWidth) ^ 2 + (dimya + dolsidey) ^ 2) - HeadO
                    DOStartX = dolsidex + SideO
                End If
                ' Parallel Arc
            Case WindowTypes.wtOgee
                ' The single-radius form is used only when Frame Radius exists and Frame Minor
                ' Radius does not. Otherwise the minor-radius form is used.
                If owindow.Dimensions("Frame Radius") IsNot Nothing And owindow.Dimensions("Frame Minor Radius") Is Nothing Then
                    Radius = dolsidey - RoundTopRadius + totHeight - HeadO
                    DOStartX = owindow.Dimensions("Frame Radius").Value - Math.Sqrt(Radius ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2)
                Else
                    Radius = Math.Sqrt((dolsidey - RoundTopRadius) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - dolsidex) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Math.Sqrt((Radius - HeadO) ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2)
                End If
                ' Ogee
            Case WindowTypes.wtConAcute, WindowTypes.wtConGothic
                If owindow.Facing = FacingTypes.Front Then
                    Radius = Math.Sqrt((dolsidey - RoundTopRadius) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - dolsidex) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Math.Sqrt((Radius - HeadO) ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2)
                Else
                    Radius = Math.Sqrt((dolsidey - RoundTopRadius) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - owindow.Width + dolsidex + rectangleWidth) ^ 2)
                    DOStartX = dolsidex + SideO
                End If
                ' Concaved Acute & Concaved Gothic
            Case WindowTypes.wtQuatrefoil
                Radius = Math.Sqrt(dimxa ^ 2 + (dimya + (dolsidey + totHeight)) ^ 2) - HeadO
                DOStartX = owindow.Width / 2 + dimxa - Math.Sqrt(Radius ^ 2 - (dimya + dolsidey + HeadO) ^ 2)
            Case WindowTypes.wtHalfCircle
                ' Cos(PI / 6) is about 0.866, so a head offset of 1 moves the start in by about
                ' 1.155 on each side.
                DOStartX = dolsidex + HeadO / Cos(PI / 6)
            Case WindowTypes.wtUniqueCircle
                DOStartX = dolsidex + HeadO / Tan(FramePitchAngle) + SideO / Sin(FramePitchAngle)

            Case WindowTypes.wtFrenchDome
                If Not IsNothing(comps) Then
                    ' These sentinels assume segment coordinates lie between -999 and 999.
                    minStartX = 999
                    minStartY = 999
                    maxEndY = -999
                    maxEndX = -999
                    ' The opening is the bounding box of the line segments only; arc-only segments
                    ' are ignored.
                    For Each comp In comps
                        If Not IsNothing(comp.LineSeg) Then
                            XALine = New LineSegment(comp.StartPoint.X, comp.StartPoint.Y, _
                            comp.EndPoint.X, comp.EndPoint.Y)
                            If XALine.StartX < minStartX Then minStartX = XALine.StartX
                            If XALine.StartY < minStartY Then minStartY = XALine.StartY
                            If XALine.EndX > maxEndX Then maxEndX = XALine.EndX
                            If XALine.EndY > maxEndY Then maxEndY = XALine.EndY

                        End If

                    Next

                    DOWidth2b = maxEndX - minStartX
                    DOLsideY1b = maxEndY - minStartY
                    DOStartX = minStartX
                    ' The French dome width is set here, and the width Select leaves it untouched.
                    DOWidth = DOWidth2b

                Else
                    DOStartX = dolsidex + SideO
                End If

            ' For rectangles and other plain shapes, the opening is the start plus the side
            ' offset, with that offset removed from both sides in the width.
            Case Else
                DOStartX = dolsidex + SideO


        End Select


        Select Case oGlass.GlassShape
            Case WindowTypes.wtTrapezoid
                DOWidth = rectangleWidth - HeadO / Tan(FramePitchAngle) - HeadO / Sin(FramePitchAngle) - SideO
            Case WindowTypes.wtShortTrapezoid
                DOWidth = rectangleWidth - 2 * HeadO / Tan(FramePitchAngle) - 2 * SideO / Sin(FramePitchAngle)
                ' Trapezoid
            Case WindowTypes.wtRdTrapezoid
                DOWidth = rectangleWidth - 2 * HeadO / Tan(FramePitchAngle) - 2 * SideO / Sin(FramePitchAngle)
                ' Rounded Trapezoid
            Case WindowTypes.wtDome
                DOWidth = 2 * Sqrt(Radius ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2)
                ' Dome
            Case WindowTypes.wtCircular
                If owindow.Facing = FacingTypes.Front Then
                    DOWidth = Sqrt(Radius ^ 2 - (dolsidey - RoundTopRadius + HeadO) ^ 2) + RoundTopRadius _
                    - (owindow.Width - (dolsidex + rectangleWidth) + SideO)
                Else
                    DOWidth = Sqrt(Radius ^ 2 - (dolsidey + SideO - RoundTopRadius) ^ 2) - DOStartX + RoundTopRadius
                End If
                ' Circular
            Case WindowTypes.wtRoundtopOct
                DOWidth = 2 * Sqrt(Radius ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + dolsidey + HeadO) ^ 2)
                ' Round Top Octagon
            Case WindowTypes.wtParallelArc
                If owindow.Facing = FacingTypes.Front Then
                    DOWidth = owindow.Width - DOStartX - (owindow.Width - dolsidex - rectangleWidth) - SideO
                Else
                    DOWidth = Sqrt(Radius ^ 2 - (dimya + dolsidey + HeadO) ^ 2) - dimxa - DOStartX
                End If ' parallel arc
            Case WindowTypes.wtOgee
                DOWidth = owindow.Width - 2 * DOStartX
                ' Ogee
            Case WindowTypes.wtConAcute, WindowTypes.wtConGothic
                If owindow.Facing = FacingTypes.Front Then
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt((Radius - HeadO) ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2) _
                    - (owindow.Width - (dolsidex + rectangleWidth) + SideO)
                Else
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt((Radius - HeadO) ^ 2 - (dolsidey + HeadO - RoundTopRadius) ^ 2) _
                    - (dolsidex + SideO)
                End If
                ' concArcAcute & concArcGothic
            Case WindowTypes.wtQuatrefoil
                DOWidth = 2 * (Sqrt(Radius ^ 2 - (dimya + dolsidey + HeadO) ^ 2) - dimxa)

            Case WindowTypes.wtHalfCircle
                DOWidth = rectangleWidth - 2 * HeadO / Cos(PI / 6)
            Case WindowTypes.wtUniqueCircle
                DOWidth = rectangleWidth - 2 * HeadO / Tan(FramePitchAngle) - 2 * SideO / Sin(FramePitchAngle)
            Case WindowTypes.wtFrenchDome
            Case Else
                DOWidth = rectangleWidth - 2 * SideO
        End Select

        ' This converts the start back to window-absolute coordinates.
        DOStartX = DOStartX + owindow.StartX


        If Not IsNothing(comps) AndAlso comps.Length > 0 Then
            halfRadius = comps(0).OAStartX
            edgedowidth = comps(0).OAWidth
        End If

        ' The shape-specific start and width computed above are replaced here by the first
        ' computed segment's OAStartX and OAWidth. When comps is Nothing or empty, both outputs
        ' become 0, because halfRadius and edgedowidth are never assigned.
        DOStartX = halfRadius
        DOWidth = edgedowidth


        Return donumhigh

    End Function

#End Region

End Class
