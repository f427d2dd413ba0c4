' Works out where a grille pattern may be drawn in a piece of glass, and drives that glass's
' question set. GetDOHeight turns the window's frame dimensions, the glass bounds and the joinery
' bar offsets into a vertical start and height for the daylight opening. GetMaxNum counts how many
' divisions of a minimum size fit in a length. SetStandards and SetVisibility write answers,
' visibility and locks into the glass's questions. Both read the class-level JoineryI, window and
' glass. SetVisibility reassigns JoineryI when a division type is chosen, so anything that reads
' the field later sees the refreshed joinery.
Option Strict Off
Option Explicit On
Imports ZALDETIA.CommonLibrary.ClassLibrary
Imports ZALDETIA.Interface.InterfaceLibrary
Imports ZALDETIA.WindowClassLibrary.WindowClassLibrary
Imports ZALDETIA.RenderControl.RenderControl
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.CommonSubroutines
Imports ZALDETIA.CommonLibrary.CommonConstants


Partial Public Class GP12

    Inherits clsGrillePattern


    'Get the daylight opening start and height available for the pattern
    Private Function GetDOHeight(
        ByVal oGlass As Glass,
        ByVal owindow As AWindow,
        ByRef DOStartY As Single,
        ByRef DOHeight As Single,
        ByRef JoineryI As JoineryInfo) As Single

        ' The results come back through the ByRef DOStartY and DOHeight. A first Select sets the
        ' start from the window shape. A second Select sets the height, and some of its formulas
        ' reuse that start. The start is then made absolute. Finally, compensated segments, when
        ' present, replace both values.
        Dim GlassWidth As Single
        Dim GlassHeight As Single
        Dim GlassOffsetX As Single
        Dim GlassOffsetY As Single
        Dim SectionHeight As Single
        Dim CompSeg() As CompSegment
        Dim Segments As SegmentList

        Dim CompS As CompSettings

        Dim BarLength As Single

        Dim BarWidth As Single
        Dim LineSeg As LineSegment
        Dim CurSegment As CompSegment

        Dim PivotRadius As Single
        Dim CenterY As Single
        Dim PanicOpeningAngle As Single
        Dim RadiusPointOffset As Single
        Dim XAxis As Single
        Dim YAxis As Single



        'Draw to RP
        If (IsNothing(owindow.Dimensions("Frame Radius Point Offset")) = False) Then
            ' Falls back to the short-side dimension. If neither dimension exists, the offset
            ' stays 0.
            RadiusPointOffset = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf (IsNothing(owindow.Dimensions("Frame Short Side")) = False) Then
            RadiusPointOffset = owindow.Dimensions("Frame Short Side").Value
        End If


        ' Whichever pair is found first is used, and the Y value is read from the same naming
        ' style as the X value. With neither pair, both axes stay 0.
        If (IsNothing(owindow.Dimensions("Frame XA")) = False) Then
            XAxis = owindow.Dimensions("Frame XA").Value
            YAxis = owindow.Dimensions("Frame YA").Value
        ElseIf (IsNothing(owindow.Dimensions("Frame X-Axis")) = False) Then
            XAxis = owindow.Dimensions("Frame X-Axis").Value
            YAxis = owindow.Dimensions("Frame Y-Axis").Value
        End If

        ' The value goes straight into Cos and Tan, which take radians. With no pitch dimension it
        ' stays 0, so Cos gives 1 and Tan gives 0, and every angle term below reduces to a plain
        ' BarLength.
        If (IsNothing(owindow.Dimensions("Frame Pitch Angle")) = False) Then
            PanicOpeningAngle = owindow.Dimensions("Frame Pitch Angle").Value
        End If

        'Get glass offset related to window
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            ' Offsets are relative to the window origin, so the shape formulas below work in
            ' window-local coordinates until DOStartY is shifted back by owindow.StartY at the
            ' end.
            GlassOffsetX = oGlass.DOStartX - owindow.StartX
            GlassOffsetY = oGlass.DOStartY - owindow.StartY
        Else
            GlassOffsetX = oGlass.StartX - owindow.StartX
            GlassOffsetY = oGlass.StartY - owindow.StartY
        End If

        'Get glass dimensions
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            ' The same DivisionStartPoint test picks the size and the segment list, so the
            ' offsets, size and segments always describe the same daylight or glass boundary.
            GlassWidth = oGlass.DOWidth
            GlassHeight = oGlass.DOHeight
            Segments = oGlass.DOSegments
        Else
            GlassWidth = oGlass.Width
            GlassHeight = oGlass.Height
            Segments = oGlass.GlassSegments
        End If


        'Adjusts the pattern offset by the bar width and height offsets
        BarWidth = JoineryI.LightSpeedWidthOffset
        BarLength = JoineryI.LightSpeedHeightOffset
        ' Head and sill use the height offset and the side uses the width offset, each negated,
        ' before CalcCompLengths applies them to every segment.
        CompS.HeadO = -BarLength
        CompS.SideO = -BarWidth
        CompS.SillO = -BarLength

        Dim CPs() As CompSegment
        ' When the glass has no segment list, CPs stays Nothing. The LightSpeed branch then uses
        ' its fallback inset, and the final override is skipped.
        If Not (IsNothing(Segments)) Then
            CompSeg = GetCompSegments(Segments, oGlass.GlassShape, oGlass.GlassFacing)
            CPs = CalcCompLengths(CompSeg, CompS)
        End If


        'Based on the shape, get the DO start and height
        Select Case owindow.WindowType
            Case WindowTypes.Pentagon
                ' On a sloped edge the bar offset is divided by Cos and gains a BarWidth * Tan
                ' term. With angle 0 and BarLength 1 this is GlassOffsetY + 1, the same as the
                ' default case.
                DOStartY = GlassOffsetY + BarLength / Cos(PanicOpeningAngle) + BarWidth * Tan(PanicOpeningAngle)
            Case WindowTypes.LightSpeed
                If Not IsNothing(CPs) Then
                    Dim Xmin, Ymin, Xmax, Ymax, OBase, OHeight As Single
                    ' The ±999 values seed a running bounding box, and the first segment with a
                    ' line overwrites them.
                    Xmin = 999
                    Ymin = 999
                    Ymax = -999
                    Xmax = -999
                    ' Minimums are taken only from segment start points and maximums only from end
                    ' points. Segments without a LineSeg are skipped.
                    For Each CurSegment In CPs
                        If Not IsNothing(CurSegment.LineSeg) Then


                            LineSeg = New LineSegment(CurSegment.StartPoint.X, CurSegment.StartPoint.Y, _
                                                      CurSegment.EndPoint.X, CurSegment.EndPoint.Y)


                            If LineSeg.StartX < Xmin Then
                                Xmin = LineSeg.StartX
                            End If
                            If LineSeg.StartY < Ymin Then
                                Ymin = LineSeg.StartY
                            End If
                            If LineSeg.EndX > Xmax Then
                                Xmax = LineSeg.EndX
                            End If
                            If LineSeg.EndY > Ymax Then
                                Ymax = LineSeg.EndY
                            End If

                        End If

                    Next
                    OBase = Xmax - Xmin
                    OHeight = Ymax - Ymin
                    ' The LightSpeed case in the second Select is empty, so this height survives.
                    ' The compensated-segment override at the end can still replace it.
                    DOStartY = Ymin
                    DOHeight = OHeight


                Else

                    ' Without compensated segments, the opening is inset by BarLength at both top
                    ' and bottom.
                    DOStartY = GlassOffsetY + BarLength
                    DOHeight = GlassHeight - 2 * BarLength
                End If
            Case Else
                ' Every other shape starts one BarLength below the glass offset. Some height
                ' formulas below read this value before it is made absolute.
                DOStartY = GlassOffsetY + BarLength
        End Select

        Select Case owindow.WindowType
            Case WindowTypes.Trapezoid
                ' Each shape's height also falls back to Case Else, GlassHeight - 2 * BarLength.
                ' For example, a height of 40 with BarLength 1.5 gives 37.
                DOHeight = GlassHeight - BarLength - BarLength / Cos(PanicOpeningAngle) - BarWidth * Tan(PanicOpeningAngle)
            Case WindowTypes.Rectangle
                DOHeight = GlassHeight - BarLength - (BarLength / Cos(PanicOpeningAngle))
            Case WindowTypes.Old_English
                DOHeight = GlassHeight - BarLength - BarLength / Cos(PanicOpeningAngle) - BarWidth * Tan(PanicOpeningAngle)
            Case WindowTypes.Pentagon
                ' Both top and bottom are sloped here, so the angle terms appear twice. For
                ' example, GlassHeight 40, BarLength 1, BarWidth 1 and angle 0 give 40 - 2 - 0 =
                ' 38.
                DOHeight = GlassHeight - 2 * BarLength / Cos(PanicOpeningAngle) - 2 * BarWidth * Tan(PanicOpeningAngle)
            Case WindowTypes.Trapezoid_French
                DOHeight = GlassHeight - BarLength - (BarLength / Cos(PanicOpeningAngle))
            Case WindowTypes.Angle_Left_Front
                If owindow.Facing = FacingTypes.Facing_Out Then
                    ' SectionHeight is the distance from the radius point to the glass corner,
                    ' shortened by BarLength. Sqrt(r² - dx²) then gives the arc's height at the
                    ' bar-inset x, and the inset start is subtracted from it. For example, facing
                    ' in with offsets 0, width 30, radius offset 0 and both bar offsets 1: r = 29,
                    ' Sqrt(841 - 1) ≈ 28.98, minus 1 ≈ 27.98. If dx exceeds r, Sqrt returns NaN.
                    SectionHeight = Sqrt((owindow.Width - GlassOffsetX - RadiusPointOffset) ^ 2 + (GlassOffsetY - RadiusPointOffset) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                                (owindow.Width - (GlassOffsetX + GlassWidth) - RadiusPointOffset + BarWidth) ^ 2)) _
                                - _
                                (GlassOffsetY - RadiusPointOffset + BarLength)
                Else

                    ' This is the mirror of the facing-out formula: horizontal distances are
                    ' measured from the glass's left edge rather than from the window's right
                    ' edge.
                    SectionHeight = Sqrt((GlassOffsetX + GlassWidth - RadiusPointOffset) ^ 2 + (GlassOffsetY - RadiusPointOffset) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                              (GlassOffsetX - RadiusPointOffset + BarWidth) ^ 2)) - _
                              (GlassOffsetY - RadiusPointOffset + BarLength)

                End If
            Case WindowTypes.Angle_Left_Back
                If owindow.Facing = FacingTypes.Facing_Out Then
                    ' Here SectionHeight is a horizontal distance, not a hypotenuse. The height
                    ' adds the arc term to DOStartY from the first Select, which is still
                    ' window-local at this point.
                    SectionHeight = owindow.Width - GlassOffsetX - BarWidth - RadiusPointOffset
                    DOHeight = (owindow.Height - owindow.Width + RadiusPointOffset - DOStartY + _
                                Sqrt((SectionHeight) ^ 2 - _
                                (owindow.Width - (GlassOffsetX + GlassWidth) - RadiusPointOffset + BarWidth) ^ 2))
                Else

                    SectionHeight = GlassOffsetX + GlassWidth - RadiusPointOffset - BarWidth
                    DOHeight = (owindow.Height - owindow.Width + RadiusPointOffset - DOStartY + _
                                Sqrt((SectionHeight) ^ 2 - _
                                (GlassOffsetX - RadiusPointOffset + BarWidth) ^ 2))
                End If
            Case WindowTypes.Angle_Right_Front
                If owindow.Facing = FacingTypes.Facing_Out Then
                    ' XAxis and YAxis move the origin to the arc's centre, so they are added to
                    ' the glass offsets. The result subtracts YAxis plus the window-local start
                    ' from the first Select.
                    SectionHeight = Sqrt((XAxis + owindow.Width - GlassOffsetX - GlassWidth) ^ 2 + _
                                                    (YAxis + GlassOffsetY + GlassHeight) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                                (XAxis + owindow.Width - (GlassOffsetX + GlassWidth) + BarWidth) ^ 2)) - _
                                (YAxis + DOStartY)
                Else

                    SectionHeight = Sqrt((XAxis + GlassOffsetX) ^ 2 + _
                                                    (YAxis + GlassOffsetY + GlassHeight) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                            (XAxis + GlassOffsetX + BarWidth) ^ 2)) - (YAxis + DOStartY)
                End If
            Case WindowTypes.Angle_Right_Back
                If owindow.Facing = FacingTypes.Facing_Out Then
                    SectionHeight = Sqrt(((XAxis) + owindow.Width - GlassOffsetX) ^ 2 + _
                                                    (YAxis + GlassOffsetY) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                                (XAxis + owindow.Width - (GlassOffsetX + GlassWidth) + BarWidth) ^ 2)) - _
                                (YAxis + DOStartY)
                Else

                    SectionHeight = Sqrt(((XAxis) + GlassOffsetX + GlassWidth) ^ 2 + _
                                                    (YAxis + GlassOffsetY) ^ 2) - BarLength
                    DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                            (XAxis + GlassOffsetX + BarWidth) ^ 2)) - (YAxis + DOStartY)
                End If

            Case WindowTypes.Gothic_Left
                If owindow.Facing = FacingTypes.Facing_Out Then
                    ' This reads the Frame Major Radius dimension without a Nothing check.
                    ' BarLength is removed inside the square root and once more at the end, rather
                    ' than from SectionHeight.
                    SectionHeight = Sqrt((owindow.StartX + owindow.Width - GlassOffsetX - GlassWidth) ^ 2 + _
                                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height + GlassOffsetY + GlassHeight) ^ 2)
                    DOHeight = (Sqrt((SectionHeight - BarLength) ^ 2 - _
                                    (owindow.StartX + owindow.Width - GlassOffsetX - GlassWidth + BarWidth) ^ 2)) - _
                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - (GlassOffsetY - owindow.StartY) - BarLength
                Else
                    SectionHeight = Sqrt((GlassOffsetX - owindow.StartX) ^ 2 + _
                                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height + GlassOffsetY + GlassHeight) ^ 2)


                    DOHeight = (Sqrt((SectionHeight - BarLength) ^ 2 - _
                                    (GlassOffsetX - owindow.StartX + BarWidth) ^ 2)) - _
                                    (owindow.Dimensions("Frame Major Radius").Value - owindow.Height) - (GlassOffsetY - owindow.StartY) - BarLength
                End If
            Case WindowTypes.Gothic_Right
                ' Gothic_Right and Worship_Lancet_Left use the same formula. The horizontal term
                ' is XAxis alone, with no glass offset or BarWidth.
                SectionHeight = Sqrt((XAxis) ^ 2 + _
                                                (YAxis + (GlassOffsetY + GlassHeight)) ^ 2) - BarLength


                DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                                (XAxis) ^ 2)) - YAxis - DOStartY

            Case WindowTypes.Worship_Lancet_Left
                SectionHeight = Sqrt((XAxis) ^ 2 + _
                                                (YAxis + (GlassOffsetY + GlassHeight)) ^ 2) - BarLength


                DOHeight = (Sqrt((SectionHeight) ^ 2 - _
                                (XAxis) ^ 2)) - YAxis - DOStartY

            ' This case is left empty so the height from the bounding box or its fallback above is
            ' kept.
            Case WindowTypes.LightSpeed

            ' The listed shapes get the same symmetric inset as Case Else.
            Case WindowTypes.Arch_Left_Top, WindowTypes.Arch_Right_Bottom, WindowTypes.Arch_Left_Bottom, WindowTypes.Arch_Left_Right_Bottom, WindowTypes.Arch_Right_Top _
                , WindowTypes.Arch_Left_Top_Right_Bottom, WindowTypes.Arch_Right_Left_Bottom, WindowTypes.Worship_Lancet_Right, WindowTypes.Arch_Right_Left_Top, WindowTypes.Circle, WindowTypes.Polygon _
                , WindowTypes.Ellipse, WindowTypes.Tombstone
                DOHeight = GlassHeight - (2 * BarLength)
            Case Else
                DOHeight = GlassHeight - (2 * BarLength)

        End Select
        ' Converts the start back to absolute coordinates. This happens before the override below,
        ' so override values are used exactly as CPs holds them.
        DOStartY = DOStartY + owindow.StartY

        ' Whenever any compensated segment exists, the first one's OAStartY and OAHeight replace
        ' the result for every window type, not only LightSpeed.
        If Not IsNothing(CPs) Then
            If CPs.Length > 0 Then
                PivotRadius = CPs(0).OAHeight
                CenterY = CPs(0).OAStartY
                'Get the daylight detail
                DOStartY = CenterY
                DOHeight = PivotRadius
            End If
        End If

    End Function

    ''' <summary>
    ''' Counts lites of at least MinLength that fit in DOLength with a bar of Grilleapp.BarThickness
    ''' between neighbours. CInt rounds the estimate to the nearest whole number, so it can
    ''' overshoot. For example, L 100, T 1 and M 9.5 give 101 / 10.5 ≈ 9.62, which rounds to 10.
    ''' </summary>
    Private Function GetMaxNum(ByVal DOLength As Single, ByVal MinLength As Single) As Integer
        Dim BarThickness As Single
        Dim c As Integer
        BarThickness = Grilleapp.BarThickness

        Try
            c = CInt((DOLength + BarThickness) / (MinLength + BarThickness))
            ' Undoes an overshoot. Continuing the example, (100 - 9) / 10 = 9.1 is below 9.5, so c
            ' becomes 9. With M 10, 101 / 11 rounds to 9, and (100 - 8) / 9 ≈ 10.2 keeps 9. Only
            ' one step down is ever taken.
            If (DOLength - BarThickness * (c - 1)) / c < MinLength Then c = c - 1

        Catch
        End Try


        ' If CInt throws, for instance on an infinite quotient when MinLength + BarThickness is 0,
        ' the exception is swallowed and c keeps its initial 0.
        GetMaxNum = c
    End Function

    ''' <summary>
    ''' Applies preset counts and a pattern configuration to the glass's questions when
    ''' SetRenaissanceStandards reports standards for this glass. Otherwise it hides the Typical
    ''' division type. The Number High writes depend on the class-level JoineryI.
    ''' </summary>
    Private Sub SetStandards(ByVal oGlass As Glass)

        Dim NumWide As Integer
        Dim NumHigh As Integer
        Dim RadBars As Integer
        Dim NumSpokes As Integer
        Dim PatternConfiguration As PatternConfiguration
        Dim SetAns As Answer
        Dim SetQ As Question
        Dim SetOneAnswerOnly As Boolean
        Dim StandardsFound As Boolean
        Dim WindowType As WindowTypes
        Dim Wwide As Single
        Dim Whigh As Single

        If oGlass.GlassShape = WindowTypes.Custom_Shape Then
            WindowType = window.WindowType
        Else
            WindowType = oGlass.GlassShape
        End If

        StandardsFound = False
        SetOneAnswerOnly = False
        Wwide = window.Width
        Whigh = window.Height
        ' Only the True/False result gates the writes below. The count variables start at 0, so a
        ' count left at 0 fails the > 0 tests.
        StandardsFound = SetRenaissanceStandards(oGlass, NumWide, NumHigh, RadBars, NumSpokes, PatternConfiguration)
        If StandardsFound = True Then

            ' Answers are looked up by the count's string form, so a value of 3 selects the answer
            ' keyed "3".
            If NumWide > 0 Then
                oGlass.Questions("Number Wide").CurrentAnswer = _
                        oGlass.Questions("Number Wide").Answers(CStr(NumWide))
            End If
            ' A NumHigh of 0 is written only under NumberHighByRectangle. Every other reference
            ' needs at least 1. Both paths leave Number High alone when UnlockLowerPattern is set.
            If NumHigh >= 0 Then
                If JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle Then
                    If JoineryI.UnlockLowerPattern = False Then
                        oGlass.Questions("Number High").CurrentAnswer = _
                        oGlass.Questions("Number High").Answers(CStr(NumHigh))
                    End If
                Else
                    If NumHigh > 0 Then
                        If JoineryI.UnlockLowerPattern = False Then
                            oGlass.Questions("Number High").CurrentAnswer = _
                            oGlass.Questions("Number High").Answers(CStr(NumHigh))
                        End If
                    End If
                End If

            End If
            ' Unlike the wide count and the spokes, 0 radius bars is applied.
            If RadBars >= 0 Then
                oGlass.Questions("Number of Radius Bars").CurrentAnswer = _
                      oGlass.Questions("Number of Radius Bars").Answers(CStr(RadBars))

            End If
            If NumSpokes > 0 Then
                oGlass.Questions("Number of Spokes").CurrentAnswer = _
                        oGlass.Questions("Number of Spokes").Answers(CStr(NumSpokes))
            End If
            ' Maps the enum to the answer's display name. A value outside the six cases leaves the
            ' current answer unchanged.
            Select Case PatternConfiguration
                Case GP12.PatternConfiguration.Standard
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                    oGlass.Questions("Pattern Configuration").Answers("Standard")
                Case GP12.PatternConfiguration.Ladder
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                    oGlass.Questions("Pattern Configuration").Answers("Ladder")
                Case GP12.PatternConfiguration.VerticalsEndAtHorizontal
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                       oGlass.Questions("Pattern Configuration").Answers("Verticals End at Horizontal")
                Case GP12.PatternConfiguration.ClosedHub
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                        oGlass.Questions("Pattern Configuration").Answers("Closed Hub")
                Case GP12.PatternConfiguration.SolidHub
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                       oGlass.Questions("Pattern Configuration").Answers("Solid Hub")
                Case GP12.PatternConfiguration.SplitHub
                    oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                     oGlass.Questions("Pattern Configuration").Answers("Split Hub")
            End Select

            Select Case PatternConfiguration
                Case GP12.PatternConfiguration.Ladder
                Case GP12.PatternConfiguration.Standard
                Case GP12.PatternConfiguration.VerticalsEndAtHorizontal
                    ' Converts the answers to lite counts before the minimum check. For example,
                    ' Number Wide 2 counted as bars gives 3, which is below 4, so Standard is
                    ' forced. Number High 1 at side with bars gives 1 + 1 + 1 = 3, which passes.
                    Dim tmpNumWide, tmpNumHigh As Single
                    tmpNumWide = oGlass.Questions("Number Wide").CurrentFloatValue
                    If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                        tmpNumWide = tmpNumWide + 1
                    End If
                    tmpNumHigh = oGlass.Questions("Number High").CurrentFloatValue
                    Select Case JoineryI.HorizontalDivisionReference
                        Case HorizontalDivisionReference.NumberHigh_At_Center
                        Case HorizontalDivisionReference.NumberHigh_At_Side
                            tmpNumHigh = tmpNumHigh + 1
                        Case HorizontalDivisionReference.NumberHighByRectangle
                            tmpNumHigh = tmpNumHigh + 2
                    End Select
                    If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars And _
                            Not (JoineryI.HorizontalDivisionReference = HorizontalDivisionReference.NumberHighByRectangle) Then
                        tmpNumHigh = tmpNumHigh + 1
                    End If
                    If ((tmpNumWide < 4) Or (tmpNumHigh < 3)) Then
                        oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                        oGlass.Questions("Pattern Configuration").Answers("Standard")
                    End If
                Case Else
            End Select

            ' Leaves early so the Typical-hiding branch runs only when no standards were found.
            Exit Sub
        Else

            ' Without standards, Typical is hidden. If it was the current choice, Custom replaces
            ' it so the question never shows a hidden answer.
            SetQ = oGlass.Questions("Grille Division Type")
            SetAns = SetQ.Answers("Typical")
            SetAns.Visible = False

            If SetQ.CurrentAnswer Is SetAns Then
                SetQ.CurrentAnswer = SetQ.Answers("Custom")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sets which of this glass's questions and answers are visible and locked. It first refreshes
    ''' the glass descriptions, then settles the division type, and when that is not None it
    ''' refreshes JoineryI and derives the pattern questions from it. It ends by hiding every
    ''' pattern-level question.
    ''' </summary>
    Private Sub SetVisibility(ByVal oGlass As Glass)

        Dim GlassCount As Integer
        Dim CurGlass As Integer
        GlassCount = glass.count
        CurGlass = 1
        Dim NumRadiusBars As Single
        Dim tmpAns As Answer
        Dim tmpQ As Question
        Dim tmpGlass As Glass
        Dim GlassDescription As String
        Dim RtnVal As Boolean
        Dim bAnswer As Boolean
        Dim ResetDlgFields As Boolean
        Dim i As Integer
        Dim GlassDataControl As Boolean
        Dim ShapeType As WindowTypes

        ' Glasses are matched by start position, not by reference, so descriptions for every glass
        ' are rebuilt only when the first glass is processed.
        If oGlass.StartX = glass.Item(0).StartX And
           oGlass.StartY = glass.Item(0).StartY Then
            ResetDlgFields = False
            For Each tmpGlass In glass
                GlassDescription = GetGlassDescription(tmpGlass, window.glass, window, JoineryI)
                ' Fields are reset for the first glass or any glass with a description. The flag
                ' is cleared after each call so one glass's reset never carries to the next.
                If Len(GlassDescription) > 0 Or CurGlass = 1 Then
                    ResetDlgFields = True
                End If
                SetGlassQuestionDescriptions(tmpGlass, GlassDescription, ResetDlgFields)
                ResetDlgFields = False
                GlassDescription = Nothing
                CurGlass = CurGlass + 1
            Next
        End If

        bAnswer = True
        ' With two or more glasses, only the first glass, matched by reference, keeps bAnswer
        ' True. Later glasses may have their division type locked below.
        If glass.Count >= 2 Then
            If oGlass Is glass.Item(0) Then
                bAnswer = True
            Else
                bAnswer = False
            End If
        End If

        ' None stays visible except on the last glass when every glass before it, scanned up to
        ' the first position match, has None. For example, with three glasses all set to None, the
        ' third cannot pick None.
        If glass.Count > 1 Then
            RtnVal = True
            If oGlass.StartX = glass.Item(glass.Count - 1).StartX And
               oGlass.StartY = glass.Item(glass.Count - 1).StartY Then
                RtnVal = False
                For i = 0 To glass.count - 1
                    If oGlass.StartX = glass.Item(i).StartX And
                      oGlass.StartY = glass.Item(i).StartY Then
                        Exit For

                    End If
                    If glass.Item(i).Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        RtnVal = True
                        Exit For
                    End If
                Next

            End If
            oGlass.Questions("Grille Division Type").Answers("None").Visible = RtnVal

        Else

            ' A single glass never offers None.
            oGlass.Questions("Grille Division Type").Answers("None").Visible = False
        End If
        If oGlass.GlassShape = WindowTypes.Custom_Shape Then
            ShapeType = window.WindowType
        Else
            ShapeType = oGlass.GlassShape
        End If


        ' Only these three shapes keep the choice from above. Every other shape is forced to a
        ' visible, locked None, which overrides the visibility just set.
        Select Case ShapeType
            Case WindowTypes.Triangle, WindowTypes.Worship_Lancet_Right, WindowTypes.Angle_Right_Front
                GlassDataControl = True
            Case Else
                GlassDataControl = False
                tmpQ = oGlass.Questions("Grille Division Type")
                tmpAns = tmpQ.Answers("None")
                tmpAns.Visible = True

                tmpQ.CurrentAnswer = tmpAns
                tmpQ.Locked = True
        End Select

        oGlass.Questions("Grille Division Type").Visible = True

        If JoineryI.CustomSpecifyValid Then
            oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = True
        Else
            oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = False
        End If
        ValidateCurrentAnswer(oGlass.Questions("Grille Division Type"))

        ' Typical locks every other question, with a case-sensitive test. The division type itself
        ' is locked only for a non-first glass when LockMultiDLODivisionType is set.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical", CompareMethod.Binary) > 0 Then
            For Each tmpQ In oGlass.Questions
                If UCase(tmpQ.BackendName) <> UCase("Grille Division Type") Then
                    tmpQ.Locked = True
                Else
                    If bAnswer = False Then
                        If JoineryI.LockMultiDLODivisionType Then tmpQ.Locked = True
                    End If
                End If
            Next
        Else
            ' Only the other questions are unlocked. A lock already set on the division type, as
            ' for the forced None, is left in place.
            For Each tmpQ In oGlass.Questions
                If UCase(tmpQ.BackendName) <> UCase("Grille Division Type") Then
                    tmpQ.Locked = False
                End If
            Next
        End If

        If UCase(oGlass.Questions("Grille Division Type").CurrentStringValue) <> "NONE" Then
            ' This replaces the class-level JoineryI, so the rest of this method and any later
            ' reader of the field use joinery resolved for this glass.
            JoineryI = GetJoineryTypeForPattern(oGlass)

            Dim tmpNumHigh, tmpHighALSide As Single
            tmpNumHigh = oGlass.Questions("Number High").CurrentFloatValue
            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                tmpNumHigh = tmpNumHigh + 1
            End If
            Select Case ShapeType
                Case WindowTypes.Triangle
                    oGlass.Questions("Pattern Configuration").Visible = False
                Case Else
                    oGlass.Questions("Pattern Configuration").Visible = True
                    ' The Solid Hub answer is offered only when the joinery allows solid hubs.
                    oGlass.Questions("Pattern Configuration").Answers("Solid Hub").Visible = JoineryI.SolidHubSettings.SolidHubValid
            End Select

            ' Legacy bar answers are turned into a pattern configuration. Both are then forced to
            ' N/A and hidden, so this mapping acts only on values still holding a bar choice.
            If oGlass.Questions("Horizontal Bars").CurrentStringValue <> "N/A" And
                oGlass.Questions("Vertical Bars").CurrentStringValue <> "N/A" Then
                Select Case oGlass.Questions("Horizontal Bars").CurrentStringValue

                    Case "Run Through"
                        Select Case oGlass.Questions("Vertical Bars").CurrentStringValue
                            Case "End at Horizontal Bar"
                                oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                                oGlass.Questions("Pattern Configuration").Answers("Verticals End at Horizontal")

                            Case "End at Radius Bar"
                                oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                                oGlass.Questions("Pattern Configuration").Answers("Standard")

                            Case "None"


                        End Select
                    Case "Ladder"
                        oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                                oGlass.Questions("Pattern Configuration").Answers("Ladder")

                    Case "None"
                        oGlass.Questions("Pattern Configuration").CurrentAnswer = _
                            oGlass.Questions("Pattern Configuration").Answers("Standard")
                End Select
            End If


            oGlass.Questions("Horizontal Bars").Answers("N/A").Visible = True
            oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("N/A")
            oGlass.Questions("Vertical Bars").Answers("N/A").Visible = True
            oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("N/A")

            oGlass.Questions("Horizontal Bars").Visible = False
            oGlass.Questions("Vertical Bars").Visible = False

            oGlass.Questions("Number Wide").Visible = True
            oGlass.Questions("Number High").Visible = True
            ' UnlockLowerPattern reopens Number High even if the Typical branch locked it.
            If JoineryI.UnlockLowerPattern Then oGlass.Questions("Number High").Locked = False

            Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue

                Case "Closed Hub", "Solid Hub", "Split Hub"

                    Select Case ShapeType
                        Case WindowTypes.Triangle

                        Case Else
                            tmpHighALSide = 0
                            Select Case JoineryI.HorizontalDivisionReference
                                Case HorizontalDivisionReference.NumberHigh_At_Center
                                    tmpHighALSide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1
                                Case HorizontalDivisionReference.NumberHigh_At_Side
                                    tmpHighALSide = 0
                                Case HorizontalDivisionReference.NumberHighByRectangle
                                    tmpHighALSide = 0
                            End Select
                            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                                If tmpHighALSide > 0 Then
                                    tmpHighALSide = tmpHighALSide - 1
                                End If
                            End If
                    End Select
            End Select
            oGlass.Questions("Number of Radius Bars").Visible = True
            Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue

                ' Hub configurations derive the radius bars from Number Wide and lock the answer.
                ' CInt rounds half to even: under Daylight_Opening, Number Wide 5 gives 1.5, which
                ' becomes 2, and 7 gives 2.5, which also becomes 2. Counted as bars, Number Wide 5
                ' gives 6 / 2 - 1 = 2.
                Case "Closed Hub", "Solid Hub", "Split Hub"
                    Select Case ShapeType
                        Case WindowTypes.Angle_Right_Front
                            If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                ' For this shape, each lite except one gets a radius bar. Under
                                ' bar counting, the + 1 - 1 leaves Number Wide unchanged.
                                NumRadiusBars = CInt(oGlass.Questions("Number Wide").CurrentFloatValue - 1)
                            Else
                                NumRadiusBars = CInt(oGlass.Questions("Number Wide").CurrentFloatValue + 1 - 1)
                            End If
                            oGlass.Questions("Number of Radius Bars").CurrentAnswer = _
                                oGlass.Questions("Number of Radius Bars").Answers(CStr(NumRadiusBars))
                            oGlass.Questions("Number of Radius Bars").Locked = True
                        Case Else
                            If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                NumRadiusBars = CInt((oGlass.Questions("Number Wide").CurrentFloatValue / 2) - 1)
                            Else
                                NumRadiusBars = CInt(((oGlass.Questions("Number Wide").CurrentFloatValue + 1) / 2) - 1)
                            End If

                            oGlass.Questions("Number of Radius Bars").CurrentAnswer = _
                                 oGlass.Questions("Number of Radius Bars").Answers(CStr(NumRadiusBars))
                            oGlass.Questions("Number of Radius Bars").Locked = True
                    End Select

            End Select

            ' Triangles show neither radius bars nor spokes.
            Select Case ShapeType
                Case WindowTypes.Triangle
                    oGlass.Questions("Number of Radius Bars").Visible = False
            End Select

            Select Case ShapeType
                Case WindowTypes.Triangle
                    oGlass.Questions("Number of Spokes").Visible = False
                Case Else
                    tmpQ = oGlass.Questions("Number of Spokes")
                    If Not (IsNothing(tmpQ)) Then

                        tmpQ.Visible = True
                        ' The single-spoke answer is shown for Angle_Right_Front and hidden for
                        ' Worship_Lancet_Right. Other shapes keep its current visibility.
                        tmpAns = tmpQ.Answers("1")
                        If Not (IsNothing(tmpAns)) Then
                            Select Case ShapeType
                                Case WindowTypes.Angle_Right_Front
                                    tmpAns.Visible = True
                                Case WindowTypes.Worship_Lancet_Right
                                    tmpAns.Visible = False
                            End Select
                        End If

                    End If

            End Select
        Else
            ' With None, only the division type stays visible. This comparison is case-sensitive,
            ' unlike the UCase tests above.
            For Each tmpQ In oGlass.Questions
                If tmpQ.BackendName = "Grille Division Type" Then

                Else
                    tmpQ.Visible = False
                End If
            Next
        End If

        ' These calls run after all the settings above, so they see the final state. The
        ' bring-through pass runs both before and after the specify pass.
        SetAnswerVisibility(oGlass)
        SetBringThroughVisibility(oGlass)
        SetSpecifyVisibility(oGlass)
        SetBringThroughVisibility(oGlass)
        ValidateCurrentAnswers(oGlass)
        ' This is the pattern-level Questions collection, not oGlass.Questions. Each of its
        ' questions is hidden, which leaves the per-glass questions as the visible set.
        For Each tmpQ In Questions
            tmpQ.Visible = False
        Next
    End Sub


End Class
