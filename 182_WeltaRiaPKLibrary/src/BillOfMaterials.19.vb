' Computes grille bar cut lengths, end points, cut angles and notch positions for a window, one
' glass pane at a time, then sends the results to reporting or to dimension drawing. For each
' pane, bars of the window's grille pattern whose midpoint falls inside the pane's daylight
' opening (DO) are collected, with Radius bars held in a separate list. For each enabled layer
' (interior, internal, exterior), the code resolves the coping offsets and moves each straight
' bar's ends to the coping line or to the bar it meets. Notches are then located against the
' pane's other bars. Synthetic full-span entries are added when a pane has straight bars in one
' direction only, CombineLikeBars is run, and the Radius bars are measured last and notched
' against the finished straight-bar array.
Option Strict Off
Imports System.Math

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "Grilles"
    ''' <summary>
    ''' The geometry is computed the same way for every GrilleBOMType; the type only selects the
    ''' output step at the end. Nothing is returned: results leave through ReportGrilles or
    ''' DrawGrilleDimensions, or are discarded for RunGrilleLimitations.
    ''' </summary>
    Private Sub CalcGrilleBom(ByVal oW As Window, ByVal GrilleBOMType As GrilleBOMTypes)
        ' Per-side offsets from the DO edges at which bar ends are cut, for the current layer.
        ' They are resolved again for each layer and pane, and every end calculation below reads
        ' them.
        Dim Coping_Offset_Struct As OffsetOrientation
        Dim Grille_Name_Str As String
        Dim Bar As GrilleBar
        Dim WindowAngle_Dbl As Double
        Dim UnitsGrilleSettings As UnitsGrillesSettings
        Dim GrilleSettings As GrilleBOMSettings
        Dim BarLine As LineSegment
        Dim BarArc As RadiusSegment
        Dim ParallelBarLine As LineSegment
        Dim ParallelBarArc As RadiusSegment
        ' Layer thickness used for radius single-grid bars and for the whole Radius-bar pass;
        ' individual straight bars use their own BarThickness from GetParallelLines instead.
        Dim barthickness As Single
        Dim i As Integer
        Dim tmp1 As Single
        Dim tmp2 As Single
        Dim StemThicknessX_Sng As Single
        Dim RadiusStemThickness_Sng As Single
        Dim BarWidthAtT_Sng As Single
        Dim StemThicknessT_Sng As Single
        Dim BarWidth_Sng As Single
        Dim SideSetback_Dbl As Double
        Dim HeadSetback_Dbl As Double
        Dim BarLength_Dbl As Double
        Dim BarAngle_Dbl As Double
        Dim ISegment As ISegment
        Dim OSegment As ISegment
        Dim GrilleBarsL As GrilleBarList
        Dim GrilleBarsVList As GrilleBarList
        Dim NeedToSplitBars As Boolean
        Dim BarIdxArr() As GrilleBarBOM
        Dim GrilleBarBOMArr() As GrilleBarBOM
        Dim EmptyBarBOM As GrilleBarBOM
        ' Running maximum of segment lengths for bars made of several segments, so that the
        ' longest segment sets the bar's length and end points.
        Dim LastBarLength_Sng As Single
        Dim Glass As Glass
        Dim BarCenterX_Sng As Single
        Dim BarCenterY_Sng As Single
        Dim NeedToSplitGlassBars As Boolean
        ' Notch record built for the synthetic full-span entries that are added when a pane has
        ' straight bars in one direction only.
        Dim EmptyTopNotch As NotchLocation
        ' DO corner moved inward by the left and sill coping offsets; notch lengths on the
        ' synthetic entries are measured from this point.
        Dim CutDOStartX_Sng As Single
        Dim CutDOStartY_Sng As Single
        ' Receives the thickness that GetParallelLines reports for an arc bar, so the inner radius
        ' can be derived from the outer one.
        Dim Head As Single
        Dim DrawingDimensionProperty As DrawingDimensionProperties


        ' Returns with no output when the width or height is not positive or is NaN, and on the
        ' next check when no grille pattern is set.
        If Not (oW.Width > 0 And oW.Height > 0) OrElse Single.IsNaN(oW.Width) OrElse Single.IsNaN(oW.Height) Then Return
        ' Counts panes. It is incremented once per glass before any filtering and passed to
        ' ReportGrilles as the pane number, so a pane with no bars still uses up a number.
        Dim BarNum As Integer = 0
        If IsNothing(oW.Grillepattern) Then Return
        For Each Glass In oW.glass
            ' Fills UnitsGrilleSettings with the per-layer settings for this window and pane; each
            ' layer below reads its settings from here.
            GetGrilleAppSettings(oW, Glass, UnitsGrilleSettings)
            ' Both lists are rebuilt for each pane. GrilleBarsL holds every non-Radius bar in the
            ' pane, and GrilleBarsVList holds the Radius bars, which are measured only after the
            ' straight bars are finished.
            GrilleBarsL = New GrilleBarList
            GrilleBarsVList = New GrilleBarList
            BarNum += 1
            ' Every bar in the window's pattern is tested against each pane, so a pattern that
            ' crosses several panes is divided between them by bar midpoint.
            For Each Bar In oW.Grillepattern.GrilleBars
                'Start and EndY swapped on Grilles. Flip it!
                If Bar.GrilleBarType = GrilleBarTypes.StraightVertical Then
                    ' After this swap, a vertical bar's start is never above its end, so the
                    ' start-touch and end-touch logic below always treats its lower end as the
                    ' start.
                    If Bar.DrawStartY > Bar.DrawEndY Then
                        tmp1 = Bar.DrawStartY
                        Bar.DrawStartY = Bar.DrawEndY
                        Bar.DrawEndY = tmp1
                    End If
                End If
                ' A bar belongs to this pane when its midpoint lies inside the DO widened by
                ' 0.0625 on every side. Example: with the DO spanning X 10 to 30, a midpoint at X
                ' 30.05 still passes, because 30.05 - 0.0625 <= 30.
                BarCenterX_Sng = Bar.DrawStartX + ((Bar.DrawEndX - Bar.DrawStartX) / 2)
                BarCenterY_Sng = Bar.DrawStartY + ((Bar.DrawEndY - Bar.DrawStartY) / 2)
                If BarCenterX_Sng + 0.0625 >= Glass.DOStartX _
                  And BarCenterX_Sng - 0.0625 <= Glass.DOStartX + Glass.DOWidth _
                  And BarCenterY_Sng + 0.0625 >= Glass.DOStartY _
                  And BarCenterY_Sng - 0.0625 <= Glass.DOStartY + Glass.DOHeight _
                        Then
                    If Bar.GrilleBarType = GrilleBarTypes.Radius Then
                        'Put the vertical arcs in a seperate list, to be processed last
                        GrilleBarsVList.Add(Bar)
                    Else
                        'Put all the other bars in a list to be processed first
                        GrilleBarsL.Add(Bar)
                    End If
                End If
            Next
            ' A pane containing only Radius bars produces no output at all, because the Radius
            ' pass runs inside this block.
            If GrilleBarsL.Count > 0 Then
                ' z selects the layer: 0 is interior, 1 internal and 2 exterior. The same z is
                ' passed to ReportGrilles to identify the layer.
                For z As Integer = 0 To 2
                    Select Case z
                        Case 0
                            GrilleSettings = UnitsGrilleSettings.InteriorGrilles
                        Case 1
                            GrilleSettings = UnitsGrilleSettings.InternalGrilles
                        Case 2
                            GrilleSettings = UnitsGrilleSettings.ExteriorGrilles
                    End Select
                    ' For dimension drawings, a layer whose drawing-settings collection is empty
                    ' is treated as having no grilles and is skipped. When the collection is
                    ' Nothing, HasGrilles keeps its configured value.
                    If GrilleBOMType = GrilleBOMTypes.RunGrilleDimensionDrawing Then
                        If GrilleSettings.GrilleDrawingSettings IsNot Nothing Then
                            If GrilleSettings.GrilleDrawingSettings.Count = 0 Then GrilleSettings.HasGrilles = False
                        End If
                    End If

                    If GrilleSettings.HasGrilles Then
                        Select Case z
                            Case 0
                                Grille_Name_Str = "Interior"
                            Case 1
                                Grille_Name_Str = "Internal"
                            Case 2
                                Grille_Name_Str = "Exterior"
                        End Select
                        barthickness = GrilleSettings.BarThickness
                        StemThicknessX_Sng = GrilleSettings.Stem_Thickness_X_Intersection
                        RadiusStemThickness_Sng = GrilleSettings.Radius_Stem_Thickness
                        BarWidthAtT_Sng = GrilleSettings.Bar_Width_4_Length_Calc_at_T_Intersection
                        StemThicknessT_Sng = GrilleSettings.Stem_Thickness_T_Intersection
                        BarWidth_Sng = GrilleSettings.Bar_Width_4_Length_Calc
                        ' Thickness falls back in this order while it is still zero or negative:
                        ' the layer setting, then the grille app's BarThickness, then that value
                        ' again after running the app's question change logic on its first
                        ' question, and finally 0.25.
                        If barthickness <= 0 Then barthickness = oW.Grilleapp.BarThickness
                        If barthickness <= 0 And oW.Grilleapp.Questions.Count > 0 Then
                            oW.Grilleapp.QuestionChangeLogic(oW.Grilleapp.Questions(0), oW.Grilleapp.Questions(0))
                            barthickness = oW.Grilleapp.BarThickness
                        End If
                        If barthickness <= 0 Then barthickness = 0.25


                        Dim GGroup As New BOMGroup(Grille_Name_Str & " Grilles")
                        ' A non-zero four-side offset overrides the per-side offsets and gives
                        ' head, both sides and sill the same value; a value of zero means the
                        ' per-side offsets are used.
                        If GrilleSettings.Coping_Offset_4_Sides <> 0 Then                 'New for 3.1
                            Coping_Offset_Struct.Head = GrilleSettings.Coping_Offset_4_Sides
                            Coping_Offset_Struct.LeftSide = GrilleSettings.Coping_Offset_4_Sides
                            Coping_Offset_Struct.RightSide = GrilleSettings.Coping_Offset_4_Sides
                            Coping_Offset_Struct.Sill = GrilleSettings.Coping_Offset_4_Sides
                        Else
                            Coping_Offset_Struct = GrilleSettings.Coping_Offset
                        End If

                        'If grilles are set to glass based, subtract DO end cut setback from coping offsets
                        If GrilleSettings.Glass_Based Then
                            ' Each side's offset is reduced by the gap between the glass edge and
                            ' the DO edge on that side. Example: sill offset 0.5, glass StartY 2.0
                            ' and DO StartY 2.75 give a sill offset of 0.5 - 0.75 = -0.25.
                            Coping_Offset_Struct.Sill = Coping_Offset_Struct.Sill - (Glass.DOStartY - Glass.StartY)
                            Coping_Offset_Struct.LeftSide = Coping_Offset_Struct.LeftSide - (Glass.DOStartX - Glass.StartX)
                            ' The right-side gap is the glass's right edge minus the DO's right
                            ' edge.
                            Coping_Offset_Struct.RightSide = Coping_Offset_Struct.RightSide - (Glass.StartX + Glass.Width - Glass.DOStartX - Glass.DOWidth)
                            ' When the dimension is missing, WindowAngle_Dbl keeps the value from
                            ' an earlier pane or layer, starting at 0. It is passed to Math.Cos
                            ' and Math.Tan, so it is used as radians.
                            If oW.Dimensions("Frame Pitch Angle") IsNot Nothing Then WindowAngle_Dbl = oW.Dimensions("Frame Pitch Angle").Value


                            Select Case oW.WindowType
                                Case WindowTypes.StraightHead,
                                        WindowTypes.ShedHead
                                    ' For straight and shed heads, the vertical gap between the
                                    ' glass top and the DO top is scaled by Cos of the pitch
                                    ' before it is subtracted. At angle 0 the full gap is
                                    ' subtracted.
                                    HeadSetback_Dbl = Glass.StartY + Glass.Height - Glass.DOStartY - Glass.DOHeight
                                    Coping_Offset_Struct.Head = Coping_Offset_Struct.Head - CSng(HeadSetback_Dbl * Cos(WindowAngle_Dbl))
                                Case WindowTypes.D_Head,
                                        WindowTypes.RightTrap,
                                        WindowTypes.LeftTrap
                                    ' For D-heads and trapezoids, the vertical head gap is first
                                    ' reduced by the side setback times Tan of the pitch. The
                                    ' right-side setback is used for Fill_Glass facing and the
                                    ' left-side setback otherwise.
                                    If oW.Facing = FacingTypes.Fill_Glass Then
                                        SideSetback_Dbl = Glass.StartX + Glass.Width - Glass.DOStartX - Glass.DOWidth
                                    Else
                                        SideSetback_Dbl = Glass.DOStartX - Glass.StartX
                                    End If
                                    HeadSetback_Dbl = (Glass.StartY + Glass.Height - (Glass.DOStartY + Glass.DOHeight))
                                    HeadSetback_Dbl = HeadSetback_Dbl - (SideSetback_Dbl * Tan(WindowAngle_Dbl))
                                    Coping_Offset_Struct.Head = Coping_Offset_Struct.Head - CSng(HeadSetback_Dbl * Cos(WindowAngle_Dbl))
                                Case WindowTypes.D_Arch,
                                        WindowTypes.D_Acrh_2,
                                        WindowTypes.StraightHead_Arch,
                                        WindowTypes.Eyebrow_Arch,
                                        WindowTypes.Eyebrow_Arch_2,
                                        WindowTypes.Step_Arch,
                                        WindowTypes.Basket_Arch_2,
                                        WindowTypes.Basket_Arch
                                    ' For arched heads, the head offset is reduced by the first
                                    ' arc radius of the glass outline minus the first arc radius
                                    ' of the DO outline. If either outline has no arc, the head
                                    ' offset is left unchanged.
                                    For Each ISegment In Glass.GlassSegments
                                        If ISegment.SegmentType = SegmentTypes.Arc Then
                                            For Each OSegment In Glass.DOSegments
                                                If OSegment.SegmentType = SegmentTypes.Arc Then
                                                    Coping_Offset_Struct.Head -= CType(ISegment, RadiusSegment).Radius - CType(OSegment, RadiusSegment).Radius
                                                    Exit For
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                Case Else
                                    ' Any other window type subtracts the plain vertical gap
                                    ' between the glass top and the DO top.
                                    Coping_Offset_Struct.Head = Coping_Offset_Struct.Head - (Glass.StartY + Glass.Height - Glass.DOStartY - Glass.DOHeight)
                            End Select
                        End If
                        ' End-work types always come from the layer's per-side settings, even when
                        ' the four-side value was used. The resolved offsets are then stored in
                        ' GrilleSettings, which ReportGrilles and DrawGrilleDimensions receive.
                        Coping_Offset_Struct.HeadEndWorkType = GrilleSettings.Coping_Offset.HeadEndWorkType
                        Coping_Offset_Struct.LeftSideEndWorkType = GrilleSettings.Coping_Offset.LeftSideEndWorkType
                        Coping_Offset_Struct.RightSideEndWorkType = GrilleSettings.Coping_Offset.RightSideEndWorkType
                        Coping_Offset_Struct.SillEndWorkType = GrilleSettings.Coping_Offset.SillEndWorkType
                        GrilleSettings.Coping_Offset = Coping_Offset_Struct


                        ' One entry per straight bar, index-aligned with GrilleBarsL. Each entry
                        ' gets a two-element cut-angle array: element 0 is the start cut and
                        ' element 1 the end cut. The guard above ensures at least one entry.
                        ReDim BarIdxArr(GrilleBarsL.Count - 1)
                        For i = 0 To UBound(BarIdxArr)
                            BarIdxArr(i) = New GrilleBarBOM
                            BarIdxArr(i).BarCutAngle = New Single(1) {}
                        Next
                        For iBar As Integer = 0 To GrilleBarsL.Count - 1
                            BarIdxArr(iBar).Quantity = 1
                            BarIdxArr(iBar).GrilleBar = GrilleBarsL.Item(iBar)
                            If BarIdxArr(iBar).GrilleBar.GrilleBarType <> GrilleBarTypes.RadiusHorizontal Then
                                ' GetParallelLines sets the entry's own BarThickness. A thickness
                                ' that differs from the app's BarThickness by more than 1/32 flags
                                ' the bar as a wide check rail; for example, 1.0 against 0.75
                                ' differs by 0.25. RadiusHorizontal bars skip this step.
                                GetParallelLines(BarIdxArr(iBar).GrilleBar, BarIdxArr(iBar).BarThickness)
                                If Not (Abs(BarIdxArr(iBar).BarThickness - oW.Grilleapp.BarThickness) <= 0.03125) Then
                                    BarIdxArr(iBar).BarIsWideCheckrail = True
                                End If
                            End If

                            BarIdxArr(iBar).BarType = GrilleBarsL.Item(iBar).GrilleBarType
                            BarIdxArr(iBar).BarType_Radius = GetRadiusGrilleBarBOMType(Bar, Glass)
                        Next

                        ' Collects the pieces produced by splitting bars at wide check rails; it
                        ' stays Nothing when splitting is off.
                        Dim SplitGrilleArr() As GrilleBarBOM = Nothing

                        For iBar As Integer = 0 To GrilleBarsL.Count - 1
                            Bar = GrilleBarsL(iBar)

                            ' Radius single-grid and radius horizontal bars keep BarAngle unset;
                            ' every other bar takes its angle from GetAngle.
                            Select Case Bar.GrilleBarType
                                Case GrilleBarTypes.RadiusSingledGridBar, GrilleBarTypes.RadiusHorizontal
                                Case Else
                                    BarIdxArr(iBar).BarAngle = GetAngle(Bar)
                            End Select

                            ' Cut angles use the entry's own thickness from GetParallelLines, not
                            ' the layer thickness.
                            BarIdxArr(iBar).BarCutAngle = GetCutAngle(Bar, BarIdxArr(iBar).BarThickness)
                            BarIdxArr(iBar).BarType = Bar.GrilleBarType
                            BarIdxArr(iBar).BarType_Radius = GetRadiusGrilleBarBOMType(Bar, Glass)
                            If BarIdxArr(iBar).BarType = GrilleBarTypes.Radius Then
                                'get the BOM of the arc
                                LastBarLength_Sng = 0
                                For Each OSegment In Bar.GrilleBarSegments
                                    If OSegment.SegmentType = SegmentTypes.Line Then
                                        BarLine = CType(OSegment, LineSegment)
                                        tmp2 = Math.Sqrt((BarLine.StartX - BarLine.EndX) ^ 2 + (BarLine.StartY - BarLine.EndY) ^ 2)
                                    Else
                                        BarArc = CType(OSegment, RadiusSegment)
                                        tmp2 = Abs(BarArc.EndAngle * BarArc.Radius)
                                    End If
                                    If tmp2 > LastBarLength_Sng Then
                                        LastBarLength_Sng = tmp2
                                        BarIdxArr(iBar).Length = LastBarLength_Sng
                                        If OSegment.SegmentType = SegmentTypes.Line Then
                                            BarIdxArr(iBar).StartX = BarLine.StartX
                                            BarIdxArr(iBar).StartY = BarLine.StartY
                                            BarIdxArr(iBar).EndX = BarLine.EndX
                                            BarIdxArr(iBar).EndY = BarLine.EndY
                                        Else
                                            BarIdxArr(iBar).EndX = Bar.DrawEndX
                                            BarIdxArr(iBar).EndY = Bar.DrawEndY
                                            BarIdxArr(iBar).StartX = Bar.DrawStartX
                                            BarIdxArr(iBar).StartY = Bar.DrawStartY
                                            BarIdxArr(iBar).OSRadius = BarArc.Radius
                                            BarIdxArr(iBar).CenterX = BarArc.CenterX
                                            BarIdxArr(iBar).CenterY = BarArc.CenterY
                                        End If
                                    End If
                                Next
                            Else
                                ' The outer and inner radii are the centre-line radius plus and
                                ' minus half the layer thickness. Example: radius 10 with
                                ' thickness 0.75 gives an outer radius of 10.375 and an inner
                                ' radius of 9.625.
                                If BarIdxArr(iBar).BarType = GrilleBarTypes.RadiusSingledGridBar Then
                                    BarIdxArr(iBar).OSRadius = Bar.Radius + barthickness / 2
                                    BarIdxArr(iBar).ISRadius = Bar.Radius - barthickness / 2

                                    BarIdxArr(iBar).CenterX = Bar.CenterX
                                    BarIdxArr(iBar).CenterY = Bar.CenterY

                                    ' A touching start is matched to the DO edge it lies within
                                    ' half a thickness of, checking the sill first and then the
                                    ' right side. Otherwise the drawn start is projected radially
                                    ' out to the outer radius.
                                    If Bar.StartTouch Then
                                        If Bar.DrawStartY + barthickness / 2 > Glass.DOStartY And Bar.DrawStartY - barthickness / 2 < Glass.DOStartY Then
                                            ' Y moves up by the sill offset, and X is solved on
                                            ' the outer circle as CenterX + sqrt(R² - (Y -
                                            ' CenterY)²). Example: centre (0,0), R 5 and Y 3 give
                                            ' X 4.
                                            BarIdxArr(iBar).StartY = Bar.DrawStartY + Coping_Offset_Struct.Sill
                                            BarIdxArr(iBar).StartX = Bar.CenterX + Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).StartY - Bar.CenterY) ^ 2)
                                        ElseIf Bar.DrawStartX + barthickness / 2 > Glass.DOStartX + Glass.DOWidth And Bar.DrawStartX - barthickness / 2 < Glass.DOStartX + Glass.DOWidth Then
                                            BarIdxArr(iBar).StartX = Bar.DrawStartX - Coping_Offset_Struct.RightSide
                                            BarIdxArr(iBar).StartY = Bar.CenterY + Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).StartX - Bar.CenterX) ^ 2)
                                        Else
                                            ' Scales the drawn start point's distance from the
                                            ' centre by OSRadius / Radius, keeping its direction.
                                            BarIdxArr(iBar).StartX = BarIdxArr(iBar).OSRadius * (Bar.DrawStartX - Bar.CenterX) / Bar.Radius + Bar.CenterX
                                            BarIdxArr(iBar).StartY = BarIdxArr(iBar).OSRadius * (Bar.DrawStartY - Bar.CenterY) / Bar.Radius + Bar.CenterY
                                        End If
                                    Else
                                        ' When the start and end round to the same point, the bar
                                        ' is a full circle, and its start X is shifted by half the
                                        ' T-intersection width minus half the bar thickness.
                                        If Round(Bar.DrawStartX) = Round(Bar.DrawEndX) And Round(Bar.DrawStartY) = Round(Bar.DrawEndY) Then
                                            'this is a circle radius type grille that is breaking the limit line.
                                            BarIdxArr(iBar).StartX = Bar.DrawStartX - barthickness / 2 + BarWidthAtT_Sng / 2
                                            BarIdxArr(iBar).StartY = Bar.DrawStartY
                                        Else
                                            ' A free start is shifted in Y by the same amount and
                                            ' placed on the outer circle using the positive root,
                                            ' so it lies to the right of the centre.
                                            BarIdxArr(iBar).StartY = Bar.DrawStartY - barthickness / 2 + BarWidthAtT_Sng / 2
                                            BarIdxArr(iBar).StartX = Bar.CenterX + Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).StartY - Bar.CenterY) ^ 2)
                                        End If
                                    End If
                                    ' End handling mirrors the start, but it checks the sill and
                                    ' then the left side. A sill or free end takes the negative
                                    ' root in X, which places it to the left of the centre.
                                    If Bar.EndTouch Then
                                        If Bar.DrawEndY + barthickness / 2 > Glass.DOStartY And Bar.DrawEndY - barthickness / 2 < Glass.DOStartY Then
                                            BarIdxArr(iBar).EndY = Bar.DrawEndY + Coping_Offset_Struct.Sill
                                            BarIdxArr(iBar).EndX = Bar.CenterX - Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).EndY - Bar.CenterY) ^ 2)
                                        ElseIf Bar.DrawEndX + barthickness / 2 > Glass.DOStartX And Bar.DrawEndX - barthickness / 2 < Glass.DOStartX Then
                                            BarIdxArr(iBar).EndX = Bar.DrawEndX + Coping_Offset_Struct.LeftSide
                                            BarIdxArr(iBar).EndY = Bar.CenterY + Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).EndX - Bar.CenterX) ^ 2)
                                        Else
                                            BarIdxArr(iBar).EndX = BarIdxArr(iBar).OSRadius * (Bar.DrawEndX - Bar.CenterX) / Bar.Radius + Bar.CenterX
                                            BarIdxArr(iBar).EndY = BarIdxArr(iBar).OSRadius * (Bar.DrawEndY - Bar.CenterY) / Bar.Radius + Bar.CenterY
                                        End If
                                    Else
                                        If Round(Bar.DrawStartX) = Round(Bar.DrawEndX) And Round(Bar.DrawStartY) = Round(Bar.DrawEndY) Then
                                            'this is a circle radius type grille that is breaking the limit line.
                                            BarIdxArr(iBar).EndX = Bar.DrawStartX - barthickness / 2 + BarWidthAtT_Sng / 2
                                            BarIdxArr(iBar).EndY = Bar.DrawStartY
                                        Else
                                            BarIdxArr(iBar).EndY = Bar.DrawEndY - barthickness / 2 + BarWidthAtT_Sng / 2
                                            BarIdxArr(iBar).EndX = Bar.CenterX - Math.Sqrt(BarIdxArr(iBar).OSRadius ^ 2 - (BarIdxArr(iBar).EndY - Bar.CenterY) ^ 2)
                                        End If
                                    End If
                                    ' The length is the outer-radius arc over the chord between
                                    ' the ends, 2R·asin(c/2R); for example, R 5 and chord 5 give
                                    ' about 5.236. A full circle has coinciding ends and so a zero
                                    ' length, which falls below the thickness and is replaced with
                                    ' 2πR.
                                    BarLength_Dbl = Math.Sqrt((BarIdxArr(iBar).StartX - BarIdxArr(iBar).EndX) ^ 2 + (BarIdxArr(iBar).StartY - BarIdxArr(iBar).EndY) ^ 2)
                                    BarIdxArr(iBar).Length = CSng(2 * BarIdxArr(iBar).OSRadius * Math.Asin(BarLength_Dbl / 2 / BarIdxArr(iBar).OSRadius))
                                    If BarIdxArr(iBar).Length < barthickness Then
                                        BarIdxArr(iBar).Length = CSng(PI * BarIdxArr(iBar).OSRadius * 2)
                                    End If

                                Else
                                    ' Each straight-bar end moves along the bar's angle. A
                                    ' touching start is matched to the DO edge within 0.0625,
                                    ' checking left, sill, right and then head. The edge's offset
                                    ' is divided by Cos of the cut angle, and half the bar width
                                    ' times Tan of the cut angle shifts the point onto the centre
                                    ' stem.
                                    BarAngle_Dbl = GetAngle(Bar)
                                    If Bar.StartTouch Then
                                        If Abs(Bar.DrawStartX - Glass.DOStartX) <= 0.0625 Then
                                            ' The offset is negated because the start point
                                            ' subtracts this distance along the bar. Example: a
                                            ' horizontal bar with left offset 0.25 and a square
                                            ' cut gets a distance of -0.25, so its start moves
                                            ' 0.25 into the opening.
                                            BarLength_Dbl = -Coping_Offset_Struct.LeftSide / Cos(BarIdxArr(iBar).BarCutAngle(0))
                                        ElseIf Abs(Bar.DrawStartY - Glass.DOStartY) <= 0.0625 Then
                                            BarLength_Dbl = -Coping_Offset_Struct.Sill / Cos(BarIdxArr(iBar).BarCutAngle(0))
                                        ElseIf Abs(Bar.DrawStartX - (Glass.DOStartX + Glass.DOWidth)) <= 0.0625 Then
                                            BarLength_Dbl = -Coping_Offset_Struct.RightSide / Cos(BarIdxArr(iBar).BarCutAngle(0))
                                        Else
                                            BarLength_Dbl = -Coping_Offset_Struct.Head / Cos(BarIdxArr(iBar).BarCutAngle(0))
                                        End If
                                        'Changing all bars to be at center stem thickness
                                        BarLength_Dbl += ((BarWidth_Sng / 2) * Tan(BarIdxArr(iBar).BarCutAngle(0)))
                                    Else
                                        ' A start that meets another bar is extended by half its
                                        ' own thickness less half the T-intersection width,
                                        ' divided by Cos of the cut. Example: thickness 0.75, T
                                        ' width 0.25 and a square cut extend the start back by
                                        ' 0.25.
                                        BarLength_Dbl = (BarIdxArr(iBar).BarThickness / 2 - BarWidthAtT_Sng / 2) / Cos(BarIdxArr(iBar).BarCutAngle(0))
                                        BarLength_Dbl += ((BarWidth_Sng / 2) * Tan(BarIdxArr(iBar).BarCutAngle(0)))
                                    End If
                                    BarIdxArr(iBar).StartX = Bar.DrawStartX - BarLength_Dbl * Cos(BarAngle_Dbl)
                                    BarIdxArr(iBar).StartY = Bar.DrawStartY - BarLength_Dbl * Sin(BarAngle_Dbl)
                                    ' The end mirrors the start. Because the end point adds the
                                    ' distance, the offset part is negated after the stem
                                    ' correction, and a free end uses the same half-thickness
                                    ' extension.
                                    If Bar.EndTouch Then
                                        If Abs(Bar.DrawEndX - Glass.DOStartX) <= 0.0625 Then
                                            BarLength_Dbl = Coping_Offset_Struct.LeftSide / Cos(BarIdxArr(iBar).BarCutAngle(1))
                                        ElseIf Abs(Bar.DrawEndY - Glass.DOStartY) <= 0.0625 Then
                                            BarLength_Dbl = Coping_Offset_Struct.Sill / Cos(BarIdxArr(iBar).BarCutAngle(1))
                                        ElseIf Abs(Bar.DrawEndX - (Glass.DOStartX + Glass.DOWidth)) <= 0.0625 Then
                                            BarLength_Dbl = Coping_Offset_Struct.RightSide / Cos(BarIdxArr(iBar).BarCutAngle(1))
                                        Else
                                            BarLength_Dbl = Coping_Offset_Struct.Head / Cos(BarIdxArr(iBar).BarCutAngle(1))
                                        End If
                                        'Changing all bars to be at center stem thickness
                                        BarLength_Dbl = -(BarLength_Dbl - ((BarWidth_Sng / 2) * Tan(BarIdxArr(iBar).BarCutAngle(1))))
                                    Else
                                        BarLength_Dbl = (BarIdxArr(iBar).BarThickness / 2 - BarWidthAtT_Sng / 2) / Cos(BarIdxArr(iBar).BarCutAngle(1))
                                        BarLength_Dbl += ((BarWidth_Sng / 2) * Tan(BarIdxArr(iBar).BarCutAngle(1)))
                                    End If
                                    BarIdxArr(iBar).EndX = Bar.DrawEndX + BarLength_Dbl * Cos(BarAngle_Dbl)
                                    BarIdxArr(iBar).EndY = Bar.DrawEndY + BarLength_Dbl * Sin(BarAngle_Dbl)
                                    ' The straight length is the distance between the adjusted
                                    ' ends, so both coping offsets and T-intersection extensions
                                    ' are included in it.
                                    BarIdxArr(iBar).Length = CSng(Math.Sqrt((BarIdxArr(iBar).EndX - BarIdxArr(iBar).StartX) ^ 2 + (BarIdxArr(iBar).EndY - BarIdxArr(iBar).StartY) ^ 2))
                                End If
                            End If
                            ' Notches are found against the whole entry array, using the bar's own
                            ' thickness plus the layer's X, radius, T and wide-check-rail X stem
                            ' thicknesses.
                            GetNotchLocations(BarIdxArr(iBar), _
                                              BarIdxArr, _
                                              BarIdxArr(iBar).BarThickness, _
                                              StemThicknessX_Sng, _
                                              RadiusStemThickness_Sng, _
                                              StemThicknessT_Sng, _
                                              GrilleSettings.Stem_Thickness_X_Intersection_WideCR)
                            ' SplitGrilleArr is passed on every bar, so pieces accumulate across
                            ' the loop and are merged in after it.
                            If GrilleSettings.SplitBarAtWideCheckRail Then
                                NeedToSplitGlassBars = SplitGrilleBarBOMAtWideCR(BarIdxArr(iBar), SplitGrilleArr)
                            End If
                        Next

                        ' Split pieces that have a GrilleBar are appended one at a time, and
                        ' pieces without a bar are dropped. From here on, only the first
                        ' GrilleBarsL.Count entries stay index-aligned with GrilleBarsL.
                        If SplitGrilleArr IsNot Nothing Then
                            For j As Integer = 0 To UBound(SplitGrilleArr)
                                If SplitGrilleArr(j).GrilleBar IsNot Nothing Then
                                    ReDim Preserve BarIdxArr(UBound(BarIdxArr) + 1)
                                    BarIdxArr(UBound(BarIdxArr)) = SplitGrilleArr(j)
                                End If
                            Next
                        End If

                        ' The flag ends up True only when the pane has no StraightVertical bar and
                        ' at least one StraightHorizontal bar; bars of other types do not affect
                        ' the result.
                        NeedToSplitBars = True  ' Test for all horizontal glass bars
                        For BarNum2 As Integer = 0 To GrilleBarsL.Count - 1
                            If GrilleBarsL(BarNum2).GrilleBarType = GrilleBarTypes.StraightVertical Then
                                NeedToSplitBars = False
                            End If
                        Next BarNum2

                        If NeedToSplitBars Then ' Test for horizontal bars
                            NeedToSplitBars = False
                            For BarNum2 As Integer = 0 To GrilleBarsL.Count - 1
                                If GrilleBarsL(BarNum2).GrilleBarType = GrilleBarTypes.StraightHorizontal Then
                                    NeedToSplitBars = True
                                End If
                            Next BarNum2
                        End If

                        ' The synthetic entry has no GrilleBar and zero length, and runs along the
                        ' DO's left edge from sill to head. It carries one notch for each
                        ' horizontal bar.
                        If NeedToSplitBars Then
                            ReDim Preserve BarIdxArr(UBound(BarIdxArr) + 1)
                            BarIdxArr(UBound(BarIdxArr)) = New GrilleBarBOM
                            ReDim BarIdxArr(UBound(BarIdxArr)).BarCutAngle(1)
                            BarIdxArr(UBound(BarIdxArr)).BarType = GrilleBarTypes.StraightVertical
                            BarIdxArr(UBound(BarIdxArr)).StartX = Glass.DOStartX
                            BarIdxArr(UBound(BarIdxArr)).StartY = Glass.DOStartY
                            BarIdxArr(UBound(BarIdxArr)).EndX = Glass.DOStartX
                            BarIdxArr(UBound(BarIdxArr)).EndY = Glass.DOStartY + Glass.DOHeight
                            CutDOStartX_Sng = Glass.DOStartX + Coping_Offset_Struct.LeftSide
                            CutDOStartY_Sng = Glass.DOStartY + Coping_Offset_Struct.Sill
                            BarIdxArr(UBound(BarIdxArr)).Quantity = 1
                            BarIdxArr(UBound(BarIdxArr)).Length = 0

                            For iBar As Integer = 0 To GrilleBarsL.Count - 1
                                If GrilleBarsL(iBar).GrilleBarType = GrilleBarTypes.StraightHorizontal Then
                                    EmptyTopNotch = New NotchLocation
                                    With EmptyTopNotch
                                        ' The notch centre is the bar's height above the sill
                                        ' coping line, at X 0, and the length is that height minus
                                        ' half the T stem. Example: bar Y 20, DO StartY 2, sill
                                        ' offset 0.25, T stem 0.5 give centre 17.75, length 17.5
                                        ' and width 2·|17.75 - 17.5| = 0.5.
                                        .Length = CSng(GrilleBarsL(iBar).DrawStartY - CutDOStartY_Sng - StemThicknessT_Sng / 2)
                                        .NotchCenterP = New Point(0, CSng(GrilleBarsL(iBar).DrawStartY - CutDOStartY_Sng))
                                        .NotchWidth = CSng(2 * Abs(Math.Sqrt(.NotchCenterP.X ^ 2 + .NotchCenterP.Y ^ 2) - .Length))
                                    End With
                                    BarIdxArr(UBound(BarIdxArr)).Notches.Add(EmptyTopNotch)
                                End If
                            Next iBar
                        End If

                        ' This is the mirror test: it adds a synthetic horizontal entry along the
                        ' DO sill when the pane has vertical bars but no horizontal ones.
                        NeedToSplitBars = True  ' Test for all vertical glass bars
                        For BarNum2 As Integer = 0 To GrilleBarsL.Count - 1
                            If GrilleBarsL(BarNum2).GrilleBarType = GrilleBarTypes.StraightHorizontal Then
                                NeedToSplitBars = False
                            End If
                        Next BarNum2

                        If NeedToSplitBars Then ' Test for vertical bars
                            NeedToSplitBars = False
                            For BarNum2 As Integer = 0 To GrilleBarsL.Count - 1
                                If GrilleBarsL(BarNum2).GrilleBarType = GrilleBarTypes.StraightVertical Then
                                    NeedToSplitBars = True
                                End If
                            Next BarNum2
                        End If


                        ' Unlike the vertical case, this entry starts with one default notch
                        ' before the per-bar notches. Each per-bar notch sets only Length,
                        ' measured from the left coping line less half the T stem.
                        If NeedToSplitBars Then
                            ReDim Preserve BarIdxArr(UBound(BarIdxArr) + 1)
                            BarIdxArr(UBound(BarIdxArr)) = New GrilleBarBOM
                            ReDim BarIdxArr(UBound(BarIdxArr)).BarCutAngle(1)
                            BarIdxArr(UBound(BarIdxArr)).Notches.Add(New NotchLocation)
                            BarIdxArr(UBound(BarIdxArr)).BarType = GrilleBarTypes.StraightHorizontal
                            BarIdxArr(UBound(BarIdxArr)).StartX = Glass.DOStartX
                            BarIdxArr(UBound(BarIdxArr)).StartY = Glass.DOStartY
                            BarIdxArr(UBound(BarIdxArr)).EndX = Glass.DOStartX + Glass.DOWidth
                            BarIdxArr(UBound(BarIdxArr)).EndY = Glass.DOStartY
                            CutDOStartX_Sng = Glass.DOStartX + Coping_Offset_Struct.LeftSide
                            CutDOStartY_Sng = Glass.DOStartY + Coping_Offset_Struct.Sill
                            BarIdxArr(UBound(BarIdxArr)).Quantity = 1
                            BarIdxArr(UBound(BarIdxArr)).Length = 0

                            For iBar As Integer = 0 To GrilleBarsL.Count - 1
                                If GrilleBarsL(iBar).GrilleBarType = GrilleBarTypes.StraightVertical Then
                                    EmptyTopNotch = New NotchLocation
                                    EmptyTopNotch.Length = CSng(GrilleBarsL(iBar).DrawStartX - CutDOStartX_Sng - StemThicknessT_Sng / 2)
                                    BarIdxArr(UBound(BarIdxArr)).Notches.Add(EmptyTopNotch)
                                End If
                            Next iBar
                        End If

                        'get the thickness of the grillebar
                        For i = 0 To UBound(BarIdxArr)
                            ' Thickness is recomputed for every entry that has a bar, including
                            ' split pieces and the RadiusHorizontal bars skipped earlier.
                            ' Synthetic entries have no bar and stay as created.
                            If BarIdxArr(i).GrilleBar IsNot Nothing Then
                                GetParallelLines(BarIdxArr(i).GrilleBar, BarIdxArr(i).BarThickness)
                            End If
                        Next
                        EmptyBarBOM = New GrilleBarBOM
                        ' CombineLikeBars runs after all straight-bar ends, notches and
                        ' thicknesses are set. The Radius bars below are notched against BarIdxArr
                        ' as it stands after this call.
                        CombineLikeBars(oW, BarIdxArr)

                        'H Offsets for vertical bars
                        ReDim GrilleBarBOMArr(GrilleBarsVList.Count - 1)
                        ' With no Radius bars, the ReDim gives an empty array with upper bound -1,
                        ' both loops are skipped, and reporting receives an empty radius array.
                        For i = 0 To UBound(GrilleBarBOMArr)
                            GrilleBarBOMArr(i) = New GrilleBarBOM
                            ReDim GrilleBarBOMArr(i).BarCutAngle(1)
                        Next
                        For i = 0 To GrilleBarsVList.Count - 1
                            ' Each Radius bar gets a quantity of 1, and its cut angles come from
                            ' GetCutAngle with the layer thickness rather than a per-bar
                            ' thickness.
                            Bar = GrilleBarsVList.Item(i)
                            GrilleBarBOMArr(i).GrilleBar = Bar
                            GrilleBarBOMArr(i).Quantity = 1
                            'NOTCH BOM VERTICAL BARS
                            GrilleBarBOMArr(i).BarCutAngle = GetCutAngle(Bar, barthickness)
                            GrilleBarBOMArr(i).BarType = Bar.GrilleBarType
                            ' The longest segment sets the length: a line by the distance between
                            ' its ends, an arc by |EndAngle × Radius|. Example: an arc with radius
                            ' 12 and EndAngle 0.5 measures 6.
                            LastBarLength_Sng = 0

                            For Each OSegment In Bar.GrilleBarSegments
                                If OSegment.SegmentType = SegmentTypes.Line Then
                                    ParallelBarLine = CType(OSegment, LineSegment)
                                    tmp2 = Math.Sqrt((ParallelBarLine.StartX - ParallelBarLine.EndX) ^ 2 + (ParallelBarLine.StartY - ParallelBarLine.EndY) ^ 2)
                                Else
                                    ParallelBarArc = CType(OSegment, RadiusSegment)
                                    tmp2 = Abs(ParallelBarArc.EndAngle * ParallelBarArc.Radius)
                                End If
                                If tmp2 > LastBarLength_Sng Then
                                    LastBarLength_Sng = tmp2
                                    GrilleBarBOMArr(i).Length = LastBarLength_Sng
                                    ' A line segment keeps its own ends. An arc takes the bar's
                                    ' drawn ends, uses its radius as the outer radius, and sets
                                    ' the inner radius to that minus the thickness reported into
                                    ' Head.
                                    If OSegment.SegmentType = SegmentTypes.Line Then
                                        GrilleBarBOMArr(i).StartX = ParallelBarLine.StartX
                                        GrilleBarBOMArr(i).StartY = ParallelBarLine.StartY
                                        GrilleBarBOMArr(i).EndX = ParallelBarLine.EndX
                                        GrilleBarBOMArr(i).EndY = ParallelBarLine.EndY
                                    Else
                                        GrilleBarBOMArr(i).EndX = Bar.DrawEndX
                                        GrilleBarBOMArr(i).EndY = Bar.DrawEndY
                                        GrilleBarBOMArr(i).StartX = Bar.DrawStartX
                                        GrilleBarBOMArr(i).StartY = Bar.DrawStartY
                                        GrilleBarBOMArr(i).OSRadius = ParallelBarArc.Radius
                                        GetParallelLines(Bar, Head)
                                        GrilleBarBOMArr(i).ISRadius = GrilleBarBOMArr(i).OSRadius - Head
                                    End If
                                End If
                            Next
                            ' Radius bars are notched against the straight-bar array, with the
                            ' layer thickness passed as the bar thickness and as all three stem
                            ' thicknesses.
                            GetNotchLocations(GrilleBarBOMArr(i), BarIdxArr, barthickness, barthickness, barthickness, barthickness, GrilleSettings.Stem_Thickness_X_Intersection_WideCR)
                        Next

                        ' Limitation runs stop after the computation. BOM runs report both arrays
                        ' with the pane number and layer index. Drawing runs call
                        ' DrawGrilleDimensions once per drawing setting, passing only the
                        ' straight-bar array.
                        Select Case GrilleBOMType
                            Case GrilleBOMTypes.RunGrilleLimitations
                            Case GrilleBOMTypes.RunGrilleBOMs
                                ReportGrilles(oW, Glass, BarNum, BarIdxArr, GrilleBarBOMArr, z, GrilleSettings)
                            Case GrilleBOMTypes.RunGrilleDimensionDrawing
                                If GrilleSettings.GrilleDrawingSettings IsNot Nothing Then
                                    For Each DrawingDimensionProperty In GrilleSettings.GrilleDrawingSettings
                                        DrawGrilleDimensions(oW, Glass, BarIdxArr, DrawingDimensionProperty, GrilleSettings)
                                    Next
                                End If
                        End Select  ' of Select statement for GrilleBOMType result of what type of BOM output to do
                    End If
                Next
            End If
        Next

    End Sub
#End Region

End Class
