' Computes drawing geometry for window components: a labelled dimension line, an ordering of
' dimension points, and the lengths of a closed ring of line and arc segments. CalcCompLengths
' copies the caller's segments and trims them, then drops side segments whose joint with a
' neighbour yields a NaN location. For each remaining segment it derives joinery angles, miter
' start and end points, arc sweeps, lengths and arc bounding boxes, the boxes coming from
' GetArcWidthHeight. Segments form a cycle, so the first segment's previous neighbour is the last.
' Overall extents are stored on element 0 of the result, and the whole pass reruns on the
' survivors whenever a segment ends with a non-positive length.
Imports WeltaRia, WeltaRia.PKLibrary, ZALDETIA.CommonLibrary
Imports System.Drawing.Drawing2D

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

#Region " Dimension Function "
    ''' <summary>
    ''' Builds a LayerContainer holding one DrawDimensionLine, drawn where OffsetLine moves the
    ''' segment by DimOffset. When DimText is empty, the label comes from the straight-line distance
    ''' between the original points, as a fraction to the nearest 1/32 or as a decimal cut to at
    ''' most three places. A DimOrient other than Aligned, Horizontal or Vertical leaves lineOrient
    ''' at its default value.
    ''' </summary>
    Private Function DrawDimension(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, _
                                        ByVal DimOffset As Single, ByVal DimOrientation As DimOrient, ByVal TextHeight As Single, _
                                        ByVal RoundOutput As Boolean, Optional ByVal DimText As String = "", Optional ByVal ShowLines As Boolean = True) As Controls.RenderControl.Primes.LayerContainer

        Dim oAssembly As New Controls.RenderControl.Primes.LayerContainer("x")
        Dim lineOrient As Controls.RenderControl.Primes.DimensionOrientation
        Dim tmpLine As LineSegment

        If Len(DimText) <= 0 Then

            'ok, length is not provided...figure it out

            Dim distance As Single = CSng(Math.Sqrt(Math.Pow(StartX - EndX, 2) + Math.Pow(StartY - EndY, 2)))

            ' Fraction path: ConvertDecimalToFraction gets a step of 1/32 and nearest rounding.
            If RoundOutput Then
                Dim RoundTo As Single = 1 / 32
                DimText = GeneralMath.ConvertDecimalToFraction(distance, RoundTo, GeneralMath.RoundDirection.Nearest)
            Else
                ' Decimal path: the value is rounded to four places, then any digits past the
                ' third are cut off by slicing the string, not rounded. For example, 12.34567
                ' becomes 12.3457, its fraction "3457" has four digits, and Mid keeps the first
                ' six characters, giving 12.345.
                distance = Math.Round(distance, 4)

                ' The test looks for a literal period in CStr's output; a value without one is
                ' kept as a whole number.
                If InStr(CStr(distance), ".") > 0 Then
                    Dim tmpFracStr As String = Mid(CStr(distance), InStr(CStr(distance), ".") + 1)
                    If Len(tmpFracStr) > 3 Then
                        distance = CSng(Mid(CStr(distance), 1, InStr(CStr(distance), ".") + 3))
                    Else
                        distance = Math.Round(distance, 3)
                    End If
                Else
                    distance = Math.Round(distance, 0)
                End If

                DimText = CStr(distance)
            End If

        End If

        Select Case DimOrientation
            Case DimOrient.Aligned
                ' Aligned maps to the renderer's Angle orientation; the other two map by name.
                lineOrient = Controls.RenderControl.Primes.DimensionOrientation.Angle
            Case DimOrient.Horizontal
                lineOrient = Controls.RenderControl.Primes.DimensionOrientation.Horizontal
            Case DimOrient.Vertical
                lineOrient = Controls.RenderControl.Primes.DimensionOrientation.Vertical
        End Select

        tmpLine = New LineSegment
        tmpLine.StartX = StartX
        tmpLine.StartY = StartY
        tmpLine.EndX = EndX
        tmpLine.EndY = EndY

        ' The label is measured on the original points, while the line is drawn at the position
        ' OffsetLine returns.
        tmpLine = OffsetLine(tmpLine, DimOffset)

        oAssembly.AddPrime(New Controls.RenderControl.Primes.DrawDimensionLine(tmpLine.StartX, tmpLine.StartY, tmpLine.EndX, tmpLine.EndY, _
                           0, DimText, 10, System.Drawing.Color.White, "Arial", 0, lineOrient, ShowLines))

        Return oAssembly
    End Function

#End Region

#Region " Calc Joinery Lines "
    ''' <summary>
    ''' Returns PointA(0) followed by the other points in ascending distance from it, as a selection
    ''' sort: each pass picks the smallest distance strictly above the last one chosen. Distance is
    ''' Euclidean for Aligned, the signed X offset for Horizontal and the signed Y offset for
    ''' Vertical. Points with X or Y not above zero, points at distance zero or less, and points
    ''' that tie an already chosen distance are left out, so the result can be shorter than the
    ''' input. PointA must hold at least one element.
    ''' </summary>
    Public Function SortPoints(ByVal PointA() As Point, ByVal Orient As DimOrient) As Point()
        'This function will output the same points as the input array, but in different order.
        'Dimensions usually go in the following order: small, medium, larger, largest, 1 before 3 before 4...
        Dim OPointA(0) As Point
        OPointA(0) = PointA(0)
        Dim Old2ndLargest As Double = 0
        Dim OLargest As Double
        Dim OCurrPoint As Point
        Dim Distance As Double

        ' Example, Horizontal with anchor X=1 and other X values 5, 3, 3, 0.5: pass one picks a 3
        ' (distance 2), pass two picks 5 (distance 4), and later passes find nothing above 4,
        ' giving anchor, 3, 5.
        For i As Integer = 1 To UBound(PointA)
            OLargest = 0
            OCurrPoint = Nothing
            For j As Integer = 1 To UBound(PointA)
                If PointA(j).X > 0 And PointA(j).Y > 0 Then
                    Select Case Orient
                        Case DimOrient.Aligned
                            Distance = Math.Sqrt(Math.Pow(OPointA(0).X - PointA(j).X, 2) + Math.Pow(OPointA(0).Y - PointA(j).Y, 2))
                        Case DimOrient.Horizontal
                            Distance = PointA(j).X - OPointA(0).X
                        Case DimOrient.Vertical
                            Distance = PointA(j).Y - OPointA(0).Y
                    End Select
                    ' OLargest = 0 means no candidate yet in this pass; a chosen distance must
                    ' exceed Old2ndLargest, which starts at 0, so it is positive.
                    If Distance > Old2ndLargest And (OLargest = 0 Or Distance < OLargest) Then
                        OCurrPoint = PointA(j)
                        OLargest = Distance
                    End If
                End If
            Next
            ' When a pass finds no candidate, Old2ndLargest stays unchanged, so every later pass
            ' finds none as well.
            If Not OCurrPoint Is Nothing Then
                ReDim Preserve OPointA(UBound(OPointA) + 1)
                OPointA(UBound(OPointA)) = OCurrPoint

                'Assign the current largest distance
                Select Case Orient
                    Case DimOrient.Aligned
                        Old2ndLargest = Math.Sqrt(Math.Pow(OPointA(0).X - OCurrPoint.X, 2) + Math.Pow(OPointA(0).Y - OCurrPoint.Y, 2))
                    Case DimOrient.Horizontal
                        Old2ndLargest = OCurrPoint.X - OPointA(0).X
                    Case DimOrient.Vertical
                        Old2ndLargest = OCurrPoint.Y - OPointA(0).Y
                End Select

            End If
        Next

        SortPoints = OPointA

    End Function

#End Region

#Region " Calculate Area "
    ''' <summary>
    ''' The result gets new LineSegment and RadiusSegment objects, so trimming works on them rather
    ''' than on the caller's geometry. Through ByRef, the caller's entries get their Seg, LineSeg
    ''' and RadSeg fields synchronised, and CS may gain left and right side settings. Each entry
    ''' needs Seg, LineSeg or RadSeg set, since later loops read Seg.SegmentType.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()
        Dim SegA As RadiusSegment
        Dim LineA(1) As LineSegment
        Dim Length As LineSegment
        Dim AdjSeg As CompSegment
        Dim LineLenA, LineLenB, LineLenC As Double
        Dim RadA(1) As RadiusSegment
        Dim AngleB(1) As Single
        Dim RadEndAngle, RadStartAngle As Double
        Dim CompSeg As CompSegment
        Dim LenAngle As Double
        Dim ShortB, SegLength, NonRadBudget As Double
        Dim Skip As Boolean
        Dim j, PrevIdx As Integer
        Dim NewCompSegs(), NewCompSegs2() As CompSegment
        Dim MiterLoc As Point
        Dim CurrBeginTime As Double

        ' Array elements are written field by field without New, so CompSegment is a structure;
        ' NewCompSegs2 starts with default fields and assignments copy by value.
        ReDim NewCompSegs2(UBound(oCompSegs))

        'copy comparray into newcomparray
        For i As Integer = 0 To UBound(oCompSegs)
            NewCompSegs2(i).Orientation = oCompSegs(i).Orientation

            ' Seg takes priority over LineSeg, and LineSeg over RadSeg; whichever is used, the
            ' caller's entry gets the matching other field filled from it.
            If Not oCompSegs(i).Seg Is Nothing Then
                If oCompSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                    Length = CType(oCompSegs(i).Seg, LineSegment)
                    NewCompSegs2(i).LineSeg = New LineSegment(Length.StartX, Length.StartY, Length.EndX, Length.EndY)
                    NewCompSegs2(i).Seg = NewCompSegs2(i).LineSeg
                    oCompSegs(i).LineSeg = CType(oCompSegs(i).Seg, LineSegment)
                Else
                    SegA = CType(oCompSegs(i).Seg, RadiusSegment)
                    NewCompSegs2(i).RadSeg = New RadiusSegment(SegA.Radius, SegA.CenterX, SegA.CenterY, _
                                                                SegA.StartAngle, SegA.EndAngle)
                    NewCompSegs2(i).Seg = NewCompSegs2(i).RadSeg
                    oCompSegs(i).RadSeg = CType(oCompSegs(i).Seg, RadiusSegment)
                End If
            ElseIf Not oCompSegs(i).LineSeg Is Nothing Then
                NewCompSegs2(i).LineSeg = New LineSegment(oCompSegs(i).LineSeg.StartX, oCompSegs(i).LineSeg.StartY, _
                                                            oCompSegs(i).LineSeg.EndX, oCompSegs(i).LineSeg.EndY)
                NewCompSegs2(i).Seg = NewCompSegs2(i).LineSeg
                oCompSegs(i).Seg = oCompSegs(i).LineSeg
            ElseIf Not oCompSegs(i).RadSeg Is Nothing Then
                NewCompSegs2(i).RadSeg = New RadiusSegment(oCompSegs(i).RadSeg.Radius, oCompSegs(i).RadSeg.CenterX, oCompSegs(i).RadSeg.CenterY, _
                                                                oCompSegs(i).RadSeg.StartAngle, oCompSegs(i).RadSeg.EndAngle)
                NewCompSegs2(i).Seg = NewCompSegs2(i).RadSeg
                oCompSegs(i).Seg = oCompSegs(i).RadSeg
            End If
        Next

        'trim segments
        TrimSegments(NewCompSegs2)

        'figure out which segments are along the center line
        'weed out the center line segments
        Dim CtrLnPCs() As Integer
        Dim Ct As Integer = 0
        ' A side segment is listed for removal when its zero-offset connection with its previous
        ' or next neighbour, wrapping at the ends, has a NaN coordinate. The same index can be
        ' listed twice, which the filter below tolerates.
        For i As Integer = 0 To UBound(NewCompSegs2)
            If NewCompSegs2(i).Orientation = CSOrientation.LeftSide Or NewCompSegs2(i).Orientation = CSOrientation.RightSide Then
                If i > 0 Then
                    MiterLoc = GetConnectionLoc(NewCompSegs2(i - 1), NewCompSegs2(i), 0, 0)
                Else
                    MiterLoc = GetConnectionLoc(NewCompSegs2(UBound(NewCompSegs2)), NewCompSegs2(i), 0, 0)
                End If
                If Not MiterLoc Is Nothing Then
                    If Single.IsNaN(MiterLoc.X) Or Single.IsNaN(MiterLoc.Y) Then
                        ReDim Preserve CtrLnPCs(Ct)
                        CtrLnPCs(Ct) = i
                        Ct += 1
                    End If
                End If
                If i < UBound(NewCompSegs2) Then
                    MiterLoc = GetConnectionLoc(NewCompSegs2(i), NewCompSegs2(i + 1), 0, 0)
                Else
                    MiterLoc = GetConnectionLoc(NewCompSegs2(i), NewCompSegs2(0), 0, 0)
                End If
                If Not MiterLoc Is Nothing Then
                    If Single.IsNaN(MiterLoc.X) Or Single.IsNaN(MiterLoc.Y) Then
                        ReDim Preserve CtrLnPCs(Ct)
                        CtrLnPCs(Ct) = i
                        Ct += 1
                    End If
                End If
            End If
        Next
        ReDim NewCompSegs(0)
        Dim NewNewCt As Integer = 0
        If Ct > 0 Then
            For i As Integer = 0 To UBound(NewCompSegs2)
                ' Skip = True means keep: an entry is copied only when its index is absent from
                ' CtrLnPCs.
                Skip = True
                For j = 0 To UBound(CtrLnPCs)
                    If CtrLnPCs(j) = i Then
                        Skip = False
                    End If
                Next
                If Skip Then
                    ReDim Preserve NewCompSegs(NewNewCt)
                    NewCompSegs(NewNewCt) = NewCompSegs2(i)
                    NewNewCt += 1
                End If
            Next
            NewCompSegs2 = NewCompSegs
        End If

        'Get the radius end angle and start angle values
        For i As Integer = 0 To UBound(NewCompSegs2)

            ' Cut angles are reset to -1 on every pass, including recursive ones.
            NewCompSegs2(i).StartCutAngle = -1
            NewCompSegs2(i).EndCutAngle = -1

            If NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Then
                NewCompSegs2(i).LineSeg = CType(NewCompSegs2(i).Seg, LineSegment)
            Else
                NewCompSegs2(i).RadSeg = CType(NewCompSegs2(i).Seg, RadiusSegment)
                ' A positive RadSeg.EndAngle adds HeadO (plus HeadT for the outside radius);
                ' otherwise both are subtracted. For example, Radius 20, HeadO 1 and HeadT 2 give
                ' OSRadius 23 and ISRadius 21, or 17 and 19.
                If NewCompSegs2(i).RadSeg.EndAngle > 0 Then
                    'clockwise
                    NewCompSegs2(i).OSRadius = NewCompSegs2(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                    NewCompSegs2(i).ISRadius = NewCompSegs2(i).RadSeg.Radius + CS.HeadO
                Else
                    NewCompSegs2(i).OSRadius = NewCompSegs2(i).RadSeg.Radius - CS.HeadO - CS.HeadT
                    NewCompSegs2(i).ISRadius = NewCompSegs2(i).RadSeg.Radius - CS.HeadO
                End If
            End If

            ' Neighbours wrap, so segment 0 takes the last segment as its previous one.
            If i = 0 Then
                PrevIdx = UBound(NewCompSegs2)
            Else
                PrevIdx = i - 1
            End If

            AdjSeg = NewCompSegs2(PrevIdx)

            ' Two lines: the law of cosines on the previous line's ends and the current line's end
            ' gives the corner angle when the previous end meets the current start. For example,
            ' (0,0)-(10,0) then (10,0)-(10,10) give sides 10, 10 and 14.14, cosine 0, angle π/2.
            ' Two radius segments get no joinery angle in this loop.
            If NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Line And AdjSeg.Seg.SegmentType = SegmentTypes.Line Then
                'both lines
                LineA(0) = CType(AdjSeg.Seg, LineSegment)

                LineA(1) = NewCompSegs2(i).LineSeg
                LineLenA = Math.Sqrt(Math.Pow(LineA(0).StartX - LineA(0).EndX, 2) + Math.Pow(LineA(0).StartY - LineA(0).EndY, 2))
                LineLenB = Math.Sqrt(Math.Pow(LineA(1).StartX - LineA(1).EndX, 2) + Math.Pow(LineA(1).StartY - LineA(1).EndY, 2))
                LineLenC = Math.Sqrt(Math.Pow(LineA(0).StartX - LineA(1).EndX, 2) + Math.Pow(LineA(0).StartY - LineA(1).EndY, 2))

                LenAngle = Math.Acos((Math.Pow(LineLenA, 2) + Math.Pow(LineLenB, 2) - Math.Pow(LineLenC, 2)) / (2 * LineLenA * LineLenB))
                NewCompSegs2(i).JoineryStartAngle = LenAngle
                NewCompSegs2(PrevIdx).JoineryEndAngle = LenAngle
            ElseIf NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Or AdjSeg.Seg.SegmentType = SegmentTypes.Line Then
                'one is a radius
                If NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                    RadA(0) = CType(NewCompSegs2(i).Seg, RadiusSegment)
                    LineA(0) = CType(AdjSeg.Seg, LineSegment)
                Else
                    RadA(0) = CType(AdjSeg.Seg, RadiusSegment)
                    LineA(0) = CType(NewCompSegs2(i).Seg, LineSegment)
                End If

                LineLenA = Math.Sqrt(Math.Pow(LineA(0).StartX - LineA(0).EndX, 2) + Math.Pow(LineA(0).StartY - LineA(0).EndY, 2))
                If NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                    LineLenB = Math.Sqrt(Math.Pow(RadA(0).CenterX - LineA(0).EndX, 2) + Math.Pow(RadA(0).CenterY - LineA(0).EndY, 2))
                    LineLenC = Math.Sqrt(Math.Pow(RadA(0).CenterX - LineA(0).StartX, 2) + Math.Pow(RadA(0).CenterY - LineA(0).StartY, 2))
                    LenAngle = Math.Acos((Math.Pow(LineLenA, 2) + Math.Pow(LineLenB, 2) - Math.Pow(LineLenC, 2)) / (2 * LineLenA * LineLenB))
                    ShortB = GetAngle(RadA(0).CenterX, RadA(0).CenterY, LineA(0).EndX, LineA(0).EndY)
                    If ShortB > Math.PI / 2 Then
                        LenAngle = (Math.PI / 2) + LenAngle
                    Else
                        LenAngle = (Math.PI / 2) - LenAngle
                    End If
                Else
                    LineLenB = Math.Sqrt(Math.Pow(RadA(0).CenterX - LineA(0).StartX, 2) + Math.Pow(RadA(0).CenterY - LineA(0).StartY, 2))
                    LineLenC = Math.Sqrt(Math.Pow(RadA(0).CenterX - LineA(0).EndX, 2) + Math.Pow(RadA(0).CenterY - LineA(0).EndY, 2))
                    LenAngle = Math.Acos((Math.Pow(LineLenA, 2) + Math.Pow(LineLenB, 2) - Math.Pow(LineLenC, 2)) / (2 * LineLenA * LineLenB))
                    ShortB = GetAngle(RadA(0).CenterX, RadA(0).CenterY, LineA(0).StartX, LineA(0).StartY)
                    If ShortB > Math.PI / 2 Then
                        LenAngle = (Math.PI / 2) - LenAngle
                    Else
                        LenAngle = (Math.PI / 2) + LenAngle
                    End If
                End If
                NewCompSegs2(i).JoineryStartAngle = LenAngle
                NewCompSegs2(PrevIdx).JoineryEndAngle = LenAngle
            End If

        Next

        ' A lone SideO, with both per-side offsets zero, is copied to both sides; this writes into
        ' the caller's CS and must precede the GetSettings calls below.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If

        For i As Integer = 0 To UBound(NewCompSegs2)
            'Solve for transition line start point

            CompSeg = NewCompSegs2(i)

            If i = 0 Then
                AdjSeg = NewCompSegs2(UBound(NewCompSegs2))
            Else
                AdjSeg = NewCompSegs2(i - 1)
            End If

            ' GetSettings' element 0 is passed in CompSeg's slot of GetConnectionLoc and element 1
            ' in the neighbour's slot, which is why the order flips between the start and end
            ' calls.
            AngleB = GetSettings(CompSeg, AdjSeg, CS, False)
            MiterLoc = GetConnectionLoc(AdjSeg, CompSeg, AngleB(1), AngleB(0))
            CompSeg.StartPoint = MiterLoc
            ' The arc angle at the start point is stored as RadiusEndAngle, and the one at the end
            ' point as RadiusStartAngle.
            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                RadStartAngle = GetAngle(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, MiterLoc.X, MiterLoc.Y)
                CompSeg.RadiusEndAngle = RadStartAngle
            End If

            'Solve for transition line end point
            If i = UBound(NewCompSegs2) Then
                AdjSeg = NewCompSegs2(0)
            Else
                AdjSeg = NewCompSegs2(i + 1)
            End If

            AngleB = GetSettings(CompSeg, AdjSeg, CS, True)
            MiterLoc = GetConnectionLoc(CompSeg, AdjSeg, AngleB(0), AngleB(1))
            CompSeg.EndPoint = MiterLoc
            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                RadEndAngle = GetAngle(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, MiterLoc.X, MiterLoc.Y)
                CompSeg.RadiusStartAngle = RadEndAngle

                ' The sweep comes from the two point angles, with 10 degrees of tolerance on the
                ' quadrant tests. Branch 1 (direction matches RadSeg.EndAngle's sign) takes
                ' RadiusEndAngle - RadiusStartAngle, or for 300° and 30° the wrapped 360 - 300 +
                ' 30 = 90°. Branch 2 wraps forward: 350° start, 20° end gives 30°. Branch 3 wraps
                ' backward: 340° end, 10° start gives -30°.
                CurrBeginTime = 10 * Math.PI / 180
                If (CompSeg.RadiusEndAngle > CompSeg.RadiusStartAngle And CompSeg.RadSeg.EndAngle > 0) Or _
                                                    (CompSeg.RadiusEndAngle < CompSeg.RadiusStartAngle And CompSeg.RadSeg.EndAngle <= 0) Then
                    If CompSeg.RadiusEndAngle > (270 * Math.PI / 180) And CompSeg.RadiusEndAngle < (360 * Math.PI / 180) And _
                                        CompSeg.RadiusStartAngle > (0 * Math.PI / 180) And CompSeg.RadiusStartAngle < (90 * Math.PI / 180) Then
                        'the unique case of the end point being > 270 & < 360 and the start point being > 0 & < 90
                        CompSeg.RadiusSweepAngle = (360 * Math.PI / 180) - CompSeg.RadiusEndAngle + CompSeg.RadiusStartAngle
                    Else
                        CompSeg.RadiusSweepAngle = CompSeg.RadiusEndAngle - CompSeg.RadiusStartAngle
                    End If
                ElseIf CompSeg.RadiusStartAngle >= ((270 * Math.PI / 180) - CurrBeginTime) And _
                    CompSeg.RadiusStartAngle <= ((360 * Math.PI / 180) + CurrBeginTime) And _
                        (CompSeg.RadiusEndAngle >= ((0 * Math.PI / 180) - CurrBeginTime) And CompSeg.RadiusEndAngle <= ((90 * Math.PI / 180) + CurrBeginTime)) Then
                    CompSeg.RadiusSweepAngle = (360 * Math.PI / 180) - CompSeg.RadiusStartAngle + CompSeg.RadiusEndAngle
                ElseIf CompSeg.RadiusEndAngle >= ((270 * Math.PI / 180) - CurrBeginTime) And _
                    CompSeg.RadiusEndAngle <= ((360 * Math.PI / 180) + CurrBeginTime) And _
                        (CompSeg.RadiusStartAngle >= ((0 * Math.PI / 180) - CurrBeginTime) And CompSeg.RadiusStartAngle <= ((90 * Math.PI / 180) + CurrBeginTime)) Then
                    CompSeg.RadiusSweepAngle = CompSeg.RadiusEndAngle - (360 * Math.PI / 180) - CompSeg.RadiusStartAngle
                Else
                    CompSeg.RadiusSweepAngle = CompSeg.RadiusStartAngle - CompSeg.RadiusEndAngle
                End If
                ' A zero sweep is replaced by the fixed constant, so a radius segment whose two
                ' points coincide still gets a non-zero length.
                If CompSeg.RadiusSweepAngle = 0 Then
                    CompSeg.RadiusSweepAngle = 6.278821984049601
                End If
            End If

            ' Line length is the miter-to-miter distance projected on the original line direction.
            ' Points (0,0) and (10,0) on a line heading 0 give 10, while crossed miters that put
            ' the end behind the start give cosine -1 and a length of -10.
            If CompSeg.Seg.SegmentType = SegmentTypes.Line Then
                LenAngle = GetAngle(CompSeg.LineSeg)
                SegLength = Math.Sqrt(Math.Pow(CompSeg.EndPoint.X - CompSeg.StartPoint.X, 2) + Math.Pow(CompSeg.EndPoint.Y - CompSeg.StartPoint.Y, 2))
                ShortB = Math.Abs(GetAngle(CompSeg.StartPoint.X, CompSeg.StartPoint.Y, CompSeg.EndPoint.X, CompSeg.EndPoint.Y) - LenAngle)
                CompSeg.CompLength = SegLength * Math.Cos(ShortB)
            Else
                ' Arc length is |OSRadius × sweep|, positive when the sweep's sign agrees with
                ' RadSeg.EndAngle's and negative otherwise; OSRadius 23 and sweep π/2 give about
                ' 36.13. The box also uses the outside radius.
                NonRadBudget = CompSeg.RadiusSweepAngle
                If (CompSeg.RadSeg.EndAngle < 0 And NonRadBudget < 0) Or (CompSeg.RadSeg.EndAngle >= 0 And NonRadBudget >= 0) Then
                    CompSeg.CompLength = Math.Abs(CompSeg.OSRadius * NonRadBudget)
                Else
                    CompSeg.CompLength = -Math.Abs(CompSeg.OSRadius * NonRadBudget)
                End If
                CompSeg.RadiusBox = GetArcWidthHeight(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, CompSeg.OSRadius, CompSeg.RadiusStartAngle, NonRadBudget)
            End If

            NewCompSegs2(i) = CompSeg
        Next

        ' Relabelling happens after lengths are computed, so it shapes only the result and any
        ' rerun. A Head line whose ends differ in X by under 1/32 becomes LeftSide when it runs
        ' toward larger Y and RightSide otherwise, and an unlabelled arc becomes Head.
        For i As Integer = 0 To UBound(NewCompSegs2)
            If NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Then
                If NewCompSegs2(i).Orientation = CSOrientation.Head Then
                    If (NewCompSegs2(i).LineSeg.StartX + 0.03125 > NewCompSegs2(i).LineSeg.EndX And NewCompSegs2(i).LineSeg.StartX - 0.03125 < NewCompSegs2(i).LineSeg.EndX) Then
                        If NewCompSegs2(i).LineSeg.StartY < NewCompSegs2(i).LineSeg.EndY Then
                            NewCompSegs2(i).Orientation = CSOrientation.LeftSide
                        Else
                            NewCompSegs2(i).Orientation = CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf NewCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                If NewCompSegs2(i).Orientation = CSOrientation.None Then
                    NewCompSegs2(i).Orientation = CSOrientation.Head
                End If
            End If
        Next


        'Calculating OAX, OAY, OAWidth, and OAHeight
        Dim OAStartX, OAStartY, OAEndX, OAEndY As Single
        Dim ax, ay, bx, by As Single
        ' Segments with positive OSRadius contribute their arc box corners and others their miter
        ' points; line segments keep OSRadius 0 from the default structure. The first segment
        ' seeds the minimum and maximum values.
        For i As Integer = 0 To UBound(NewCompSegs2)
            If NewCompSegs2(i).OSRadius > 0 Then
                ax = NewCompSegs2(i).RadiusBox.StartPoint.X
                ay = NewCompSegs2(i).RadiusBox.StartPoint.Y
                bx = NewCompSegs2(i).RadiusBox.EndPoint.X
                by = NewCompSegs2(i).RadiusBox.EndPoint.Y
            Else
                ax = NewCompSegs2(i).StartPoint.X
                ay = NewCompSegs2(i).StartPoint.Y
                bx = NewCompSegs2(i).EndPoint.X
                by = NewCompSegs2(i).EndPoint.Y
            End If
            If i = 0 Then
                OAStartX = ax
                OAStartY = ay
                OAEndX = bx
                OAEndY = by
            End If

            If OAStartX > ax Then
                OAStartX = ax
            End If
            If OAStartX > bx Then
                OAStartX = bx
            End If

            If OAEndY < ay Then
                OAEndY = ay
            End If
            If OAEndY < by Then
                OAEndY = by
            End If

            If OAEndX < ax Then
                OAEndX = ax
            End If
            If OAEndX < bx Then
                OAEndX = bx
            End If

            If OAStartY > ay Then
                OAStartY = ay
            End If
            If OAStartY > by Then
                OAStartY = by
            End If
        Next

        ' OBExists becomes true exactly when the array has an element; the extents go on element 0
        ' only.
        Dim OBExists As Boolean = False
        For i As Integer = 0 To UBound(NewCompSegs2)
            OBExists = True
        Next
        If OBExists Then
            NewCompSegs2(0).OAStartX = OAStartX
            NewCompSegs2(0).OAStartY = OAStartY
            NewCompSegs2(0).OAWidth = OAEndX - OAStartX
            NewCompSegs2(0).OAHeight = OAEndY - OAStartY
        End If

        ' Only segments with positive CompLength are collected.
        ReDim NewCompSegs(0)
        NewNewCt = 0
        For i As Integer = 0 To UBound(NewCompSegs2)
            If NewCompSegs2(i).CompLength > 0 Then
                ReDim Preserve NewCompSegs(NewNewCt)
                NewCompSegs(NewNewCt) = NewCompSegs2(i)
                NewNewCt += 1
            End If
        Next

        ' When any were dropped and at least two remain, the calculation reruns on the survivors
        ' so that miters and joinery are recomputed without the removed pieces. Each rerun has
        ' fewer segments, so the recursion ends. With fewer than two survivors, the unfiltered
        ' array is returned.
        If UBound(NewCompSegs2) <> UBound(NewCompSegs) Then
            If UBound(NewCompSegs) > 0 Then
                NewCompSegs2 = CalcCompLengths(NewCompSegs, CS)
            End If
        End If

        CalcCompLengths = NewCompSegs2

    End Function

    ''' <summary>
    ''' Returns the axis-aligned box of an arc of Radius around the centre, from StartAngle across
    ''' ArcAngle radians, with StartPoint holding the smallest X and Y and EndPoint the largest. Y
    ''' is largest at π/2 (CenterY + Radius) and smallest at 3π/2. For example, centre (0,0), radius
    ''' 10, start 0 and sweep π/2 give a box from (0,0) to (10,10).
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        'This function will output the width and height of an arc
        Dim NewRadiusBox As RadiusBox
        Dim NewPoint As Point
        Dim XLeft, XRight, YTop, YBottom As Double
        Dim EndAngle As Double
        Dim OAPos1, OAPos2, OARelVal As Double

        ' A negative sweep is turned to start at its other end; start π/2 with sweep -π/2 becomes
        ' start 0 with sweep π/2.
        If ArcAngle < 0 Then
            StartAngle += ArcAngle
            ArcAngle = Math.Abs(ArcAngle)
        End If

        EndAngle = StartAngle + ArcAngle

        ' After this normalising, an EndAngle below StartAngle means the arc crosses angle 0. An
        ' end at most one degree past 2π is clamped to 2π instead of wrapped, so it is not read as
        ' crossing.
        If StartAngle < 0 Then
            StartAngle = Math.PI * 2 + StartAngle
        End If

        If EndAngle > Math.PI * 2 Then
            If EndAngle > (Math.PI * 2) + (Math.PI / 180) Then
                EndAngle -= Math.PI * 2
            Else
                EndAngle = Math.PI * 2
            End If
        End If

        ' A side reaches the full radius when the arc passes its extreme angle (π for left, 0 for
        ' right, 3π/2 for top, π/2 for bottom). Otherwise the bound uses the end closer to that
        ' angle, projected with the cosine of the gap. For start 0 and end π/2, the left gaps are
        ' π and π/2, so XLeft = CenterX - Radius × cos(π/2) = CenterX.
        If (StartAngle <= Math.PI And EndAngle >= Math.PI) Or (EndAngle < StartAngle And (StartAngle <= Math.PI Or EndAngle >= Math.PI)) Then
            XLeft = CenterX - Radius
        Else
            OAPos1 = Math.Abs(Math.PI - StartAngle)
            OAPos2 = Math.Abs(Math.PI - EndAngle)
            If OAPos1 < OAPos2 Then
                OARelVal = OAPos1
            Else
                OARelVal = OAPos2
            End If
            XLeft = CenterX - (Radius * Math.Cos(OARelVal))
        End If

        ' The right side, at angle 0, is only passed when the arc wraps (StartAngle >= EndAngle);
        ' the gap to 0 is measured both ways round the circle.
        If StartAngle >= EndAngle Then
            XRight = CenterX + Radius
        Else
            If StartAngle > Math.PI Then
                OAPos1 = (Math.PI * 2) - StartAngle
            Else
                OAPos1 = StartAngle
            End If
            If EndAngle > Math.PI Then
                OAPos2 = (Math.PI * 2) - EndAngle
            Else
                OAPos2 = EndAngle
            End If
            If OAPos1 < OAPos2 Then
                OARelVal = OAPos1
            Else
                OARelVal = OAPos2
            End If
            XRight = CenterX + (Radius * Math.Cos(OARelVal))
        End If

        If (StartAngle <= (Math.PI * 3 / 2) And (EndAngle > (Math.PI * 3 / 2) Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= (Math.PI * 3 / 2)) Then
            YTop = CenterY - Radius
        Else
            If StartAngle < (Math.PI / 2) Then
                OAPos1 = (Math.PI / 2) + StartAngle
            ElseIf StartAngle > (Math.PI * 3 / 2) Then
                OAPos1 = StartAngle - (Math.PI * 3 / 2)
            Else
                OAPos1 = (Math.PI * 2) - (StartAngle - (Math.PI / 2))
            End If
            If EndAngle < (Math.PI / 2) Then
                OAPos2 = (Math.PI / 2) + EndAngle
            ElseIf EndAngle > (Math.PI * 3 / 2) Then
                OAPos2 = EndAngle - (Math.PI * 3 / 2)
            Else
                OAPos2 = (Math.PI * 3 / 2) - EndAngle
            End If
            If OAPos1 < OAPos2 Then
                OARelVal = OAPos1
            Else
                OARelVal = OAPos2
            End If
            YTop = CenterY - (Radius * Math.Cos(OARelVal))
        End If

        ' For the bottom side, the gap to π/2 is measured from each end, going through 5π/2 for
        ' ends at or past 3π/2.
        If (StartAngle <= Math.PI / 2 And EndAngle >= Math.PI / 2) Or (StartAngle > EndAngle And (StartAngle <= Math.PI / 2 Or EndAngle >= Math.PI / 2)) Then
            YBottom = CenterY + Radius
        Else
            If StartAngle <= Math.PI / 2 Then
                OAPos1 = (Math.PI / 2) - StartAngle
            ElseIf StartAngle >= (Math.PI * 3 / 2) Then
                OAPos1 = (Math.PI * 5 / 2) - StartAngle
            Else
                OAPos1 = StartAngle - (Math.PI / 2)
            End If
            If EndAngle <= Math.PI / 2 Then
                OAPos2 = (Math.PI / 2) - EndAngle
            ElseIf EndAngle >= (Math.PI * 3 / 2) Then
                OAPos2 = (Math.PI * 5 / 2) - EndAngle
            Else
                OAPos2 = EndAngle - (Math.PI / 2)
            End If
            If OAPos1 < OAPos2 Then
                OARelVal = OAPos1
            Else
                OARelVal = OAPos2
            End If
            YBottom = CenterY + (Radius * Math.Cos(OARelVal))
        End If

        ' The top-left corner becomes StartPoint and the bottom-right corner EndPoint, which
        ' CalcCompLengths reads as minimum and maximum coordinates.
        NewPoint = New Point()
        NewPoint.X = CSng(XLeft)
        NewPoint.Y = CSng(YTop)

        NewRadiusBox.StartPoint = NewPoint

        NewPoint = New Point()
        NewPoint.X = CSng(XRight)
        NewPoint.Y = CSng(YBottom)

        NewRadiusBox.EndPoint = NewPoint

        GetArcWidthHeight = NewRadiusBox

    End Function

#End Region

End Class
