' Builds grille bar cut data for every glass lite of a window and, in dimension-drawing mode,
' draws grille dimensions from that data. Each pattern bar is first assigned to a lite by its
' midpoint. Each of the three grille layers that has grilles then gets a bar thickness, an
' adjusted coping offset, and an array of GrilleBarBom entries holding cut angles, end points,
' lengths and notches. Split pieces and a zero-length edge bar are appended to that array, like
' bars are combined, and transom-mullion bars are measured in their own array but notched against
' the main one. GrilleBOMType only decides whether empty drawing settings switch a layer off and
' whether anything is drawn at the end.
#If Not PARADIGMPLUSV23 Then
Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' The window's glass, DO geometry and grille pattern must already be laid out; pattern bars
    ''' are changed in place (vertical ends may be swapped), so callers see those changes
    ''' afterwards.
    ''' </summary>
    Private Sub CalcGrilleBom(ByVal oW As ParadigmPlus.Window, ByVal GrilleBOMType As GrilleBOMTypes)
        ' Nothing happens for a window with zero, negative or NaN width or height, so every square
        ' root and trigonometric step below works on a sized window.
        If oW.Width > 0 And oW.Height > 0 AndAlso Not Single.IsNaN(oW.Width) AndAlso Not Single.IsNaN(oW.Height) Then
            Dim glassCount As Integer = 0
            Dim oGrilleBar As GrilleBar
            Dim GrilleOffset As OffsetOrientation
            Dim cntr As Integer
            Dim GrilleType As String
            Dim BarThickness As Single
            Dim Stem_Thickness_X_Intersection As Single
            Dim Radius_Stem_Thickness As Single
            Dim CutLength As Single
            Dim Stem_Thickness_T_Intersection As Single
            Dim MullWindRot As Double
            Dim length As Double
            Dim D1 As Double
            Dim D2 As Double
            Dim midX As Single, midY As Single
            Dim GA As UnitsGrillesSettings
            Dim GS As GrilleSettings
            Dim Grille() As GrilleBarBom, CRGrille() As GrilleBarBom
            Dim h As Integer

            ' Each glass lite is handled on its own with freshly emptied bar lists; GA is read
            ' right after GetGrilleAppSettings, so that call is where this lite's layer settings
            ' come from.
            For Each gl As Glass In oW.glass
                Call GetGrilleAppSettings(oW, gl, GA, GrilleBOMType)
                Dim GrilleBars As New GrilleBarList, CRGrilleBars As New GrilleBarList
                glassCount += 1
                ' Vertical bars are normalized so DrawStartY is never above DrawEndY; this writes
                ' to the shared pattern bars and runs again for each lite, changing nothing after
                ' the first pass.
                If Not oW.Grillepattern Is Nothing Then
                    For Each oGrilleBar In oW.Grillepattern.GrilleBars
                        If oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical Then
                            If oGrilleBar.DrawStartY > oGrilleBar.DrawEndY Then
                                Dim tempSingleY As Single
                                tempSingleY = oGrilleBar.DrawStartY
                                oGrilleBar.DrawStartY = oGrilleBar.DrawEndY
                                oGrilleBar.DrawEndY = tempSingleY
                            End If
                        End If
                    Next
                End If
                If Not oW.Grillepattern Is Nothing Then
                    For Each oGrilleBar In oW.Grillepattern.GrilleBars
                        ' A bar belongs to a lite when its midpoint lies inside the lite's DO
                        ' rectangle, edges included; a bar from (0,10) to (40,10) has midpoint
                        ' (20,10) and joins a lite whose DO spans X 0..40 and Y 0..20. Because the
                        ' bounds are inclusive, a midpoint exactly on an edge shared by two lites
                        ' puts the bar in both.
                        midX = (oGrilleBar.DrawEndX - oGrilleBar.DrawStartX) / 2 + oGrilleBar.DrawStartX
                        midY = (oGrilleBar.DrawEndY - oGrilleBar.DrawStartY) / 2 + oGrilleBar.DrawStartY
                        ' In hexagon windows a circle bar with any draw coordinate equal to zero
                        ' is placed by its center instead of by the midpoint of its draw ends.
                        If oW.WindowType = WindowTypes.Hexagon And ((oGrilleBar.GrilleBarType = GrilleBarTypes.Circle) And ((oGrilleBar.DrawStartX = 0) Or (oGrilleBar.DrawStartY = 0) Or (oGrilleBar.DrawEndX = 0) Or (oGrilleBar.DrawEndY = 0))) Then
                            midX = oGrilleBar.CenterX
                            midY = oGrilleBar.CenterY
                        End If
                        If midX >= gl.DOStartX - 0 And midX <= gl.DOStartX + gl.DOWidth + 0 And midY >= gl.DOStartY - 0 And midY <= gl.DOStartY + gl.DOHeight + 0 Then
                            ' TransomMullion bars go to the separate CR list; every other type,
                            ' circles and metal bars included, goes into GrilleBars.
                            If oGrilleBar.GrilleBarType = GrilleBarTypes.TransomMullion Then
                                CRGrilleBars.Add(oGrilleBar)
                            Else
                                GrilleBars.Add(oGrilleBar)
                            End If
                        End If
                    Next
                End If
                ' All layer work, the CR bars included, sits inside this check, so a lite whose
                ' only bars are transom mullions produces no entries here.
                If GrilleBars.Count > 0 Then
                    ' Passes 0, 1 and 2 read the interior, internal and exterior layer settings
                    ' from GA in that order; the same index mapping names the BOM group below.
                    For cntr = 0 To 2
                        Select Case cntr
                            Case 0
                                GS = GA.InteriorGrilles
                            Case 1
                                GS = GA.InternalGrilles
                            Case 2
                                GS = GA.ExteriorGrilles
                        End Select
                        ' In dimension-drawing mode a layer whose drawing-settings list exists but
                        ' is empty is switched off, since there would be nothing to draw for it.
                        If GrilleBOMType = GrilleBOMTypes.RunGrilleDimensionDrawing AndAlso GS.GrilleDrawingSettings IsNot Nothing AndAlso GS.GrilleDrawingSettings.Count = 0 Then
                            GS.HasGrilles = False
                        End If
                        If GS.HasGrilles = True Then
                            Select Case cntr
                                Case 0
                                    GrilleType = "Interior"
                                Case 1
                                    GrilleType = "Internal"
                                Case 2
                                    GrilleType = "Exterior"
                            End Select
                            ' Thickness and the X-, radius- and T-intersection stem values come
                            ' from the layer settings; CutLength is the bar width used for lengths
                            ' at T intersections and Stem_Width the one used in the general
                            ' end-length math.
                            BarThickness = GS.BarThickness
                            Stem_Thickness_X_Intersection = GS.Stem_Thickness_X_Intersection
                            Radius_Stem_Thickness = GS.Radius_Stem_Thickness
                            CutLength = GS.Bar_Width_4_Length_Calc_at_T_Intersection
                            Stem_Thickness_T_Intersection = GS.Stem_Thickness_T_Intersection
                            Dim Stem_Width As Single
                            Stem_Width = GS.Bar_Width_4_Length_Calc
                            ' Bar thickness falls back in order: layer setting, the window's
                            ' grille app value, the grille app value after re-running its logic on
                            ' the first question, and finally 0.25; each step runs only while the
                            ' value is still zero or negative.
                            If BarThickness <= 0 Then
                                BarThickness = oW.Grilleapp.BarThickness
                            End If
                            If BarThickness <= 0 And oW.Grilleapp.Questions.Count > 0 Then
                                oW.Grilleapp.QuestionChangeLogic(oW.Grilleapp.Questions(0), oW.Grilleapp.Questions(0))
                                BarThickness = oW.Grilleapp.BarThickness
                            End If
                            If BarThickness <= 0 Then
                                BarThickness = 0.25
                            End If
                            Dim GrilleBOM As New BOMGroup(GrilleType & " Grilles")
                            ' A nonzero four-sides value overrides all four per-side offsets;
                            ' otherwise the layer's Coping_Offset is copied side by side.
                            If GS.Coping_Offset_4_Sides <> 0 Then
                                GrilleOffset.Head = GS.Coping_Offset_4_Sides
                                GrilleOffset.LeftSide = GS.Coping_Offset_4_Sides
                                GrilleOffset.RightSide = GS.Coping_Offset_4_Sides
                                GrilleOffset.Sill = GS.Coping_Offset_4_Sides
                            Else
                                GrilleOffset = GS.Coping_Offset
                            End If
                            ' For glass-based layers each offset is reduced by the gap between
                            ' glass and DO on that side; a sill offset of 0.25 with DOStartY 0.5
                            ' above glass StartY becomes -0.25. The right side uses the glass
                            ' right edge minus the DO right edge.
                            If GS.Glass_Based = True Then
                                GrilleOffset.Sill = GrilleOffset.Sill - (gl.DOStartY - gl.StartY)
                                GrilleOffset.LeftSide = GrilleOffset.LeftSide - (gl.DOStartX - gl.StartX)
                                GrilleOffset.RightSide = GrilleOffset.RightSide - (gl.StartX + gl.Width - gl.DOStartX - gl.DOWidth)
                                ' MullWindRot is declared once for the whole method, so without a
                                ' "Frame Pitch Angle" dimension it keeps its earlier value, zero
                                ' at first; it goes straight into Math.Cos and Math.Tan, which
                                ' take radians.
                                If Not oW.Dimensions("Frame Pitch Angle") Is Nothing Then
                                    MullWindRot = oW.Dimensions("Frame Pitch Angle").Value
                                End If
                                Select Case oW.WindowType
                                    Case WindowTypes.RightTriangle, WindowTypes.Pentagon
                                        ' For right triangles and pentagons the vertical head gap
                                        ' D1 is projected by the cosine of the pitch angle before
                                        ' it is taken off the head offset.
                                        D1 = gl.StartY + gl.Height - gl.DOStartY - gl.DOHeight
                                        GrilleOffset.Head = GrilleOffset.Head - CSng(D1 * Math.Cos(MullWindRot))
                                    Case WindowTypes.LeanTo, WindowTypes.Flat, WindowTypes.Trapezoid
                                        ' For lean-to, flat and trapezoid shapes D2 is the
                                        ' right-side gap when facing inward and the left-side gap
                                        ' otherwise; the vertical head gap is reduced by
                                        ' D2·tan(angle), then projected. Example: gap 1, D2 0.5,
                                        ' angle 0.5 gives D1 = 1 − 0.273 = 0.727 and a head
                                        ' reduction of 0.727·0.878 ≈ 0.638.
                                        If oW.Facing = FacingTypes.Inward Then
                                            D2 = gl.StartX + gl.Width - gl.DOStartX - gl.DOWidth
                                        Else
                                            D2 = gl.DOStartX - gl.StartX
                                        End If
                                        D1 = gl.StartY + gl.Height - (gl.DOStartY + gl.DOHeight)
                                        D1 = D1 - (D2 * Math.Tan(MullWindRot))
                                        GrilleOffset.Head = GrilleOffset.Head - CSng(D1 * Math.Cos(MullWindRot))
                                    Case WindowTypes.GothicArch, WindowTypes.Oval, WindowTypes.Octagon, WindowTypes.PalladianArch, WindowTypes.Createaview, WindowTypes.Speciality, WindowTypes.SemiHexagon, WindowTypes.SemiOctagon
                                        ' For arched and multi-sided shapes the head is reduced by
                                        ' the first glass radius segment's radius minus the first
                                        ' DO radius segment's radius; if either has none, the head
                                        ' is left alone. Every path here jumps to goToDraw, past
                                        ' the rest of the Select.
                                        For Each ISO As ISegment In gl.GlassSegments
                                            If ISO.SegmentType = SegmentTypes.CircularRadius Then
                                                For Each ISI As ISegment In gl.DOSegments
                                                    If ISI.SegmentType = SegmentTypes.CircularRadius Then
                                                        GrilleOffset.Head = GrilleOffset.Head - (CType(ISO, RadiusSegment).Radius - CType(ISI, RadiusSegment).Radius)
                                                        GoTo goToDraw
                                                    End If
                                                Next
                                                GoTo goToDraw
                                            End If
                                        Next
                                        GoTo goToDraw
                                    Case Else
                                        ' Remaining window types subtract the plain vertical gap
                                        ' between the glass top and the DO top.
                                        GrilleOffset.Head = GrilleOffset.Head - (gl.StartY + gl.Height - gl.DOStartY - gl.DOHeight)
                                End Select
                            End If
goToDraw:
                            ' End work types always come from the layer's Coping_Offset, so the
                            ' uniform four-sides branch keeps them too; the adjusted offset is
                            ' then written back into GS before GS is used further down.
                            GrilleOffset.HeadEndWorkType = GS.Coping_Offset.HeadEndWorkType
                            GrilleOffset.LeftSideEndWorkType = GS.Coping_Offset.LeftSideEndWorkType
                            GrilleOffset.RightSideEndWorkType = GS.Coping_Offset.RightSideEndWorkType
                            GrilleOffset.SillEndWorkType = GS.Coping_Offset.SillEndWorkType
                            GS.Coping_Offset = GrilleOffset
                            ' One entry per non-CR bar, each with a two-element BarCutAngle: index
                            ' 0 is the start cut, index 1 the end cut.
                            ReDim Grille(GrilleBars.Count - 1)
                            For h = 0 To UBound(Grille)
                                ReDim Grille(h).BarCutAngle(1)
                            Next
                            For h = 0 To GrilleBars.Count - 1
                                Grille(h).Quantity = 1
                                Grille(h).GrilleBar = GrilleBars(h)
                                ' Metal bars skip GetParallelLines, so their BarThickness is not
                                ' set here. Any other bar is flagged as a wide checkrail when its
                                ' own thickness differs from the grille app thickness by more than
                                ' 0.03125, for example 0.75 against 0.625.
                                If Grille(h).GrilleBar.GrilleBarType <> GrilleBarTypes.Metal Then
                                    Call GetParallelLines(Grille(h).GrilleBar, Grille(h).BarThickness)
                                    If Math.Abs(Grille(h).BarThickness - oW.Grilleapp.BarThickness) > 0.03125 Then
                                        Grille(h).BarIsWideCheckrail = True
                                    End If
                                End If
                                Grille(h).BarType = GrilleBars(h).GrilleBarType
                                Grille(h).BarType_Radius = Me.GetRadiusGrilleBarBOMType(oGrilleBar, gl)
                            Next
                            Dim SplitGrilles() As GrilleBarBom = Nothing
                            For h = 0 To GrilleBars.Count - 1
                                oGrilleBar = GrilleBars(h)
                                Select Case oGrilleBar.GrilleBarType
                                    ' Circle and metal bars keep a zero BarAngle while every other
                                    ' type gets its angle from GetAngle; cut angles are computed
                                    ' for every type.
                                    Case GrilleBarTypes.Circle, GrilleBarTypes.Metal
                                    Case Else
                                        Grille(h).BarAngle = Me.GetAngle(oGrilleBar)
                                End Select
                                Grille(h).BarCutAngle = Me.GetCutAngle(oGrilleBar, Grille(h).BarThickness)
                                Grille(h).BarType = oGrilleBar.GrilleBarType
                                Grille(h).BarType_Radius = Me.GetRadiusGrilleBarBOMType(oGrilleBar, gl)
                                If Grille(h).BarType = GrilleBarTypes.TransomMullion Then
                                    Dim segLength As Single
                                    Dim curLength As Single = 0
                                    Dim sg As ISegment
                                    Dim LineSeg As LineSegment
                                    Dim RadSeg As RadiusSegment
                                    For Each sg In oGrilleBar.GrilleBarSegments
                                        If sg.SegmentType = SegmentTypes.Line Then
                                            LineSeg = CType(sg, LineSegment)
                                            segLength = Math.Sqrt(Math.Pow(LineSeg.StartX - LineSeg.EndX, 2) + Math.Pow(LineSeg.StartY - LineSeg.EndY, 2))
                                        Else    'radius segment
                                            RadSeg = CType(sg, RadiusSegment)
                                            segLength = Math.Abs(RadSeg.EndAngle * RadSeg.Radius)
                                        End If
                                        If segLength > curLength Then
                                            curLength = segLength
                                            Grille(h).Length = curLength
                                            If sg.SegmentType = SegmentTypes.Line Then
                                                Grille(h).StartX = LineSeg.StartX
                                                Grille(h).StartY = LineSeg.StartY
                                                Grille(h).EndX = LineSeg.EndX
                                                Grille(h).EndY = LineSeg.EndY
                                            Else
                                                Grille(h).EndX = oGrilleBar.DrawEndX
                                                Grille(h).EndY = oGrilleBar.DrawEndY
                                                Grille(h).StartX = oGrilleBar.DrawStartX
                                                Grille(h).StartY = oGrilleBar.DrawStartY
                                                Grille(h).OSRadius = RadSeg.Radius
                                                Grille(h).CenterX = RadSeg.CenterX
                                                Grille(h).CenterY = RadSeg.CenterY
                                            End If
                                        End If
                                    Next
                                ElseIf Grille(h).BarType = GrilleBarTypes.Circle Then
                                    ' Circle bars are measured on their outer edge: OSRadius and
                                    ' ISRadius are the draw radius plus and minus half the bar
                                    ' thickness, so radius 10 with thickness 0.75 gives 10.375 and
                                    ' 9.625.
                                    Grille(h).OSRadius = oGrilleBar.Radius + BarThickness / 2
                                    Grille(h).ISRadius = oGrilleBar.Radius - BarThickness / 2
                                    Grille(h).CenterX = oGrilleBar.CenterX
                                    Grille(h).CenterY = oGrilleBar.CenterY
                                    ' A start within half a bar thickness of the DO bottom is set
                                    ' at the sill plus its offset and solved onto the right half
                                    ' of the outer circle. A start at the DO right edge moves in
                                    ' by the right offset and is solved onto the upper half. Any
                                    ' other start is scaled radially from the draw point out to
                                    ' OSRadius, and Scallop bars always take that radial case.
                                    If oGrilleBar.StartTouch = True Then
                                        If oGrilleBar.DrawStartY + BarThickness / 2 > gl.DOStartY And oGrilleBar.DrawStartY - BarThickness / 2 < gl.DOStartY And Grille(h).BarType_Radius <> RadiusGrilleBarBOMType.Scallop Then
                                            Grille(h).StartY = oGrilleBar.DrawStartY + GrilleOffset.Sill
                                            Grille(h).StartX = oGrilleBar.CenterX + Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).StartY - oGrilleBar.CenterY, 2))
                                        ElseIf oGrilleBar.DrawStartX + BarThickness / 2 > gl.DOStartX + gl.DOWidth And oGrilleBar.DrawStartX - BarThickness / 2 < gl.DOStartX + gl.DOWidth And Grille(h).BarType_Radius <> RadiusGrilleBarBOMType.Scallop Then
                                            Grille(h).StartX = oGrilleBar.DrawStartX - GrilleOffset.RightSide
                                            Grille(h).StartY = oGrilleBar.CenterY + Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).StartX - oGrilleBar.CenterX, 2))
                                        Else
                                            Grille(h).StartX = Grille(h).OSRadius * (oGrilleBar.DrawStartX - oGrilleBar.CenterX) / oGrilleBar.Radius + oGrilleBar.CenterX
                                            Grille(h).StartY = Grille(h).OSRadius * (oGrilleBar.DrawStartY - oGrilleBar.CenterY) / oGrilleBar.Radius + oGrilleBar.CenterY
                                        End If
                                    Else
                                        ' When a free start rounds to the same point as the end,
                                        ' the bar is handled as a closed loop and the start is
                                        ' shifted in X by half CutLength less half the thickness.
                                        ' Octagon windows with GPI 12 keep the draw start
                                        ' unchanged, and other free starts solve the outer circle
                                        ' for X at the shifted Y.
                                        If Math.Round(oGrilleBar.DrawStartX) = Math.Round(oGrilleBar.DrawEndX) And Math.Round(oGrilleBar.DrawStartY) = Math.Round(oGrilleBar.DrawEndY) Then
                                            Grille(h).StartX = oGrilleBar.DrawStartX - BarThickness / 2 + CutLength / 2
                                            Grille(h).StartY = oGrilleBar.DrawStartY
                                        ElseIf oW.Grillepattern.GPI = 12 And oW.WindowType = WindowTypes.Octagon Then
                                            Grille(h).StartX = oGrilleBar.DrawStartX
                                            Grille(h).StartY = oGrilleBar.DrawStartY
                                        Else
                                            Grille(h).StartY = oGrilleBar.DrawStartY - BarThickness / 2 + CutLength / 2
                                            Grille(h).StartX = oGrilleBar.CenterX + Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).StartY - oGrilleBar.CenterY, 2))
                                        End If
                                    End If
                                    ' The end mirrors the start: a sill touch is solved on the
                                    ' left half, a left-edge touch moves in by the left offset,
                                    ' and a free end uses the same closed-loop and shifted-Y rules
                                    ' without the octagon case.
                                    If oGrilleBar.EndTouch = True Then
                                        If oGrilleBar.DrawEndY + BarThickness / 2 > gl.DOStartY And oGrilleBar.DrawEndY - BarThickness / 2 < gl.DOStartY And Grille(h).BarType_Radius <> RadiusGrilleBarBOMType.Scallop Then
                                            Grille(h).EndY = oGrilleBar.DrawEndY + GrilleOffset.Sill
                                            Grille(h).EndX = oGrilleBar.CenterX - Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).EndY - oGrilleBar.CenterY, 2))
                                        ElseIf oGrilleBar.DrawEndX + BarThickness / 2 > gl.DOStartX And oGrilleBar.DrawEndX - BarThickness / 2 < gl.DOStartX And Grille(h).BarType_Radius <> RadiusGrilleBarBOMType.Scallop Then
                                            Grille(h).EndX = oGrilleBar.DrawEndX + GrilleOffset.LeftSide
                                            Grille(h).EndY = oGrilleBar.CenterY + Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).EndX - oGrilleBar.CenterX, 2))
                                        Else
                                            Grille(h).EndX = Grille(h).OSRadius * (oGrilleBar.DrawEndX - oGrilleBar.CenterX) / oGrilleBar.Radius + oGrilleBar.CenterX
                                            Grille(h).EndY = Grille(h).OSRadius * (oGrilleBar.DrawEndY - oGrilleBar.CenterY) / oGrilleBar.Radius + oGrilleBar.CenterY
                                        End If
                                    Else
                                        If Math.Round(oGrilleBar.DrawStartX) = Math.Round(oGrilleBar.DrawEndX) And Math.Round(oGrilleBar.DrawStartY) = Math.Round(oGrilleBar.DrawEndY) Then
                                            Grille(h).EndX = oGrilleBar.DrawStartX - BarThickness / 2 + CutLength / 2
                                            Grille(h).EndY = oGrilleBar.DrawStartY
                                        Else
                                            Grille(h).EndY = oGrilleBar.DrawEndY - BarThickness / 2 + CutLength / 2
                                            Grille(h).EndX = oGrilleBar.CenterX - Math.Sqrt(Math.Pow(Grille(h).OSRadius, 2) - Math.Pow(Grille(h).EndY - oGrilleBar.CenterY, 2))
                                        End If
                                    End If
                                    Dim straightDist As Double
                                    ' Length is the outer arc over the chord between the two end
                                    ' points, 2R·asin(c/2R); R 10 with chord 10 gives asin(0.5) =
                                    ' π/6, so about 10.47.
                                    straightDist = Math.Sqrt(Math.Pow(Grille(h).StartX - Grille(h).EndX, 2) + Math.Pow(Grille(h).StartY - Grille(h).EndY, 2))
                                    Grille(h).Length = 2 * Grille(h).OSRadius * Math.Asin(straightDist / 2 / Grille(h).OSRadius)
                                    ' Coincident ends give a near-zero arc, so any arc shorter
                                    ' than the bar thickness is taken as a full circle, 2πR, about
                                    ' 62.83 for R 10.
                                    If Grille(h).Length < BarThickness Then
                                        Grille(h).Length = 2 * Math.PI * Grille(h).OSRadius
                                    End If
                                Else
                                    ' Straight bars are lengthened or shortened along their own
                                    ' angle at each end, with length as the signed distance moved
                                    ' along that direction.
                                    Dim oGrilleBarAngle As Double = Me.GetAngle(oGrilleBar)
                                    If oGrilleBar.StartTouch = True Then
                                        ' A touching start is matched to an edge within 0.0625,
                                        ' checked left, sill, right, then head. The chosen offset
                                        ' is divided by the cosine of the start cut angle and
                                        ' negated, then half the stem width times the tangent of
                                        ' that angle is added. Example: a bar at angle 0 from X 0
                                        ' to 30, left offset 0.5 and cut angle 0 give length −0.5,
                                        ' so StartX becomes 0.5.
                                        If Math.Abs(oGrilleBar.DrawStartX - gl.DOStartX) <= 0.0625 Then
                                            length = -GrilleOffset.LeftSide / Math.Cos(Grille(h).BarCutAngle(0))
                                        ElseIf Math.Abs(oGrilleBar.DrawStartY - gl.DOStartY) <= 0.0625 Then
                                            length = -GrilleOffset.Sill / Math.Cos(Grille(h).BarCutAngle(0))
                                        ElseIf Math.Abs(oGrilleBar.DrawStartX - (gl.DOStartX + gl.DOWidth)) <= 0.0625 Then
                                            length = -GrilleOffset.RightSide / Math.Cos(Grille(h).BarCutAngle(0))
                                        Else
                                            length = -GrilleOffset.Head / Math.Cos(Grille(h).BarCutAngle(0))
                                        End If
                                        length += Stem_Width / 2 * Math.Tan(Grille(h).BarCutAngle(0))
                                    Else
                                        ' A free start meets another bar and is pushed back by
                                        ' half the bar thickness less half CutLength; thickness
                                        ' 0.75 and CutLength 0.5 extend the start 0.125 beyond its
                                        ' draw point.
                                        length = (Grille(h).BarThickness / 2 - CutLength / 2) / Math.Cos(Grille(h).BarCutAngle(0))
                                        length += Stem_Width / 2 * Math.Tan(Grille(h).BarCutAngle(0))
                                    End If
                                    Grille(h).StartX = oGrilleBar.DrawStartX - length * Math.Cos(oGrilleBarAngle)
                                    Grille(h).StartY = oGrilleBar.DrawStartY - length * Math.Sin(oGrilleBarAngle)
                                    ' The end checks the same edges in the same order, then
                                    ' negates the result; in the example above a right offset of
                                    ' 0.5 gives length −0.5, EndX 29.5 and a bar length of 29.
                                    If oGrilleBar.EndTouch = True Then
                                        If Math.Abs(oGrilleBar.DrawEndX - gl.DOStartX) <= 0.0625 Then
                                            length = GrilleOffset.LeftSide / Math.Cos(Grille(h).BarCutAngle(1))
                                        ElseIf Math.Abs(oGrilleBar.DrawEndY - gl.DOStartY) <= 0.0625 Then
                                            length = GrilleOffset.Sill / Math.Cos(Grille(h).BarCutAngle(1))
                                        ElseIf Math.Abs(oGrilleBar.DrawEndX - (gl.DOStartX + gl.DOWidth)) <= 0.0625 Then
                                            length = GrilleOffset.RightSide / Math.Cos(Grille(h).BarCutAngle(1))
                                        Else
                                            length = GrilleOffset.Head / Math.Cos(Grille(h).BarCutAngle(1))
                                        End If
                                        length = -(length - Stem_Width / 2 * Math.Tan(Grille(h).BarCutAngle(1)))
                                    Else
                                        length = (Grille(h).BarThickness / 2 - CutLength / 2) / Math.Cos(Grille(h).BarCutAngle(1))
                                        length += Stem_Width / 2 * Math.Tan(Grille(h).BarCutAngle(1))
                                    End If
                                    Grille(h).EndX = oGrilleBar.DrawEndX + length * Math.Cos(oGrilleBarAngle)
                                    Grille(h).EndY = oGrilleBar.DrawEndY + length * Math.Sin(oGrilleBarAngle)
                                    Grille(h).Length = Math.Sqrt(Math.Pow(Grille(h).EndX - Grille(h).StartX, 2) + Math.Pow(Grille(h).EndY - Grille(h).StartY, 2))
                                End If
                                ' Notches for this bar are computed against the Grille array using
                                ' the layer's stem thicknesses. When the layer asks for it, the
                                ' bar is then split at wide checkrails and the extra pieces
                                ' collect in SplitGrilles.
                                GetNotchLocations(Grille(h), Grille, Grille(h).BarThickness, Stem_Thickness_X_Intersection, Radius_Stem_Thickness, Stem_Thickness_T_Intersection, GS.Stem_Thickness_X_Intersection_WideCR)
                                If GS.SplitBarAtWideCheckRail Then
                                    SplitGrilleBarBOMAtWideCR(Grille(h), SplitGrilles)
                                End If
                            Next
                            ' Split pieces are appended only after the main loop, so index h stays
                            ' aligned with GrilleBars inside it; entries without a GrilleBar are
                            ' skipped.
                            If Not SplitGrilles Is Nothing Then
                                For j As Integer = 0 To UBound(SplitGrilles)
                                    If Not SplitGrilles(j).GrilleBar Is Nothing Then
                                        ReDim Preserve Grille(UBound(Grille) + 1)
                                        Grille(UBound(Grille)) = SplitGrilles(j)
                                    End If
                                Next
                            End If
                            ' If the lite has horizontals but no verticals, a vertical bar along
                            ' the DO left edge is added with zero length and one notch per
                            ' horizontal. ReDim Preserve Notches(0) leaves an empty first slot, so
                            ' real notches start at index 1. Example: horizontal at Y 10, cut
                            ' start 0.25, T stem 0.5 gives length 9.5, center 9.75 and width
                            ' 2·|9.75 − 9.5| = 0.5.
                            Dim OneBar As Boolean = True
                            For i As Integer = 0 To GrilleBars.Count - 1
                                If GrilleBars(i).GrilleBarType = GrilleBarTypes.Vertical Then OneBar = False
                            Next
                            If OneBar Then
                                OneBar = False
                                For i As Integer = 0 To GrilleBars.Count - 1
                                    If GrilleBars(i).GrilleBarType = GrilleBarTypes.Horizontal Then OneBar = True
                                Next
                            End If
                            If OneBar Then
                                ReDim Preserve Grille(UBound(Grille) + 1)
                                ReDim Grille(UBound(Grille)).BarCutAngle(1)
                                ReDim Preserve Grille(UBound(Grille)).Notches(0)
                                Grille(UBound(Grille)).BarType = GrilleBarTypes.Vertical
                                Grille(UBound(Grille)).StartX = gl.DOStartX
                                Grille(UBound(Grille)).StartY = gl.DOStartY
                                Grille(UBound(Grille)).EndX = gl.DOStartX
                                Grille(UBound(Grille)).EndY = gl.DOStartY + gl.DOHeight
                                Dim CutStartX As Single = gl.DOStartX + GrilleOffset.LeftSide
                                Dim CutStartY As Single = gl.DOStartY + GrilleOffset.Sill
                                Grille(UBound(Grille)).Quantity = 1
                                Grille(UBound(Grille)).Length = 0
                                For i As Integer = 0 To GrilleBars.Count - 1
                                    If GrilleBars(i).GrilleBarType = GrilleBarTypes.Horizontal Then
                                        ReDim Preserve Grille(UBound(Grille)).Notches(UBound(Grille(UBound(Grille)).Notches) + 1)
                                        With Grille(UBound(Grille)).Notches(UBound(Grille(UBound(Grille)).Notches))
                                            .Length = GrilleBars(i).DrawStartY - CutStartY - Stem_Thickness_T_Intersection / 2
                                            .NotchCenterP = New Point(0, GrilleBars(i).DrawStartY - CutStartY)
                                            .NotchWidth = 2 * Math.Abs(Math.Sqrt(Math.Pow(.NotchCenterP.X, 2) + Math.Pow(.NotchCenterP.Y, 2)) - .Length)
                                        End With
                                    End If
                                Next
                            End If
                            ' The mirror case adds a horizontal bar along the DO bottom when there
                            ' are verticals but no horizontals; its notches get only a Length,
                            ' measured from the left-offset start.
                            OneBar = True
                            For i As Integer = 0 To GrilleBars.Count - 1
                                If GrilleBars(i).GrilleBarType = GrilleBarTypes.Horizontal Then OneBar = False
                            Next
                            If OneBar Then
                                OneBar = False
                                For i As Integer = 0 To GrilleBars.Count - 1
                                    If GrilleBars(i).GrilleBarType = GrilleBarTypes.Vertical Then OneBar = True
                                Next
                            End If
                            If OneBar Then
                                ReDim Preserve Grille(UBound(Grille) + 1)
                                ReDim Grille(UBound(Grille)).BarCutAngle(1)
                                ReDim Preserve Grille(UBound(Grille)).Notches(0)
                                Grille(UBound(Grille)).BarType = GrilleBarTypes.Horizontal
                                Grille(UBound(Grille)).StartX = gl.DOStartX
                                Grille(UBound(Grille)).StartY = gl.DOStartY
                                Grille(UBound(Grille)).EndX = gl.DOStartX + gl.DOWidth
                                Grille(UBound(Grille)).EndY = gl.DOStartY
                                Dim CutStartX As Single = gl.DOStartX + GrilleOffset.LeftSide
                                Dim CutStartY As Single = gl.DOStartY + GrilleOffset.Sill
                                Grille(UBound(Grille)).Quantity = 1
                                Grille(UBound(Grille)).Length = 0
                                For i As Integer = 0 To GrilleBars.Count - 1
                                    If GrilleBars(i).GrilleBarType = GrilleBarTypes.Vertical Then
                                        ReDim Preserve Grille(UBound(Grille)).Notches(UBound(Grille(UBound(Grille)).Notches) + 1)
                                        Grille(UBound(Grille)).Notches(UBound(Grille(UBound(Grille)).Notches)).Length = GrilleBars(i).DrawStartX - CutStartX - Stem_Thickness_T_Intersection / 2
                                    End If
                                Next
                            End If
                            ' Synthetic edge bars have no GrilleBar and are skipped; every real
                            ' bar, split pieces included, has its thickness refreshed before
                            ' CombineLikeBars runs over the finished array.
                            For j As Integer = 0 To UBound(Grille)
                                If Not Grille(j).GrilleBar Is Nothing Then
                                    Call GetParallelLines(Grille(j).GrilleBar, Grille(j).BarThickness)
                                End If
                            Next
                            Call CombineLikeBars(oW, Grille)
                            ' CR bars get their own array; with no CR bars, ReDim to −1 makes it
                            ' empty and the loops below do nothing. Their cut angles use the layer
                            ' thickness, not a per-bar one.
                            ReDim CRGrille(CRGrilleBars.Count - 1)
                            For j As Integer = 0 To UBound(CRGrille)
                                ReDim CRGrille(j).BarCutAngle(1)
                            Next
                            For h = 0 To CRGrilleBars.Count - 1
                                oGrilleBar = CRGrilleBars(h)
                                CRGrille(h).GrilleBar = oGrilleBar
                                CRGrille(h).Quantity = 1
                                CRGrille(h).BarCutAngle = Me.GetCutAngle(oGrilleBar, BarThickness)
                                CRGrille(h).BarType = oGrilleBar.GrilleBarType
                                Dim segLength As Single
                                Dim curLength As Single = 0
                                Dim sg As ISegment
                                Dim LineSeg As LineSegment
                                Dim RadSeg As RadiusSegment
                                ' The longest segment of a CR bar sets its length and end points:
                                ' lines by straight-line distance, arcs by |EndAngle·Radius|. An
                                ' arc winner takes the bar's draw ends and gets an inner radius of
                                ' OSRadius less the thickness GetParallelLines reports.
                                For Each sg In oGrilleBar.GrilleBarSegments
                                    If sg.SegmentType = SegmentTypes.Line Then
                                        LineSeg = CType(sg, LineSegment)
                                        segLength = Math.Sqrt(Math.Pow(LineSeg.StartX - LineSeg.EndX, 2) + Math.Pow(LineSeg.StartY - LineSeg.EndY, 2))
                                    Else    'radius segment
                                        RadSeg = CType(sg, RadiusSegment)
                                        segLength = Math.Abs(RadSeg.EndAngle * RadSeg.Radius)
                                    End If
                                    If segLength > curLength Then
                                        curLength = segLength
                                        CRGrille(h).Length = curLength
                                        If sg.SegmentType = SegmentTypes.Line Then
                                            CRGrille(h).StartX = LineSeg.StartX
                                            CRGrille(h).StartY = LineSeg.StartY
                                            CRGrille(h).EndX = LineSeg.EndX
                                            CRGrille(h).EndY = LineSeg.EndY
                                        Else
                                            CRGrille(h).EndX = oGrilleBar.DrawEndX
                                            CRGrille(h).EndY = oGrilleBar.DrawEndY
                                            CRGrille(h).StartX = oGrilleBar.DrawStartX
                                            CRGrille(h).StartY = oGrilleBar.DrawStartY
                                            CRGrille(h).OSRadius = RadSeg.Radius
                                            Dim BarThick As Single
                                            Call GetParallelLines(oGrilleBar, BarThick)
                                            CRGrille(h).ISRadius = CRGrille(h).OSRadius - BarThick
                                        End If
                                    End If
                                Next
                                ' CR bars are notched against the finished Grille array, with the
                                ' layer thickness standing in for every stem value.
                                GetNotchLocations(CRGrille(h), Grille, BarThickness, BarThickness, BarThickness, BarThickness, GS.Stem_Thickness_X_Intersection_WideCR)
                            Next
                            ' Limitation, QA-filtering and BOM runs take no further action here;
                            ' only dimension-drawing runs draw, once for each drawing setting of
                            ' this layer.
                            Select Case GrilleBOMType
                                Case GrilleBOMTypes.RunGrilleLimitations, GrilleBOMTypes.RunGrilleQAFiltering, GrilleBOMTypes.RunGrilleBOMs
                                    'do nothing
                                Case GrilleBOMTypes.RunGrilleDimensionDrawing
                                    If GS.GrilleDrawingSettings IsNot Nothing Then
                                        For Each gr As DrawingDimensionProperties In GS.GrilleDrawingSettings
                                            DrawGrilleDimensions(oW, gl, Grille, gr, GS)
                                        Next gr
                                    End If
                            End Select
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Class
#End If
