' Works out the vertical start and height of a glass pane's opening for each window shape, gives
' two rounding helpers, counts how many lites fit along a length, and copies sunburst standards
' onto a glass's questions. GetDOHeight reads the window's frame dimensions and the joinery
' offsets, builds comp segments from the glass outline, and picks a height formula by window type.
' It returns its results through the ByRef DOStartY and DOHeight. SetStandards asks
' SetSunburstStandards for counts and style names. When that succeeds, it writes each one into the
' glass's question answers; otherwise it steers the division type away from "Typical".
Imports System.Math
Imports WeltaRia.Interfaces
Imports WeltaRia.CommonLibrary
Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Offsets are measured from the window's start, and the shape cases below use them as relative
    ''' values. DOStartY is moved into window coordinates only after every formula has used it. If
    ''' comp segments exist, the first segment's OA values replace both outputs.
    ''' </summary>
    Private Function GetDOHeight(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartY As Single, ByRef DOHeight As Single, ByRef JoineryI As JoineryInfo) As Single

        Dim CompSet As CompSettings
        Dim HeadO, SillO, SideO, BarThickness, GlassHeight, GlassWidth, BarLength, OAHeight As Single
        Dim arrCompSegs() As CompSegment
        Dim arrCLs() As CompSegment
        'out variables of called functions
        Dim sHingeSegX, sHingeSegY, sHeightOffset, RoundTolerance, DOWidth As Single
        Dim sLineSeg As LineSegment
        Dim arrCL As CompSegment
        Dim PitchA As Single
        Dim RadiusA As Single
        Dim DOSegs As SegmentList
        Dim OAStartY As Single
        Dim OAHeight2 As Single

        ' RadiusA stays 0 when neither dimension exists, so circle-based formulas then measure
        ' from the window corner.
        If owindow.Dimensions("Frame Radius Point Offset") IsNot Nothing Then
            RadiusA = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf owindow.Dimensions("Frame Short Side") IsNot Nothing Then
            RadiusA = owindow.Dimensions("Frame Short Side").Value
        End If 'for radius windows short side is the radius

        ' The hinge offsets come as a pair, XA/YA or X-Axis/Y-Axis; both stay 0 when neither pair
        ' is present.
        If owindow.Dimensions("Frame XA") IsNot Nothing Then
            sHingeSegX = owindow.Dimensions("Frame XA").Value
            sHingeSegY = owindow.Dimensions("Frame YA").Value
        ElseIf owindow.Dimensions("Frame X-Axis") IsNot Nothing Then
            sHingeSegX = owindow.Dimensions("Frame X-Axis").Value
            sHingeSegY = owindow.Dimensions("Frame Y-Axis").Value
        End If

        ' Without a pitch dimension, PitchA is 0, so Cos gives 1 and Tan gives 0, and every
        ' pitched term reduces to a plain bar or side offset. System.Math expects the angle in
        ' radians.
        If owindow.Dimensions("Frame Pitch Angle") IsNot Nothing Then PitchA = owindow.Dimensions("Frame Pitch Angle").Value
        ' HeadO and SillO are the horizontal and vertical offsets of the glass from the window.
        ' They are taken from the daylight opening or from the glass edge, depending on the
        ' joinery's division start point.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            'DO startxand y
            HeadO = oGlass.DOStartX - owindow.StartX
            SillO = oGlass.DOStartY - owindow.StartY
        Else
            'OA start x and y
            HeadO = oGlass.StartX - owindow.StartX
            SillO = oGlass.StartY - owindow.StartY
        End If
        'DO width and height
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            GlassWidth = oGlass.DOWidth
            GlassHeight = oGlass.DOHeight
            DOSegs = oGlass.DOSegments
        Else
            GlassWidth = oGlass.Width
            GlassHeight = oGlass.Height
            DOSegs = oGlass.GlassSegments
        End If

        ' The light-speed offsets are passed negated so that CalcCompLengths insets the segments
        ' by a bar thickness at head and sill and by SideO at the sides.
        SideO = JoineryI.LightSpeedWidthOffset
        BarThickness = JoineryI.LightSpeedHeightOffset
        CompSet.HeadO = -BarThickness : CompSet.SideO = -SideO : CompSet.SillO = -BarThickness

        ' With no segment list, arrCompSegs stays Nothing, and both the semicircle-raised scan and
        ' the final override are skipped.
        If Not IsNothing(DOSegs) Then
            arrCLs = GetCompSegments(DOSegs, oGlass.GlassShape, oGlass.GlassFacing)
            arrCompSegs = CalcCompLengths(arrCLs, CompSet)
        End If

        Select Case owindow.WindowType
            Case WindowTypes.ConstantCamberArc
                ' The bar meets a pitched sill, so its vertical depth grows to BarThickness /
                ' Cos(PitchA) and the side inset adds SideO * Tan(PitchA). Example: SillO 2,
                ' BarThickness 1, PitchA 0 gives 3.
                DOStartY = SillO + BarThickness / Cos(PitchA) + SideO * Tan(PitchA)
            Case WindowTypes.ConstantCamberSemicircleRaised
                If Not IsNothing(arrCompSegs) Then
                    ' The names are swapped in meaning: maxY collects the smallest start Y and
                    ' minY the largest end Y. The 999 and -999 starting values are replaced by any
                    ' coordinate inside that range.
                    Dim minX As Single = 999
                    Dim maxY As Single = 999
                    Dim maxX As Single = -999
                    Dim minY As Single = -999
                    For Each arrCL In arrCompSegs
                        'Need to get OA Height which is not in the Comp Segment Structure
                        If Not IsNothing(arrCL.LineSeg) Then
                            sLineSeg = New LineSegment(arrCL.StartPoint.X, arrCL.StartPoint.Y, _
                            arrCL.EndPoint.X, arrCL.EndPoint.Y)
                            With sLineSeg
                                If .StartX < minX Then minX = .StartX
                                If .StartY < maxY Then maxY = .StartY
                                If .EndX > maxX Then maxX = .EndX
                                If .EndY > minY Then minY = .EndY
                            End With
                        End If
                    Next
                    Dim oaWidth As Single = maxX - minX
                    Dim oaSegHeight As Single = minY - maxY
                    ' Example: start Ys 1 and 2 with end Ys 10 and 8 give DOStartY 1 and DOHeight
                    ' 9. The second Select leaves this height alone for this window type.
                    DOStartY = maxY
                    DOHeight = oaSegHeight
                Else
                    ' Without segments, the opening is inset by one bar thickness at the sill and
                    ' one at the head.
                    DOStartY = SillO + BarThickness
                    DOHeight = GlassHeight - 2 * BarThickness
                End If
            Case Else
                DOStartY = SillO + BarThickness
        End Select
        ' Several cases below read DOStartY from the first Select, so that Select must run first.
        Select Case owindow.WindowType
            Case WindowTypes.EqualRadiusQuadrilateral
                ' Example: GlassHeight 40, BarThickness 1, SideO 2, PitchA 0 gives 40 - 1 - 1 - 0
                ' = 38. A nonzero pitch deepens the head bar and adds the side slope.
                DOHeight = GlassHeight - BarThickness - BarThickness / Cos(PitchA) - SideO * Tan(PitchA)
            Case WindowTypes.EqualRadiusRoundTop
                DOHeight = GlassHeight - BarThickness - BarThickness / Cos(PitchA)
            Case WindowTypes.NonEqualRadiusQuadrilateral
                DOHeight = GlassHeight - BarThickness - BarThickness / Cos(PitchA) - SideO * Tan(PitchA)
            Case WindowTypes.ConstantCamberArc
                ' Both ends are pitched here, so the pitched bar depth and the side slope are
                ' taken off twice.
                DOHeight = GlassHeight - 2 * BarThickness / Cos(PitchA) - 2 * SideO * Tan(PitchA)
            Case WindowTypes.ConstantCamberRadius
                DOHeight = GlassHeight - BarThickness - BarThickness / Cos(PitchA)
            ' The first root is the distance from the radius centre to the far glass corner,
            ' shrunk by the bar thickness into an inner radius. Pythagoras on that radius at the
            ' inset side edge gives the arc's height there, minus the sill-to-centre offset.
            ' Inside-facing panes measure X from the window's right edge.
            Case WindowTypes.CircleInSquare
                If owindow.Facing = FacingTypes.ToInsideOrToLeft Then
                    sHeightOffset = Sqrt((owindow.Width - HeadO - RadiusA) ^ 2 + (SillO - RadiusA) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (owindow.Width - (HeadO + GlassWidth) - RadiusA + SideO) ^ 2) - (SillO - RadiusA + BarThickness)
                Else
                    sHeightOffset = Sqrt((HeadO + GlassWidth - RadiusA) ^ 2 + (SillO - RadiusA) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (HeadO - RadiusA + SideO) ^ 2) - (SillO - RadiusA + BarThickness) 'DO Height
                End If
            Case WindowTypes.HalfRoundFan
                If owindow.Facing = FacingTypes.ToInsideOrToLeft Then
                    ' The height is the arc's rise at the inset side edge plus the straight part
                    ' below the radius. DOStartY here is still the relative value SillO +
                    ' BarThickness.
                    sHeightOffset = owindow.Width - HeadO - SideO - RadiusA
                    DOHeight = owindow.Height - owindow.Width + RadiusA - DOStartY + Sqrt(sHeightOffset ^ 2 - (owindow.Width - (HeadO + GlassWidth) - RadiusA + SideO) ^ 2)
                Else
                    sHeightOffset = HeadO + GlassWidth - RadiusA - SideO
                    DOHeight = owindow.Height - owindow.Width + RadiusA - DOStartY + Sqrt(sHeightOffset ^ 2 - (HeadO - RadiusA + SideO) ^ 2)
                End If
            Case WindowTypes.HeadRadiusElliptical
                If owindow.Facing = FacingTypes.ToInsideOrToLeft Then
                    ' The hinge offsets shift the origin to the arc centre before the same
                    ' inner-radius and Pythagoras steps are applied.
                    sHeightOffset = Sqrt((sHingeSegX + owindow.Width - HeadO - GlassWidth) ^ 2 + (sHingeSegY + SillO + GlassHeight) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (sHingeSegX + owindow.Width - (HeadO + GlassWidth) + SideO) ^ 2) - (sHingeSegY + DOStartY) 'DO Height
                Else
                    sHeightOffset = Sqrt((sHingeSegX + HeadO) ^ 2 + (sHingeSegY + SillO + GlassHeight) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (sHingeSegX + HeadO + SideO) ^ 2) - (sHingeSegY + DOStartY)
                End If
            Case WindowTypes.HeadRadiusQuadrilateral
                If owindow.Facing = FacingTypes.ToInsideOrToLeft Then
                    sHeightOffset = Sqrt((sHingeSegX + owindow.Width - HeadO) ^ 2 + (sHingeSegY + SillO) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (sHingeSegX + owindow.Width - (HeadO + GlassWidth) + SideO) ^ 2) - (sHingeSegY + DOStartY)
                Else
                    sHeightOffset = Sqrt((sHingeSegX + HeadO + GlassWidth) ^ 2 + (sHingeSegY + SillO) ^ 2) - BarThickness
                    DOHeight = Sqrt(sHeightOffset ^ 2 - (sHingeSegX + HeadO + SideO) ^ 2) - (sHingeSegY + DOStartY)
                End If
            Case WindowTypes.SideRadiusElliptical
                If owindow.Facing = FacingTypes.ToInsideOrToLeft Then
                    ' "Frame Major Radius" is read without a Nothing check, so this window type
                    ' needs that dimension present.
                    sHeightOffset = Sqrt((owindow.StartX + owindow.Width - HeadO - GlassWidth) ^ 2 + (owindow.Dimensions("Frame Major Radius").Value - owindow.Height + SillO + GlassHeight) ^ 2)
                    DOHeight = Sqrt((sHeightOffset - BarThickness) ^ 2 - (owindow.StartX + owindow.Width - HeadO - GlassWidth + SideO) ^ 2) - (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - SillO - BarThickness
                Else
                    sHeightOffset = Sqrt((HeadO - owindow.StartX) ^ 2 + (owindow.Dimensions("Frame Major Radius").Value - owindow.Height + SillO + GlassHeight) ^ 2)
                    DOHeight = Sqrt((sHeightOffset - BarThickness) ^ 2 - (HeadO - owindow.StartX + SideO) ^ 2) - (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - SillO - BarThickness
                End If
            Case WindowTypes.CircleInDiamond
                ' Diamond-based shapes share one formula with no facing branch, measuring from the
                ' hinge point at horizontal distance sHingeSegX.
                sHeightOffset = Sqrt(sHingeSegX ^ 2 + (sHingeSegY + (SillO + GlassHeight)) ^ 2) - BarThickness
                DOHeight = Sqrt(sHeightOffset ^ 2 - sHingeSegX ^ 2) - sHingeSegY - DOStartY
            Case WindowTypes.DiamondInDiamond
                sHeightOffset = Sqrt(sHingeSegX ^ 2 + (sHingeSegY + (SillO + GlassHeight)) ^ 2) - BarThickness
                DOHeight = Sqrt(sHeightOffset ^ 2 - sHingeSegX ^ 2) - sHingeSegY - DOStartY
            ' This empty case keeps the height set by the segment scan or its fallback, so Case
            ' Else does not overwrite it.
            Case WindowTypes.ConstantCamberSemicircleRaised
            Case Else
                DOHeight = GlassHeight - 2 * BarThickness
        End Select

        ' This converts DOStartY to window coordinates; it must come after the formulas above that
        ' subtract the relative DOStartY.
        DOStartY = DOStartY + owindow.StartY

        If Not IsNothing(arrCompSegs) Then
            ' Guards against an empty array before element 0 is read.
            If arrCompSegs.Length > 0 Then
                OAHeight2 = arrCompSegs(0).OAHeight
                OAStartY = arrCompSegs(0).OAStartY
                ' With comp segments, both ByRef outputs end as the overall OA start and height
                ' kept on the first comp segment; without them the shape cases above stand.
                DOStartY = OAStartY
                DOHeight = OAHeight2
            End If
        End If
    End Function
    ''' <summary>
    ''' Snaps Number to the nearest multiple of RoundTolerance. Example: 7.3 with 0.5 gives 14.6,
    ''' which rounds to 15, giving 7.5. Math.Round uses banker's rounding by default, so 0.25 with
    ''' 0.5 gives 0.5, which rounds to 0, giving 0.
    ''' </summary>
    Public Function RoundNearest(ByVal Number As Single, ByVal RoundTolerance As Single) As Single

        RoundNearest = RoundTolerance * CSng(Math.Round(Number / RoundTolerance))

    End Function
    ''' <summary>
    ''' Rounds up only when the fractional part exceeds RoundCutOff. CInt rounds to nearest, so the
    ''' first difference can be negative, and adding 1 maps it into 0 to 1. Example: 2.7 gives a
    ''' difference of -0.3, corrected to 0.7, with whole part 2; a cutoff of 0.5 then yields 3.
    ''' Example: -1.2 gives a fraction of 0.8 and a whole part of -2, so a cutoff of 0.5 yields -1.
    ''' </summary>
    Public Function Round_CutOff(ByVal sNumber As Single, ByVal RoundCutOff As Single) As Integer

        Dim decimalPart As Single
        decimalPart = sNumber - CInt(sNumber)
        If decimalPart < 0 Then decimalPart = 1 + decimalPart
        Dim wholePart As Integer = CInt(sNumber - decimalPart)
        If decimalPart > RoundCutOff Then wholePart += 1
        Return wholePart

    End Function
    ''' <summary>
    ''' n lites need n*MinLength + (n-1)*bar, which must fit in DOLength, so n is at most (DOLength
    ''' + bar) / (MinLength + bar). CInt rounds to nearest and can overshoot, so the lite length is
    ''' rechecked and the count drops by one if needed. Example: DOLength 33, bar 1, MinLength 6:
    ''' 34/7 rounds to 5, (33 - 4)/5 = 5.8 &lt; 6, giving 4.
    ''' </summary>
    Private Function GetMaxNum(ByVal DOLength As Single, ByVal MinLength As Single) As Integer
        Dim sBarThickness As Single = Grilleapp.BarThickness
        Dim MaxNum As Integer
        Dim sTemp As Single
        Try
            MaxNum = CInt((DOLength + sBarThickness) / (MinLength + sBarThickness))
            sTemp = (DOLength - sBarThickness * (MaxNum - 1)) / MaxNum
            If sTemp < MinLength Then MaxNum = MaxNum - 1
        Catch
        End Try
        GetMaxNum = MaxNum
    End Function
    Private Sub SetStandards(ByVal oGlass As Glass)
        Dim sHubType As HubType
        Dim JoineryI As JoineryInfo = GetJoineryTypeForPattern(oGlass)
        Dim BarLenCheck As Integer
        Dim iNum_Wide As Integer
        Dim iNum_High As Integer
        Dim iNum_Radius_Bars As Integer
        Dim iNum_Spokes As Integer
        Dim styleName, spokeStyleName, spokeConfigName, rectOptionName As String
        Dim winType As WindowTypes = window.WindowType

        Dim bResult As Boolean = False
        Dim bIsSemicircleRaised As Boolean = False

        Dim wWidth As Single = window.Width
        Dim wHeight As Single = window.Height
        ' The counts, hub type and style names come back ByRef; only a True result applies them to
        ' the questions.
        bResult = SetSunburstStandards(oGlass, iNum_Wide, iNum_High, iNum_Radius_Bars, iNum_Spokes, sHubType, spokeConfigName, styleName, spokeStyleName, rectOptionName)
        If bResult Then

            'See if any "Set" Styles are passed back and set the settings.
            If Len(styleName) > 0 And Not oGlass.Questions("Horizontal Bars") Is Nothing AndAlso oGlass.Questions("Horizontal Bars").Answers(styleName) IsNot Nothing Then
                oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers(styleName)
            End If

            ' The answer is reset to "No" first, so "Yes" holds only when both the wide and high
            ' counts are positive.
            oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("No")
            If iNum_Wide > 0 And iNum_High > 0 Then oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oGlass.Questions("Lower Rectangle Pattern").Answers("Yes")

            If iNum_Wide > 0 Then oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(iNum_Wide)
            If iNum_High > 0 Then
                ' With an unlocked lower pattern, the current "Number High" answer is left as it
                ' is.
                If Not JoineryI.UnlockLowerPattern Then
                    oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(iNum_High)
                End If
            End If
            ' Zero still gets applied here, unlike the wide, high and spoke counts, which need a
            ' positive value.
            If iNum_Radius_Bars >= 0 Then
                oGlass.Questions("Number of Radius Bars").CurrentAnswer = oGlass.Questions("Number of Radius Bars").Answers(iNum_Radius_Bars)
                'Ensure for 0 radius bars, there is no Hub, - any Hub to be None.
                If iNum_Radius_Bars = 0 And sHubType <> HubType.SolidHub Then sHubType = HubType.None

                ' HubType.None maps to the "Closed Hub" answer; a hub type not listed leaves the
                ' question unchanged.
                Select Case sHubType
                    Case Is = HubType.OpenHub : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Open Hub")
                    Case Is = HubType.SplitHub : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Split Hub")
                    Case Is = HubType.None : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Closed Hub")
                    Case Is = HubType.SolidHub : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Solid Hub")
                    Case Is = HubType.SplitHubWithSolidHub : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Solid Split Hub")
                    Case Is = HubType.SmallOpenHub : oGlass.Questions("Hub Type").CurrentAnswer = oGlass.Questions("Hub Type").Answers("Small Open Hub")
                End Select
            End If
            'determine radius bar type
            If Len(spokeStyleName) > 0 Then
                If oGlass.Questions("Radius Bar Type").Answers(spokeStyleName) IsNot Nothing Then
                    oGlass.Questions("Radius Bar Type").CurrentAnswer = oGlass.Questions("Radius Bar Type").Answers(spokeStyleName)
                End If
            End If
            If iNum_Spokes > 0 Then
                oGlass.Questions("Number of Spokes").CurrentAnswer = oGlass.Questions("Number of Spokes").Answers(iNum_Spokes)
            End If
            'Spoke Configuration Q
            If Not oGlass.Questions("Spoke Configuration") Is Nothing Then
                If Len(spokeConfigName) > 0 AndAlso oGlass.Questions("Spoke Configuration").Answers(spokeConfigName) IsNot Nothing Then
                    oGlass.Questions("Spoke Configuration").CurrentAnswer = oGlass.Questions("Spoke Configuration").Answers(spokeConfigName)
                Else
                    oGlass.Questions("Spoke Configuration").CurrentAnswer = oGlass.Questions("Spoke Configuration").Answers("Normal")
                End If
            End If
            'Additional Rectangle Options
            If Not oGlass.Questions("Additional Rectangle Options") Is Nothing Then
                ' "Normal" is set first so that an unmatched option name still leaves a defined
                ' answer.
                oGlass.Questions("Additional Rectangle Options").CurrentAnswer = oGlass.Questions("Additional Rectangle Options").Answers("Normal")
                If Len(rectOptionName) > 0 AndAlso oGlass.Questions("Additional Rectangle Options").Answers(rectOptionName) IsNot Nothing Then
                    oGlass.Questions("Additional Rectangle Options").CurrentAnswer = oGlass.Questions("Additional Rectangle Options").Answers(rectOptionName)
                End If
            End If
        Else
            Dim Divlist As Question = oGlass.Questions("Grille Division Type")
            Dim TypicalAnswer As Answer = Divlist.Answers("Typical")
            ' The "Typical" answer is hidden, not removed. The current answer is switched to
            ' "Custom" only if it was "Typical"; any other choice is kept.
            TypicalAnswer.Visible = False
            If Divlist.CurrentAnswer Is TypicalAnswer Then Divlist.CurrentAnswer = Divlist.Answers("Custom")
            'force to custom if not sunburst on a sunburst glass
        End If


    End Sub

End Class
