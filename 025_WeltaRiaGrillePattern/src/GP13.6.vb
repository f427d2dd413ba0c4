' Counts grille lites and lays out daylight-opening geometry for the GP13 grille pattern on one
' glass. GetCSNumVisible and GetCSNumDLO read the "Number Wide" and "Number High" answers, add one
' when joinery counts bars instead of lites, and adjust for a lower rectangle pattern; only the
' visible variant also depends on the custom specify type. SetSpringlineHorizontalChanged picks
' one horizontal bar for arched shapes, marks it "Soft True" and stores its height as a top
' reference less the arc height. GetDOWidth works out the daylight-opening start X and width for
' each window shape from frame dimensions and LightSpeed offsets, and uses compensated segment
' results over the per-shape values when any exist. Every question and dimension is looked up by
' its exact text, so renaming an answer or question silently changes which branch runs.
#Region " Imports statements "
Imports System.String
Imports System.Math
Imports WeltaRia.Product.Panel.Noodle.Construction.Radial
#End Region

Partial Public Class GP13

    Inherits clsGrillePattern

#Region " Class level declarations "
#End Region

#Region " Private Functions and Subs "

#Region " Numbers and Dimensions Methods "

    ''' <summary>
    ''' Returns the count of visible bars across and down through the ByRef outputs. The width count
    ''' depends on the custom specify type, and the height count depends on the lower rectangle's
    ''' specify type when one applies; joinery is only read.
    ''' </summary>
    Private Sub GetCSNumVisible(ByVal oglass As Glass, ByRef NumVisWide As Integer, ByRef NumVisHigh As Integer, ByRef joinery As JoineryInfo)
        Dim visLowRect As Boolean
        Dim specifyType As String
        Dim LRH As Integer
        Dim NumWide As Integer
        ' visLowRect becomes True only when the lower rectangle question exists, is visible and
        ' its answer contains "Phantom".
        Dim clrRECL As Question = oglass.Questions("Lower Rectangle Pattern")
        If Not IsNothing(clrRECL) Then
            If clrRECL.Visible Then
                If InStr(clrRECL.CurrentStringValue, "Phantom") > 0 Then
                    visLowRect = True
                End If
            End If
        End If

        ' The custom specify type is validated before the division type decides whether its value
        ' is read.
        ValidateCurrentAnswer(oglass.Questions("Custom Specify Type"))

        '=====================================================================
        'Get the number of visible bars for the glass.
        '=====================================================================
        If InStr(oglass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            ' When the division type does not contain "Specify", specifyType stays Nothing; both
            ' Select Case blocks then fall to Case Else, so both outputs come back as 0.
            specifyType = oglass.Questions("Custom Specify Type").CurrentStringValue
        End If

        ' The float answers are converted to Integer on assignment, so fractional answers are
        ' rounded, not truncated.
        NumWide = oglass.Questions("Number Wide").CurrentFloatValue
        LRH = oglass.Questions("Number High").CurrentFloatValue
        ' With a bar-count reference one is added to turn bars into lites, e.g. 3 bars become 4
        ' lites before the specify type adjusts them.
        If joinery.WideHighReference = WideHighReference.Number_Of_Bars Then
            NumWide += 1
        End If

        Select Case specifyType
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                'For either choice, one visible bar is removed.
                NumWide -= 1
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                'All bars visible
            Case "Hub(s) Width", "Outside to Outside"
                ' Hub and outside-to-outside types keep about half the lites. Even: 4 lites give
                ' 4/2 - 1 = 1. Odd: 5 lites give (5 - 1)/2 = 2.
                Select Case NumWide Mod 2
                    Case Is = 0
                        NumWide = CInt(NumWide / 2) - 1
                    Case Is = 1
                        NumWide = (NumWide - 1) / 2
                End Select
            Case Else
                NumWide = 0
        End Select

        ' For hub and outside-to-outside types the height rules below follow the lower rectangle's
        ' own specify type when that question exists. If its answer is not one of the listed
        ' types, LRH becomes 0.
        If (specifyType = "Hub(s) Width" Or specifyType = "Outside to Outside") And Not IsNothing(oglass.Questions("Lower Rectangle Specify Type")) Then
            specifyType = oglass.Questions("Lower Rectangle Specify Type").CurrentStringValue
        End If

        Select Case specifyType
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                ' Baseline coordinate types drop one bar from the height unless the lower
                ' rectangle answer is "Yes" or a visible phantom pattern was found.
                If (IsNothing(clrRECL) OrElse clrRECL.CurrentStringValue <> "Yes") And visLowRect = False Then
                    LRH -= 1
                End If
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                ' Daylight and continuous types add a row for a visible lower rectangle answered
                ' "Yes" or for a phantom pattern. For example, Number High 2 becomes 3.
                If (Not IsNothing(clrRECL) AndAlso clrRECL.CurrentStringValue = "Yes" AndAlso clrRECL.Visible) Or visLowRect = True Then
                    LRH += 1
                End If
            Case "Hub(s) Width", "Outside to Outside"
            Case Else
                LRH = 0
        End Select

        NumVisWide = NumWide
        NumVisHigh = LRH

    End Sub

    ''' <summary>
    ''' Daylight-opening lite counts without any specify-type rules. The width count only gains the
    ''' bar-count adjustment, and the height count gains one row for a visible "Yes" or phantom
    ''' lower rectangle.
    ''' </summary>
    Private Sub GetCSNumDLO(ByVal oglass As Glass, ByRef numWide As Integer, ByRef NumHigh As Integer, ByRef joinery As JoineryInfo)
        Dim visLowRect As Boolean
        Dim clrRECL As Question = oglass.Questions("Lower Rectangle Pattern")
        If Not IsNothing(clrRECL) Then
            If clrRECL.Visible Then
                If InStr(clrRECL.CurrentStringValue, "Phantom") > 0 Then
                    visLowRect = True
                End If
            End If
        End If
        '=====================================================================
        'Get the number of visible bars for the glass.
        '=====================================================================

        numWide = oglass.Questions("Number Wide").CurrentFloatValue
        NumHigh = oglass.Questions("Number High").CurrentFloatValue
        If joinery.WideHighReference = WideHighReference.Number_Of_Bars Then
            numWide += 1
        End If

        If Not IsNothing(oglass.Questions("Lower Rectangle Pattern")) Then
            If (oglass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" And oglass.Questions("Lower Rectangle Pattern").Visible) Or visLowRect = True Then
                NumHigh += 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets one horizontal bar of an arched glass to the springline height. It marks the bar's
    ''' "Horizontal Changed" question as "Soft True" and writes its "Horizontal Specify" value. The
    ''' window, JoineryI and Grilleapp members must be set before this is called.
    ''' </summary>
    Private Sub SetSpringlineHorizontalChanged(ByVal oGlass As Glass)
        Dim facingType As FacingTypes
        Dim windowType As WindowTypes
        GetGlassShape(oGlass, windowType, facingType)
        Dim HorChangediScript As Integer
        Dim dir As String
        Dim offset As Single
        Dim doHeight As Single
        Dim archeight As Single

        Dim SpecifyType As String = oGlass.Questions("Custom Specify Type").CurrentStringValue

        ' Without a direction question the direction is implied by the specify type: bottom to
        ' top, unless the type names top to bottom.
        If Not IsNothing(oGlass.Questions("Custom Specify Direction")) Then
            dir = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            dir = "Left to Right, Bottom to Top"
            If SpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then dir = "Left to Right, Top to Bottom"
        End If

        Select Case windowType

            Case WindowTypes.RectCircle2Radii, WindowTypes.RectSemicircle, WindowTypes.GlueChipBevel, _
            WindowTypes.Hexagon, WindowTypes.Pentagon, WindowTypes.RectAGI, WindowTypes.RectQtrEllipse

                ' Bars are numbered in the chosen direction, so the springline bar is the last one
                ' counting upward. For example, Number High 3 with bottom to top targets
                ' "Horizontal Changed 4".
                If InStr(dir, "Bottom to Top") > 0 Then
                    HorChangediScript = oGlass.Questions("Number High").CurrentFloatValue + 1
                Else
                    HorChangediScript = 1 'for the first iteration trough of joinery, grille applet will not have number high value yet.
                End If

                ' GetDOHeight fills offset and doHeight. The daylight cases below use their sum as
                ' the top of the opening.
                GetDOHeight(oGlass, window, offset, doHeight, JoineryI)
                Dim pitchOffset As Single
                If JoineryI.DivisionType = DivisionType.Equal_Daylights Then
                    pitchOffset = Grilleapp.BarThickness
                End If


                Select Case SpecifyType

                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"

                        ' If no question exists for the computed index, nothing is written.
                        If Not (IsNothing(oGlass.Questions("Horizontal Changed " & HorChangediScript))) Then
                            oGlass.Questions("Horizontal Changed " & HorChangediScript).CurrentStringValue = "Soft True"

                            ' Hexagon, Pentagon, GlueChipBevel and RectAGI keep archeight at 0, so
                            ' those shapes only get the "Soft True" flag.
                            Select Case windowType
                                Case WindowTypes.RectCircle2Radii
                                    ' Height minus half the width. For example, height 60 and
                                    ' width 40 give 40.
                                    archeight = window.Height - window.Width / 2

                                Case WindowTypes.RectSemicircle
                                    'Arc height will now just be FSS
                                    archeight = window.Dimensions("Frame Short Side").Value
                                Case WindowTypes.RectQtrEllipse
                                    archeight = window.Dimensions("Frame Short Side").Value
                            End Select

                            ' Each reference is a top edge measured from window.StartY, and the
                            ' arc height is then taken off it. With the 60 by 40 example above and
                            ' OS Unit continuous, the value is 60 - 40 = 20.
                            If archeight > 0 Then
                                Select Case SpecifyType

                                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                                        oGlass.Questions("Horizontal Specify " & HorChangediScript).CurrentFloatValue = offset + doHeight - window.StartY
                                    Case "CL Coordinates from OS Glass (Continuous)"
                                        oGlass.Questions("Horizontal Specify " & HorChangediScript).CurrentFloatValue = oGlass.StartY + oGlass.Height - window.StartY
                                    Case "CL Coordinates from OS Unit (Continuous)"
                                        ' This reference reduces to window.Height, because the
                                        ' StartY terms cancel.
                                        oGlass.Questions("Horizontal Specify " & HorChangediScript).CurrentFloatValue = window.StartY + window.Height - window.StartY
                                End Select
                                oGlass.Questions("Horizontal Specify " & HorChangediScript).CurrentFloatValue -= archeight
                            End If
                        End If
                    Case Else

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Works out the daylight-opening start X (absolute, after the window's StartX is added) and
    ''' the width through ByRef DOStartX and DOWidth. It shrinks the glass or opening by the
    ''' LightSpeed offsets using geometry specific to each window shape.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow, ByRef DOStartX As Single, ByRef DOWidth As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim comp As New CompSettings
        Dim glassHeight As Single, hewidth As Single, heheight As Single
        Dim windowType As WindowTypes
        Dim facingType As FacingTypes
        GetGlassShape(oGlass, windowType, facingType)
        Dim segcomp() As CompSegment
        Dim glen As Single, pitch As Single
        Dim ls As LineSegment
        Dim seg As CompSegment, segcomps() As CompSegment
        Dim radiusvert As Single
        ' radiusvert prefers "Frame Radius Point Offset", then "Frame Short Side", and is 0 if
        ' neither dimension exists.
        If Not IsNothing(owindow.Dimensions("Frame Radius Point Offset")) Then
            radiusvert = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not IsNothing(owindow.Dimensions("Frame Short Side")) Then
            radiusvert = owindow.Dimensions("Frame Short Side").Value
        End If


        Dim SegList As SegmentList

        Dim maxx As Single, maxy As Single, minx As Single, miny As Single, pitchx As Single, sgheight As Single, sgwidth As Single
        Dim raO As Single, raN As Single
        ' Arc centre offsets come from the XA/YA pair or the X-Axis/Y-Axis pair, and stay 0 if
        ' neither exists.
        If Not IsNothing(owindow.Dimensions("Frame XA")) Then
            raO = owindow.Dimensions("Frame XA").Value
            raN = owindow.Dimensions("Frame YA").Value
        ElseIf Not IsNothing(owindow.Dimensions("Frame X-Axis")) Then
            raO = owindow.Dimensions("Frame X-Axis").Value
            raN = owindow.Dimensions("Frame Y-Axis").Value
        End If
        Dim doOffX As Single, doOffY As Single, sgwidthLastPass As Single
        ' Math.Tan, Sin and Cos take radians, so the formulas below treat the pitch angle value as
        ' radians.
        If Not IsNothing(owindow.Dimensions("Frame Pitch Angle")) Then pitch = owindow.Dimensions("Frame Pitch Angle").Value

        ' All shape formulas work relative to the window origin. The start offsets and the width
        ' and height base come from the daylight opening or from the glass, depending on the
        ' division start point.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            doOffX = oGlass.DOStartX - owindow.StartX
            doOffY = oGlass.DOStartY - owindow.StartY
        Else
            doOffX = oGlass.StartX - owindow.StartX
            doOffY = oGlass.StartY - owindow.StartY
        End If

        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            sgwidthLastPass = oGlass.DOWidth
            glassHeight = oGlass.DOHeight
            SegList = oGlass.DOSegments
        Else
            sgwidthLastPass = oGlass.Width
            glassHeight = oGlass.Height
            SegList = oGlass.GlassSegments
        End If

        hewidth = JoineryI.LightSpeedWidthOffset
        heheight = JoineryI.LightSpeedHeightOffset

        ' The head, side and sill offsets go in negated, so the compensated segments are pulled
        ' inward by the LightSpeed amounts.
        comp.HeadO = -heheight
        comp.SideO = -hewidth
        comp.SillO = -heheight

        ' Without a segment list, segcomp stays Nothing. The Octagon branch and the final override
        ' both test for that.
        If Not IsNothing(SegList) Then
            segcomps = GetCompSegments(SegList, oGlass.GlassShape, oGlass.GlassFacing)
            segcomp = CalcCompLengths(segcomps, comp)
        End If

        Select Case windowType

            Case WindowTypes.RectCircle1Radius
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    ' Sloped side: the start moves by heheight/Tan + heheight/Sin. At a pitch of
                    ' PI/4 and heheight 1, that is 1 + 1.414 = 2.414.
                    DOStartX = doOffX + heheight / Tan(pitch) + heheight / Sin(pitch)
                Else
                    DOStartX = doOffX + hewidth
                End If
            Case WindowTypes.Dome
                DOStartX = doOffX + heheight / Tan(pitch) + hewidth / Sin(pitch)
            Case WindowTypes.PolyDome
                DOStartX = doOffX + heheight / Tan(pitch) + heheight / Sin(pitch)
            Case WindowTypes.BowString
                glen = doOffY - radiusvert + glassHeight - heheight
                ' Half-chord by Pythagoras: the start is half the window width less the root of
                ' glen squared minus the vertical distance squared. For example, glen 10 and
                ' distance 6 give 8, so a window 30 wide starts at 15 - 8 = 7.
                DOStartX = owindow.Width / 2 - Sqrt((glen ^ 2) - ((doOffY + heheight - radiusvert) ^ 2))

            Case WindowTypes.GableShape
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    ' glen is the distance from the pivot, offset by radiusvert, to the glass
                    ' corner, shortened by heheight. The start X follows from the same
                    ' right-triangle relation measured back from the right edge.
                    glen = Sqrt(((owindow.Width - doOffX - radiusvert) ^ 2) + ((doOffY - radiusvert) ^ 2)) - heheight
                    DOStartX = owindow.Width - Sqrt((glen ^ 2) - ((doOffY - radiusvert + heheight) ^ 2)) - radiusvert
                Else
                    glen = Sqrt(((doOffX + sgwidthLastPass - radiusvert) ^ 2) + ((doOffY - radiusvert) ^ 2)) - heheight
                    DOStartX = doOffX + hewidth
                End If
            Case WindowTypes.Parabola
                glen = owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + doOffY + glassHeight - heheight
                DOStartX = owindow.Width / 2 - Sqrt((glen ^ 2) - ((owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + doOffY + heheight) ^ 2))
            Case WindowTypes.Arch
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    glen = Sqrt(((raO + owindow.Width - doOffX) ^ 2) + ((raN + doOffY) ^ 2)) - heheight
                    DOStartX = owindow.Width + raO - Sqrt((glen ^ 2) - ((raN + doOffY + heheight) ^ 2))
                Else
                    glen = Sqrt(((raO + doOffX + sgwidthLastPass) ^ 2) + ((raN + doOffY) ^ 2)) - heheight
                    DOStartX = doOffX + hewidth
                End If

            Case WindowTypes.Ellipse

                'Actually will vary depending on the max radius on the circle. Source dimension with this information is the shortside dimension. This will be Frame Shortside dimension if used in
                'a left frame.
                If Not IsNothing(owindow.Dimensions("Frame Radius")) And IsNothing(owindow.Dimensions("Frame Minor Radius")) Then
                    glen = doOffY - radiusvert + glassHeight - heheight
                    DOStartX = owindow.Dimensions("Frame Radius").Value - Sqrt((glen ^ 2) - ((doOffY + heheight - radiusvert) ^ 2))
                Else
                    ' With a minor radius present, glen is measured from the corner to the
                    ' minor-radius centre, and heheight is removed inside the root instead.
                    glen = Sqrt(((doOffY - radiusvert) ^ 2) + ((owindow.Dimensions("Frame Minor Radius").Value - doOffX) ^ 2))
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Sqrt(((glen - heheight) ^ 2) - ((doOffY + heheight - radiusvert) ^ 2))
                End If

            Case WindowTypes.Triangle
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    glen = Sqrt(((doOffY - radiusvert) ^ 2) + ((owindow.Dimensions("Frame Minor Radius").Value - doOffX) ^ 2))
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Sqrt(((glen - heheight) ^ 2) - ((doOffY + heheight - radiusvert) ^ 2))
                Else
                    glen = Sqrt(((doOffY - radiusvert) ^ 2) + ((owindow.Dimensions("Frame Minor Radius").Value - owindow.Width + doOffX + sgwidthLastPass) ^ 2))
                    DOStartX = doOffX + hewidth
                End If
            Case WindowTypes.Cathedral
                ' Cathedral arcs are centred raO and raN from the window's mid-width. The opening
                ' is symmetric about that centre, so the width below is twice one side.
                glen = Sqrt((raO ^ 2) + ((raN + (doOffY + glassHeight)) ^ 2)) - heheight
                DOStartX = owindow.Width / 2 + raO - Sqrt((glen ^ 2) - ((raN + doOffY + heheight) ^ 2))
            Case WindowTypes.L_Shape
                ' Offset along a 30 degree edge: heheight / Cos(30°). For example, 1 gives about
                ' 1.155, and the width loses that amount twice.
                DOStartX = doOffX + heheight / Cos(Math.PI / 180 * 30)
            Case WindowTypes.GothicArch
                DOStartX = doOffX + heheight / Tan(pitch) + hewidth / Sin(pitch)
            Case WindowTypes.Octagon
                '///// GET DAYLIGHT OPENING COORDINATES OF THIS SHAPE /////
                If Not IsNothing(segcomp) Then
                    ' The ±999 sentinels assume segment coordinates fall inside that range. Start
                    ' points feed the minimums and end points feed the maximums.
                    minx = 999
                    miny = 999
                    maxy = -999
                    maxx = -999
                    ' Only compensated segments that carry a LineSeg contribute to the bounds.
                    For Each seg In segcomp
                        If Not IsNothing(seg.LineSeg) Then
                            ls = New LineSegment(seg.StartPoint.X, seg.StartPoint.Y, seg.EndPoint.X, seg.EndPoint.Y)
                            If ls.StartX < minx Then
                                minx = ls.StartX
                            End If
                            If ls.StartY < miny Then
                                miny = ls.StartY
                            End If
                            If ls.EndX > maxx Then
                                maxx = ls.EndX
                            End If
                            If ls.EndY > maxy Then
                                maxy = ls.EndY
                            End If
                        End If
                    Next
                    ' The Octagon takes both outputs from the segment bounds here, which is why
                    ' its width case below is empty.
                    sgwidth = maxx - minx
                    sgheight = maxy - miny
                    DOStartX = minx
                    DOWidth = sgwidth
                Else
                    DOStartX = doOffX + hewidth
                End If
            Case Else
                DOStartX = doOffX + hewidth
        End Select

        Select Case windowType

            Case WindowTypes.RectCircle1Radius
                ' One sloped side loses its pitch terms and the straight side loses hewidth.
                DOWidth = sgwidthLastPass - heheight / Tan(pitch) - heheight / Sin(pitch) - hewidth
            Case WindowTypes.Dome
                ' Dome shapes lose the sloped reduction on both sides.
                DOWidth = sgwidthLastPass - 2 * heheight / Tan(pitch) - 2 * hewidth / Sin(pitch)
            Case WindowTypes.PolyDome
                DOWidth = sgwidthLastPass - 2 * heheight / Tan(pitch) - 2 * hewidth / Sin(pitch)
            Case WindowTypes.BowString
                ' Twice the half-chord worked out for the start. In the earlier example that is 2
                ' × 8 = 16.
                DOWidth = 2 * Sqrt((glen ^ 2) - ((doOffY + heheight - radiusvert) ^ 2))
            Case WindowTypes.GableShape
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    DOWidth = Sqrt((glen ^ 2) - ((doOffY - radiusvert + heheight) ^ 2)) + radiusvert - (owindow.Width - (doOffX + sgwidthLastPass) + hewidth)
                Else
                    'This adjustment is required because this window type considers LightSpeed offset as critical dimension. For these windows rather than offsetting the frame along the pitch by the side
                    'offset, the LightSpeed dimensions that were intended to be offset and that are provided to the customer are actually laid vertical to the pitch, so the LightSpeed Siding dimensions with
                    'this window type vary more than others.
                    DOWidth = Sqrt((glen ^ 2) - ((doOffY + hewidth - radiusvert) ^ 2)) - DOStartX + radiusvert
                End If
            Case WindowTypes.Parabola
                DOWidth = 2 * Sqrt((glen ^ 2) - ((owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + doOffY + heheight) ^ 2))
            Case WindowTypes.Arch
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    ' The right margin (window width less the glass's right edge) plus hewidth is
                    ' taken off the span from the start.
                    DOWidth = owindow.Width - DOStartX - (owindow.Width - doOffX - sgwidthLastPass) - hewidth
                Else
                    DOWidth = Sqrt((glen ^ 2) - ((raN + doOffY + heheight) ^ 2)) - raO - DOStartX
                End If
            Case WindowTypes.Ellipse
                ' Symmetric shape: the start is taken off both sides. For example, width 40 and
                ' start 5 give 30. This only holds because DOStartX is still relative here.
                DOWidth = owindow.Width - 2 * DOStartX
            Case WindowTypes.Triangle
                If owindow.Facing = FacingTypes.Left_Facet_F Then
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt(((glen - heheight) ^ 2) - ((doOffY + heheight - radiusvert) ^ 2)) - (owindow.Width - (doOffX + sgwidthLastPass) + hewidth)
                Else
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt(((glen - heheight) ^ 2) - ((doOffY + heheight - radiusvert) ^ 2)) - (doOffX + hewidth)
                End If
            Case WindowTypes.Cathedral
                DOWidth = 2 * (Sqrt((glen ^ 2) - ((raN + doOffY + heheight) ^ 2)) - raO)
            Case WindowTypes.L_Shape
                DOWidth = sgwidthLastPass - 2 * heheight / Cos(Math.PI / 180 * 30)
            Case WindowTypes.GothicArch
                DOWidth = sgwidthLastPass - 2 * heheight / Tan(pitch) - 2 * hewidth / Sin(pitch)
            Case WindowTypes.Octagon
                'Do nothing because sgwidth has been calculated above
            Case Else
                ' Every other shape loses hewidth on each side. For example, 30 - 2 × 0.5 = 29.
                DOWidth = sgwidthLastPass - 2 * hewidth
        End Select

        ' This runs only after the width formulas, because several of them use the relative
        ' DOStartX.
        DOStartX = DOStartX + owindow.StartX

        Dim oaStartX As Single, oaWidth As Single
        ' With compensated segments, both outputs take the overall start and width of the first
        ' one. When the glass has no segment list, or it yields no compensated segments, the
        ' per-shape results worked out above stand.
        If Not IsNothing(segcomp) AndAlso segcomp.Length > 0 Then
            oaStartX = segcomp(0).OAStartX
            oaWidth = segcomp(0).OAWidth
            DOStartX = oaStartX
            DOWidth = oaWidth
        End If

        ' Callers use the ByRef DOStartX and DOWidth; the function itself returns whatever pitchx
        ' holds.
        GetDOWidth = pitchx

    End Function


#End Region

#End Region

End Class
