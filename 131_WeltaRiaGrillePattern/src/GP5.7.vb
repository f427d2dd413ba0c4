' Part of the GP5 grille pattern, working out how a glass is divided into lites and where its bars
' sit, from the glass's question answers and the settings in JoineryI. GetDivisionWideHigh and
' GetActualLitesWideHigh turn the "Number Wide" and "Number High" answers into lite counts. They
' add one when the reference counts bars rather than daylight openings, and switch to ladder
' counts when ladder bars are specified. getBarthickness builds one thickness per bar, which is
' one fewer than the lite count. GetDOWidth finds the left edge and width across which bars are
' spread, using shape-specific geometry shrunk by the lite offsets. Comp segment values replace
' that result whenever any exist.
Imports System.Math
Imports WeltaRia.Draw.Shapes
Imports WeltaRia.Draw.Algebra
Imports WeltaRia.Draw
Imports WeltaRia.RenderControl
Imports WeltaRia
Imports ZALDETIA.Paradigm.Data
Imports ZALDETIA.Paradigm

Partial Public Class GP5
    Inherits clsGrillePattern

    ''' <summary>
    ''' Results come back through the ByRef arguments. For example, a "Number Wide" answer of 2
    ''' gives ActualWide 2 under a Daylight_Opening reference and 3 under any other reference. CInt
    ''' rounds any fractional answer to the nearest whole number.
    ''' </summary>
    Public Sub GetDivisionWideHigh(ByVal oGlass As Glass, ByRef ActualWide As Integer, ByRef ActualHigh As Integer, Optional ByRef ActualLowerWide As Integer = 0)

        Dim i As Integer
        Dim bLadderSpecified As Boolean

        'First Cycle through the actual wide vales to get the number of segments for the ladder loop
        Select Case JoineryI.NumberWideReference
            Case WideHighReference.Daylight_Opening
                ActualWide = CInt(oGlass.Questions.Item("Number Wide").CurrentFloatValue)
                ActualLowerWide = CInt(oGlass.Questions.Item("Lower Number Wide").CurrentFloatValue)
            Case Else
                ActualWide = CInt(oGlass.Questions.Item("Number Wide").CurrentFloatValue) + 1
                ActualLowerWide = CInt(oGlass.Questions.Item("Lower Number Wide").CurrentFloatValue) + 1
        End Select

        ' Only "Specify" division types can replace the counts. The loop walks "Vertical Specify
        ' 1", "Vertical Specify 2", and so on until a lookup returns Nothing. It stops at the
        ' first visible bar whose matching "Vertical Changed" answer is TRUE in any letter case.
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            'assume no ladder vertical bars specified as default
            bLadderSpecified = False
            i = 1
            While Not oGlass.Questions.Item("Vertical Specify " & i) Is Nothing
                If oGlass.Questions.Item("Vertical Specify " & i).Visible AndAlso UCase(oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue) = "TRUE" Then
                    bLadderSpecified = True 'we found a ladder bar so we can exit the loop
                    Exit While
                End If
                i += 1
            End While
            ' InStr matches substrings, so "Left & Right" adds both sides. For example, Ladder
            ' Count Left 2 and Right 1 give ActualWide = 1 + 2 + 1 = 4. ActualLowerWide keeps its
            ' reference-based value.
            If bLadderSpecified AndAlso oGlass.Questions.Item("Horizontal Bars").CurrentStringValue = "None" Then
                'There is no horizontal grille, It will be 1 wide plus the number of bars that are left or right
                ActualWide = 1
                If InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Left") > 0 Then ActualWide += CInt(1 * oGlass.Questions.Item("Ladder Count Left").CurrentFloatValue)
                If InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Right") > 0 Then ActualWide += CInt(1 * oGlass.Questions.Item("Ladder Count Right").CurrentFloatValue)
            End If
        End If

        Select Case JoineryI.NumberHighReference
            Case WideHighReference.Daylight_Opening
                ActualHigh = CInt(oGlass.Questions.Item("Number High").CurrentFloatValue)
            Case Else
                ActualHigh = CInt(oGlass.Questions.Item("Number High").CurrentFloatValue) + 1
        End Select

        ' Repeats the ladder scan for horizontal bars. bLadderSpecified is reset first, so a
        ' vertical result cannot leak into the height decision.
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            'assume no ladder horizontal specified as default
            bLadderSpecified = False
            i = 1
            While Not oGlass.Questions.Item("Horizontal Specify " & i) Is Nothing
                If oGlass.Questions.Item("Horizontal Specify " & i).Visible AndAlso UCase(oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue) = "TRUE" Then
                    bLadderSpecified = True 'we found a ladder bar so we can exit the loop
                    Exit While
                End If
                i += 1
            End While
            ' A NewEngland ladder type keeps the reference-based ActualHigh. For other types the
            ' ladder count replaces it, but only when there are no vertical bars.
            If bLadderSpecified And Not JoineryI.LadderType = LadderType.NewEngland Then
                'There is no vertical grille, It will be 1 tall plus the number of bars that are top and/or bottom
                If oGlass.Questions.Item("Vertical Bars").CurrentStringValue = "None" Then
                    ActualHigh = 1
                    ' For example, "Top & Bottom" with Ladder Count Head 1 and Sill 2 gives
                    ' ActualHigh = 1 + 1 + 2 = 4.
                    If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 Then ActualHigh += CInt(1 * (oGlass.Questions.Item("Ladder Count Head").CurrentFloatValue))
                    If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then ActualHigh += CInt(1 * (oGlass.Questions.Item("Ladder Count Sill").CurrentFloatValue))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike GetDivisionWideHigh, this uses the single "Ladder Count" answer and exact string
    ''' matches on the bar placement. With a "Number_Of_Bars" reference, 2 bars become 3 lites.
    ''' </summary>
    Private Sub GetActualLitesWideHigh(ByVal oGlass As Glass, ByRef NumWide As Integer, ByRef NumHigh As Integer)

        NumWide = CInt(oGlass.Questions.Item("Number Wide").CurrentFloatValue)
        NumHigh = CInt(oGlass.Questions.Item("Number High").CurrentFloatValue)

        If JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars Then NumWide = NumWide + 1
        If JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars Then NumHigh = NumHigh + 1

        ' For TopOnly, TopOnly_Prairie and NewEngland ladders with a Specify division, only the
        ' height is replaced, by the ladder legs plus one. NumWide keeps its reference-based
        ' value. Because Or and And do not short-circuit, the question lookup here always runs.
        If (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.TopOnly_Prairie Or JoineryI.LadderType = LadderType.NewEngland) And InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            'TopOnly Does not have number high, just its legs
            NumHigh = CInt(oGlass.Questions.Item("Ladder Count").CurrentFloatValue) + 1
        Else
            If oGlass.Questions.Item("Horizontal Bars").CurrentStringValue = "None" Then
                ' For example, "Left & Right" with Ladder Count 2 gives 2 * 2 + 1 = 5 lites, and
                ' "Left Only" gives 3. Any other placement leaves NumWide unchanged.
                Select Case oGlass.Questions.Item("Vertical Bars").CurrentStringValue
                    Case "Left & Right"
                        NumWide = CInt((oGlass.Questions.Item("Ladder Count").CurrentFloatValue * 2) + 1)
                    Case "Left Only", "Right Only", "Centered"
                        NumWide = CInt(oGlass.Questions.Item("Ladder Count").CurrentFloatValue + 1)
                End Select
            End If

            ' Mirrors the width rule for height, applying only when there are no vertical bars.
            ' "Top & Bottom" doubles the ladder count before adding one.
            If oGlass.Questions.Item("Vertical Bars").CurrentStringValue = "None" Then
                Select Case oGlass.Questions.Item("Horizontal Bars").CurrentStringValue
                    Case "Top & Bottom"
                        NumHigh = CInt((oGlass.Questions.Item("Ladder Count").CurrentFloatValue * 2) + 1)
                    Case "Top Only", "Bottom Only", "Centered"
                        NumHigh = CInt(oGlass.Questions.Item("Ladder Count").CurrentFloatValue + 1)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns one entry per bar between lites, so ActualNumWideHigh 4 yields three entries at
    ''' indices 0 to 2. Each entry starts as Grilleapp.BarThickness and may be replaced by a check
    ''' rail thickness. orientation ("Horizontal" or "Vertical") is used to build the per-bar
    ''' question names.
    ''' </summary>
    Public Function getBarthickness(ByVal oGlass As Glass, ByVal orientation As String, ByVal ActualNumWideHigh As Integer, Optional ByVal bReturnBottomToTop As Boolean = False) As Single()
        Dim i As Integer
        Dim aBarThickness() As Single
        Dim CustomSpecType As String
        Dim CustomDirection As String

        'Added to handle those grilles that were stuffed with the incorrect values for bar thickness;
        'under defaults or variables.
        CustomSpecType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        ' When there is no direction question, the direction is taken from the spec type. It
        ' defaults to bottom-to-top unless the spec type names the top-to-bottom daylight opening.
        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            CustomDirection = oGlass.Questions.Item("Custom Specify Direction").CurrentStringValue
        Else
            CustomDirection = "Left to Right, Bottom to Top"
            If CustomSpecType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                CustomDirection = "Left to Right, Top to Bottom"
            End If
        End If

        For i = 1 To ActualNumWideHigh - 1
            ' The array grows by one element per bar. Earlier entries are kept by Preserve.
            ReDim Preserve aBarThickness(i - 1)
            aBarThickness(i - 1) = Grilleapp.BarThickness
            If JoineryI.CraftsmanCheckRail Then
                ' SelectperBar reads the "<orientation> Applied <i>" question for each bar. A
                ' visible "Yes" answer gives that bar the check rail thickness. A missing or
                ' hidden question keeps the regular thickness.
                If JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                    If Not IsNothing(oGlass.Questions(orientation & " Applied " & i)) Then
                        If oGlass.Questions(orientation & " Applied " & i).Visible Then
                            'If user picks yes put in CheckRailThickness, otherwise use regular BarThickness
                            If oGlass.Questions(orientation & " Applied " & i).CurrentAnswer.BackendName = "Yes" Then
                                aBarThickness(i - 1) = JoineryI.CraftsmanCheckRailThickness
                            End If
                        End If
                    End If
                    'do the single value, but only if we didnt already do a select per bar single values
                ElseIf JoineryI.CraftsmanCheckRailThickness > 0 Then
                    ' Without per-bar selection, a positive check rail thickness goes only to the
                    ' first horizontal bar, and only for a Prairie division with a TopOnly or
                    ' NewEngland ladder. Index 0 is the bottom bar before any reversal below.
                    If JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland) Then
                        If orientation = "Horizontal" Then
                            If i = 1 Then
                                aBarThickness(i - 1) = JoineryI.CraftsmanCheckRailThickness
                            End If
                        End If
                    End If
                End If
            End If
        Next i

        'Reversing the aBarThickness Array assuming default direction is necessary so the glass positions are calculated correctly
        If Not bReturnBottomToTop Then
            ' For a top-to-bottom direction, horizontal entries are reversed so they line up with
            ' glass positions counted from the top. For example, [rail, regular, regular] becomes
            ' [regular, regular, rail]. The orientation match ignores case. Passing
            ' bReturnBottomToTop keeps the bottom-to-top order.
            If InStr(CustomDirection, "Top to Bottom") > 0 Then
                If InStr(orientation, "Horizontal", CompareMethod.Text) > 0 Then
                    If IsNothing(aBarThickness) = False Then Array.Reverse(aBarThickness)
                End If
            End If
        End If

        ' When ActualNumWideHigh is 1 or less, the loop never runs. The array is then dimensioned
        ' to upper bound ActualNumWideHigh and filled with zeros; for example, 1 gives two zero
        ' entries. Callers therefore never receive Nothing.
        If IsNothing(aBarThickness) Then
            ReDim aBarThickness(ActualNumWideHigh)
        End If

        Return aBarThickness

    End Function

    ''' <summary>
    ''' Sums all entries. A Nothing array leaves the function's default return value of 0.
    ''' </summary>
    Private Function TotalBarWidths(ByVal aBarT() As Single) As Single
        Dim i As Integer

        If Not aBarT Is Nothing Then
            For i = 0 To UBound(aBarT)
                TotalBarWidths = TotalBarWidths + aBarT(i)
            Next i
        End If

    End Function

    Private Sub ApplyCenterBar(ByVal oglass As Glass, ByVal BarOrientation As Question)

    End Sub

    ''' <summary>
    ''' Snaps Number to the nearest multiple of RoundTolerance. For example, 5.3 with tolerance 0.25
    ''' gives 5.3 / 0.25 = 21.2, which rounds to 21, giving 5.25. Math.Round sends midpoints to the
    ''' even neighbour, so 0.125 with tolerance 0.25 gives 0.
    ''' </summary>
    Public Function RoundNearest(ByVal Number As Single, ByVal RoundTolerance As Single) As Single

        RoundNearest = RoundTolerance * CSng(Round(Number / RoundTolerance))

    End Function

    ''' <summary>
    ''' Results come back through the ByRef DOStartX and DOWidth as absolute X coordinates. The
    ''' JoineryI parameter is used here in place of the class member.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByVal owindow As AWindow,
                                      ByRef DOStartX As Single, ByRef DOWidth As Single, ByRef JoineryI As JoineryInfo) As Single
        Dim Compsetting As CompSettings
        Dim StartX As Single
        Dim StartY As Single
        Dim Width As Single
        Dim Height As Single
        Dim CompSegments() As CompSegment
        Dim DoGlassLines() As CompSegment
        Dim TLRadius, SLOffset, SHOffset As Single
        Dim SegLoc As SegmentList
        Dim OAStartX As Single, OAWidth As Single
        Dim Xa, YAxis As Single
        Dim PitchAngle As Single
        Dim ArcLeg As Single
        Dim DOCompSegment As CompSegment
        Dim OX1, OY1, OX2, OY2 As Single
        Dim OXLine As LineSegment
        Dim Width1 As Single
        Dim Height1 As Single

        ' TLRadius prefers "Frame Radius Point Offset", falls back to "Frame Short Side", and
        ' stays 0 when neither exists.
        If Not owindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
            TLRadius = owindow.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not owindow.Dimensions("Frame Short Side") Is Nothing Then
            TLRadius = owindow.Dimensions("Frame Short Side").Value
        End If

        ' Accepts either naming of the frame axis dimensions, reading each X value with its
        ' matching Y.
        If Not owindow.Dimensions("Frame XA") Is Nothing Then
            Xa = owindow.Dimensions("Frame XA").Value
            YAxis = owindow.Dimensions("Frame YA").Value
        ElseIf Not owindow.Dimensions("Frame X-Axis") Is Nothing Then
            Xa = owindow.Dimensions("Frame X-Axis").Value
            YAxis = owindow.Dimensions("Frame Y-Axis").Value
        End If

        ' Tan, Sin and Cos from System.Math take radians, so this dimension value is treated as
        ' radians.
        If Not owindow.Dimensions("Frame Pitch Angle") Is Nothing Then
            PitchAngle = owindow.Dimensions("Frame Pitch Angle").Value
        End If

        ' Start point is made relative to the window origin. It uses either the daylight opening
        ' or the glass, per the division start setting.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            StartX = oGlass.DOStartX - owindow.StartX
            StartY = oGlass.DOStartY - owindow.StartY
        Else
            StartX = oGlass.StartX - owindow.StartX
            StartY = oGlass.StartY - owindow.StartY
        End If

        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Daylight_Opening Then
            Width = oGlass.DOWidth
            Height = oGlass.DOHeight
            SegLoc = oGlass.DOSegments
        Else
            Width = oGlass.Width
            Height = oGlass.Height
            SegLoc = oGlass.GlassSegments
        End If


        'Lite will be smaller by the offset amounts
        SLOffset = JoineryI.LightSpeedWidthOffset
        SHOffset = JoineryI.LightSpeedHeightOffset

        ' The negated offsets are passed to CalcCompLengths. The resulting comp segments can
        ' replace the shape calculations at the end.
        With Compsetting
            .HeadO = -SHOffset
            .SideO = -SLOffset
            .SillO = -SHOffset
        End With

        ' Comp segments are only built when the chosen segment list exists. Otherwise CompSegments
        ' stays Nothing and the shape formulas stand.
        If Not IsNothing(SegLoc) Then
            DoGlassLines = GetCompSegments(SegLoc, oGlass.GlassShape, oGlass.GlassFacing)
            CompSegments = CalcCompLengths(DoGlassLines, Compsetting)

        End If

        ' Each shape moves the start inward by the lite offsets along its own edges. For arc90
        ' exterior with PitchAngle pi/4 and SHOffset 1, the move is 1/1 + 1/0.7071, about 2.414.
        Select Case oGlass.GlassShape
            Case WindowTypes.arc90
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    DOStartX = StartX + (SHOffset) / Tan(PitchAngle) + (SHOffset) / Sin(PitchAngle)
                Else
                    DOStartX = StartX + SLOffset
                End If
            Case WindowTypes.Jumbo_Arc
                DOStartX = StartX + (SHOffset) / Tan(PitchAngle) + (SLOffset) / Sin(PitchAngle)
            Case WindowTypes.Modified_Arc
                DOStartX = StartX + (SHOffset) / Tan(PitchAngle) + (SHOffset) / Sin(PitchAngle)
            ' ArcLeg is the offset radius. The start is the window centre minus the half chord at
            ' height StartY + SHOffset, found by Pythagoras. The width below doubles that same
            ' half chord.
            Case WindowTypes.Modified_Circle
                ArcLeg = StartY - TLRadius + Height - SHOffset
                DOStartX = owindow.Width / 2 - Sqrt(ArcLeg ^ 2 - (StartY + SHOffset - TLRadius) ^ 2)
            Case WindowTypes.Modified_SemiCircle
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    ArcLeg = Sqrt((owindow.Width - StartX - TLRadius) ^ 2 + (StartY - TLRadius) ^ 2) - SHOffset
                    DOStartX = owindow.Width - Sqrt((ArcLeg) ^ 2 - (StartY - TLRadius + SHOffset) ^ 2) - TLRadius
                Else
                    ArcLeg = Sqrt((StartX + Width - TLRadius) ^ 2 + (StartY - TLRadius) ^ 2) - SHOffset
                    DOStartX = StartX + SLOffset
                End If
            ' Measures the triangle's apex circle from "FRAME RADIUS" relative to the window
            ' height, then takes the half chord at the offset height.
            Case WindowTypes.Triangle
                ArcLeg = owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + (StartY) + Height - SHOffset
                DOStartX = owindow.Width / 2 - Sqrt((ArcLeg) ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + StartY + SHOffset) ^ 2)
            Case WindowTypes.Modified_Triangle
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    ArcLeg = Sqrt((Xa + owindow.Width - StartX) ^ 2 + (StartY + YAxis) ^ 2) - SHOffset
                    DOStartX = owindow.Width + Xa - Sqrt((ArcLeg) ^ 2 - (StartY + YAxis + SHOffset) ^ 2)
                Else
                    ArcLeg = Sqrt((Xa + StartX + Width) ^ 2 + (StartY + YAxis) ^ 2) - SHOffset
                    DOStartX = StartX + SLOffset
                End If
            ' Uses "Frame Radius" only when no "Frame Minor Radius" exists; otherwise it measures
            ' from the minor radius. And does not short-circuit, so both lookups run.
            Case WindowTypes.Narrow_Quarter_Round
                If Not owindow.Dimensions("Frame Radius") Is Nothing And owindow.Dimensions("Frame Minor Radius") Is Nothing Then
                    ArcLeg = StartY - TLRadius + Height - SHOffset
                    DOStartX = owindow.Dimensions("Frame Radius").Value - Sqrt((ArcLeg) ^ 2 - (StartY + SHOffset - TLRadius) ^ 2)
                Else
                    ArcLeg = Sqrt((StartY - TLRadius) ^ 2 + (owindow.Dimensions("Frame Minor Radius").Value - StartX) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Sqrt((ArcLeg - SHOffset) ^ 2 - (StartY + SHOffset - TLRadius) ^ 2)
                End If
            Case WindowTypes.Modified_Quarter_Round
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    ArcLeg = Sqrt(((StartY - TLRadius) ^ 2) + (owindow.Dimensions("Frame Minor Radius").Value - StartX) ^ 2)
                    DOStartX = owindow.Dimensions("Frame Minor Radius").Value - Sqrt((ArcLeg - SHOffset) ^ 2 - (StartY + SHOffset - TLRadius) ^ 2)
                Else
                    ArcLeg = Sqrt(((StartY - TLRadius) ^ 2) + (owindow.Dimensions("Frame Minor Radius").Value - owindow.Width + StartX + Width) ^ 2)
                    DOStartX = StartX + SLOffset
                End If
            Case WindowTypes.Modified_Triangle_with_Radius_Corner
                ArcLeg = Sqrt(((Xa) ^ 2) + ((YAxis + (StartY + Height)) ^ 2)) - SHOffset
                DOStartX = owindow.Width / 2 + Xa - Sqrt((ArcLeg) ^ 2 - (YAxis + StartY + SHOffset) ^ 2)
            Case WindowTypes.Modified_Circle_with_Angle_Leg
                ' cos(pi/6) is about 0.866, so SHOffset 1 moves the start in by about 1.155. The
                ' width below shrinks by twice that, about 2.309.
                DOStartX = StartX + (SHOffset) / Cos(Pi / 6)
            Case WindowTypes.Round_Pentagon
                DOStartX = StartX + (SHOffset) / Tan(PitchAngle) + (SLOffset) / Sin(PitchAngle)
            Case WindowTypes.Polygon_Triangle

                ' The start and width come from the bounding box of the comp segment lines. The
                ' sentinels 999 and -999 are replaced by the first smaller start or larger end.
                ' Minimums use start points and maximums use end points.
                If Not IsNothing(CompSegments) Then

                    'Get the Length/Width of the glass
                    OX1 = 999
                    OY1 = 999
                    OX2 = -999
                    OY2 = -999

                    For Each DOCompSegment In CompSegments
                        If Not IsNothing(DOCompSegment.LineSeg) Then
                            OXLine = New LineSegment(DOCompSegment.StartPoint.X, DOCompSegment.StartPoint.Y, DOCompSegment.EndPoint.X, DOCompSegment.EndPoint.Y)

                            If OXLine.StartX < OX1 Then OX1 = OXLine.StartX
                            If OXLine.StartY < OY1 Then OY1 = OXLine.StartY
                            If OXLine.EndX > OX2 Then OX2 = OXLine.EndX
                            If OXLine.EndY > OY2 Then OY2 = OXLine.EndY
                        End If

                    Next

                    Width1 = OX2 - OX1
                    Height1 = OY2 - OY1

                    DOStartX = OX1
                    DOWidth = Width1
                Else
                    DOStartX = StartX + SLOffset
                End If

            Case Else
                DOStartX = StartX + SLOffset
        End Select

        ' Widths mirror the start offsets per shape. The default case removes a side offset from
        ' each side, so Width 30 with SLOffset 0.5 gives 29.
        Select Case oGlass.GlassShape
            Case WindowTypes.arc90
                DOWidth = Width - (SHOffset) / Tan(PitchAngle) - (SHOffset) / Sin(PitchAngle) - SLOffset
            Case WindowTypes.Jumbo_Arc
                DOWidth = Width - (2 * SHOffset) / Tan(PitchAngle) - (2 * SLOffset) / Sin(PitchAngle)
            Case WindowTypes.Modified_Arc
                DOWidth = Width - (2 * SHOffset) / Tan(PitchAngle) - (2 * SLOffset) / Sin(PitchAngle)
            Case WindowTypes.Modified_Circle
                DOWidth = 2 * Sqrt(ArcLeg ^ 2 - (StartY + SHOffset - TLRadius) ^ 2)
            Case WindowTypes.Modified_SemiCircle
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    DOWidth = Sqrt(ArcLeg ^ 2 - (StartY - TLRadius + SHOffset) ^ 2) + TLRadius - (owindow.Width - (StartX + Width) + SLOffset)
                Else
                    DOWidth = Sqrt(ArcLeg ^ 2 - (StartY + SLOffset - TLRadius) ^ 2) - DOStartX + TLRadius
                End If
            Case WindowTypes.Triangle
                DOWidth = 2 * Sqrt(ArcLeg ^ 2 - (owindow.Dimensions("FRAME RADIUS").Value - owindow.Height + (StartY) + SHOffset) ^ 2)
            Case WindowTypes.Modified_Triangle
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    DOWidth = owindow.Width - DOStartX - (owindow.Width - StartX - Width) - SLOffset
                Else
                    DOWidth = Sqrt(ArcLeg ^ 2 - (YAxis + StartY + SHOffset) ^ 2) - Xa - DOStartX
                End If
            Case WindowTypes.Narrow_Quarter_Round
                ' Assumes the lite is centred in the window, trimming the start distance from both
                ' sides.
                DOWidth = owindow.Width - (2 * DOStartX)
            Case WindowTypes.Modified_Quarter_Round
                If owindow.Facing = FacingTypes.ft_Exterior Then
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt((ArcLeg - SHOffset) ^ 2 - (StartY + SHOffset - TLRadius) ^ 2) - (owindow.Width - (StartX + Width) + SLOffset)
                Else
                    DOWidth = owindow.Width - owindow.Dimensions("Frame Minor Radius").Value + Sqrt((ArcLeg - SHOffset) ^ 2 - (StartY + SHOffset - TLRadius) ^ 2) - (StartX + SLOffset)
                End If
            Case WindowTypes.Modified_Triangle_with_Radius_Corner
                DOWidth = 2 * (Sqrt(((ArcLeg) ^ 2) - (YAxis + StartY + SHOffset) ^ 2) - Xa)
            Case WindowTypes.Modified_Circle_with_Angle_Leg
                DOWidth = Width - ((2 * SHOffset) / Cos(Pi / 6))
            Case WindowTypes.Round_Pentagon
                DOWidth = Width - (2 * SHOffset) / Tan(PitchAngle) - (2 * SLOffset) / Sin(PitchAngle)
            ' Polygon_Triangle keeps the width set by the bounding box above. If there were no
            ' comp segments, it keeps whatever value DOWidth held on entry.
            Case WindowTypes.Polygon_Triangle

            Case Else
                'If specializing this Function for other shape types copy all this code
                DOWidth = Width - ((2 * SLOffset))
        End Select

        ' Converts the window-relative start to an absolute X.
        DOStartX += owindow.StartX

        ' When at least one comp segment exists, its first element's overall start and width
        ' replace every value computed above, including the window offset just added.
        If Not IsNothing(CompSegments) Then
            If CompSegments.Length > 0 Then
                OAStartX = (CompSegments(0)).OAStartX
                OAWidth = CompSegments(0).OAWidth
                DOStartX = OAStartX
                DOWidth = OAWidth
            End If
        End If

    End Function

End Class
