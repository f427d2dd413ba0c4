' Draws tempered and egress marker badges on a window's glass panes, and drives alternate
' dimension-line drawing for a wrapping. AddGlassLabels walks each glass, picks an anchor point
' from the pane's offset outline, and sizes a badge to fit the pane. Each badge is a filled circle
' with a glyph outline, and all badges go into one layer that is attached to the window only when
' something was drawn. DrawWindowDimensionLines draws once for the whole wrapping. When the
' settings ask for it, it draws again for each window through a cloned wrapping holding just that
' window and its parent window set.
Imports System.Math
Imports System
Imports WeltaRia
Imports DorroTo
Imports ZALDETIA.Test.Logging
Imports WeltaRia.PKLibrary.ssPKSharedCode
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKLibrary.Curtainwall
'VSA Logic class
Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary
    ''' <summary>
    ''' For each tempered or egress glass, draws a circle badge with a T-shaped glyph for tempered
    ''' and an E-shaped glyph for egress. When a pane is both, the egress badge is placed to the
    ''' right of the tempered one.
    ''' </summary>
    Public Overridable Sub AddGlassLabels(ByVal SourceWindow As AWindow)
        StatusLogging.WriteSimpleLogMessage("<WindowDrawMe -> AddGlassLabels>  Drawing Glass Labels")
        Dim Egress As Boolean
        Dim Tempered As Boolean = False
        Egress = False
        ' XPos and YPos live outside the glass loop, so a pane whose offset outline is empty
        ' reuses the previous pane's anchor, or (4, 4) for the first pane.
        Dim XPos As Single = 4.0!
        Dim YPos As Single = 4.0!
        ' Core is the unscaled badge diameter; Core times LetterSize gives the drawn circle
        ' diameter and also sets the glyph proportions below.
        Dim Core As Single = 2.0!
        Dim LetterSize As Single = 1.0#
        Dim Shape As Single
        Dim GlassLabelContainer As New RenderControl.Primes.LayerContainer("Glass Labels")
        GlassLabelContainer.DrawOrder = 999
        For Each glass_loop As Glass In SourceWindow.glass
            Tempered = False
            If Me.IsGlassTempered(SourceWindow, glass_loop) Then
                Tempered = True
            End If

            Egress = False
            If Me.IsEgress(SourceWindow, glass_loop) Then
                Egress = True
            End If

            If Tempered OrElse Egress Then

                ' The glass outline offset by 1.0 supplies the segments whose end point or arc
                ' centre anchors the badge.
                Dim SegList As SegmentList = SharedLibrary.CalcComLengthHelpers.OffsetSegments(glass_loop.DOSegments, 1.0F)
                LetterSize = GetTemperedScalingCoefficient(SourceWindow)
                ' Shape is a divisor that shrinks the width allowance: 2 for radius-corner and
                ' trapezoid, 1.5 for parallelogram, 1.2 for pentangle, 1 for anything else.
                Shape = 1.0!
                If SourceWindow.Shape = WindowTypes.RadiusCorner OrElse SourceWindow.Shape = WindowTypes.Trapezoid Then
                    Shape = 2.0!
                ElseIf SourceWindow.Shape = WindowTypes.Parallelogram Then
                    Shape = 1.5!
                ElseIf SourceWindow.Shape = WindowTypes.Pentangle Then
                    Shape = 1.2!
                End If

                ' Caps the badge diameter at 40% of the pane width divided by Shape. For example,
                ' width 10, trapezoid (Shape 2) and coefficient 3 give 3 * 2 = 6 > 10 * 0.4 / 2 =
                ' 2, so LetterSize becomes 10 * 0.2 / 2 = 1 and the diameter is 2.
                If LetterSize * Core > (glass_loop.Width * 0.4) / Shape Then
                    LetterSize = glass_loop.Width * (0.4 / Core) / Shape
                ElseIf LetterSize * Core > glass_loop.Height / 2.0! Then
                    LetterSize = glass_loop.Height / (Core * 2.0!)

                End If


                If SegList.Count > 0 Then
                    ' When the outline ends in a straight line, the badge anchors at that line's
                    ' end point.
                    If SegList(SegList.Count - 1).SegmentType = SegmentTypes.Line Then
                        Dim SegList_tmp As LineSegment = SegList(SegList.Count - 1)
                        XPos = SegList_tmp.EndX
                        YPos = SegList_tmp.EndY
                    Else
                        Dim StartAngle As Double
                        Dim EndAngle As Double
                        Dim DeltaAngle As Double = -PI
                        Dim SegList_Arc As RadiusSegment
                        ' Otherwise every radius segment overwrites the anchor, so the last arc
                        ' wins. Angle -PI puts it at (CenterX - Radius, CenterY), because Sin(-PI)
                        ' is effectively zero.
                        For Each seg_loop As ISegment In SegList
                            If seg_loop.SegmentType = SegmentTypes.Radius Then
                                SegList_Arc = seg_loop
                                StartAngle = SegList_Arc.StartAngle
                                If StartAngle < 0.0 Then
                                    StartAngle = PI * 2 + StartAngle
                                End If
                                EndAngle = StartAngle + SegList_Arc.EndAngle

                                XPos = SegList_Arc.CenterX + (SegList_Arc.Radius * Cos(DeltaAngle))
                                YPos = SegList_Arc.CenterY + (SegList_Arc.Radius * Sin(DeltaAngle))
                            End If
                        Next
                    End If
                End If
            End If
            If Tempered Then


                ' With LetterSize 1, the side is 1.25, the K height is about 0.833 and the J
                ' height is about 0.234, so the glyph fits inside the circle of diameter 2.
                Dim TriangleSide As Single = (Core * 5.0! / 8.0!)
                Dim TriangleKHeight As Single = (TriangleSide * 2.0! / 3.0!)
                Dim TriangleJHeight As Single = (TriangleSide * 3.0! / 16.0!)

                Dim PosX = XPos
                Dim PosY = YPos
                Dim DrawRegion As New RenderControl.Primes.DrawRegion
                DrawRegion.Fill = GetGlassLabelColor("TemperedGlassLabelColor")
                ' The circle centre is moved by radius minus 1 on both axes, so the anchor is
                ' offset from the circle's lower-left extent rather than being its centre.
                Dim CircleRadius As Single = Core * LetterSize / 2.0!
                PosX = PosX + CircleRadius - 1.0!
                PosY = PosY + CircleRadius - 1.0!
                ' A sweep of 6.283011 radians is just under 2π, giving a closed, filled disc.
                DrawRegion.AddArc(PosX, PosY, CircleRadius, 0.0!, 6.283011!)
                GlassLabelContainer.AddPrime(DrawRegion)

                DrawRegion = New RenderControl.Primes.DrawRegion

                DrawRegion.Fill = GetGlassLabelColor("TemperedGlassLabelTextColor")
                ' The glyph dimensions are scaled only after the circle is added, so the glyph and
                ' the circle share the same LetterSize.
                TriangleSide *= LetterSize
                TriangleKHeight *= LetterSize
                TriangleJHeight *= LetterSize

                ' These eight lines trace a closed T outline around the circle centre: a bar K
                ' wide and J thick at +Side/2, and a stem J wide down to -Side/2.
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2), PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2))
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2), PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight, PosX + (TriangleJHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX + (TriangleJHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight, PosX + (TriangleJHeight / 2), PosY - (TriangleSide / 2))
                DrawRegion.AddLine(PosX + (TriangleJHeight / 2), PosY - (TriangleSide / 2), PosX - (TriangleJHeight / 2), PosY - (TriangleSide / 2))
                DrawRegion.AddLine(PosX - (TriangleJHeight / 2), PosY - (TriangleSide / 2), PosX - (TriangleJHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX - (TriangleJHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight, PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight, PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2))

                GlassLabelContainer.AddPrime(DrawRegion)
                Tempered = True
                ' Shifts the anchor right by 2.25 letter units so an egress badge on the same pane
                ' does not overlap this one. A following pane with an empty outline also inherits
                ' this shift.
                XPos = XPos + 2.25F * LetterSize

            Else
                StatusLogging.WriteSimpleLogMessage("<WindowDrawMe -> AddGlassLabels>  Glass is not tempred, bypassing tempered drawing.")
            End If
            If Egress Then
                Dim DrawRegion As New RenderControl.Primes.DrawRegion
                Dim PosX As Single = XPos
                Dim PosY As Single = YPos
                Dim TriangleSide As Single = (Core * 5.0! / 8.0!)
                Dim TriangleKHeight As Single = (TriangleSide * 2.0! / 3.0!)
                Dim TriangleJHeight As Single = (TriangleSide * 3.0! / 16.0!)
                DrawRegion.Fill = GetGlassLabelColor("EgressGlassLabelColor")
                Dim CircleRadius As Single = Core * LetterSize / 2.0!
                PosX = PosX + CircleRadius - 1.0!
                PosY = PosY + CircleRadius - 1.0!
                DrawRegion.AddArc(PosX, PosY, CircleRadius, 0.0!, 6.283011!)
                GlassLabelContainer.AddPrime(DrawRegion)

                ' Unlike the tempered glyph region, this one is built with the VBPTransp fill mode
                ' and LineStyle 0 before its colour is set.
                DrawRegion = New RenderControl.Primes.DrawRegion(RenderControl.Primes.PrimeFill.VBPTransp)
                TriangleJHeight *= LetterSize
                TriangleKHeight *= LetterSize
                TriangleSide *= LetterSize
                DrawRegion.Fill = GetGlassLabelColor("EgressGlassLabelTextColor")
                DrawRegion.LineStyle = 0
                ' These twelve lines trace a closed E outline: a spine at -K/2, top and bottom
                ' arms J thick reaching +K/2, and a shorter middle arm J thick ending at +J.
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2), PosY - (TriangleSide / 2), PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2))
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2), PosY + (TriangleSide / 2), PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2))
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2), PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY + (TriangleSide / 2) - TriangleJHeight, PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY + (TriangleSide / 2) - TriangleJHeight)
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY + (TriangleSide / 2) - TriangleJHeight, PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY + (TriangleJHeight / 2))
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY + (TriangleJHeight / 2), PosX + (TriangleJHeight), PosY + (TriangleJHeight / 2))
                DrawRegion.AddLine(PosX + (TriangleJHeight), PosY + (TriangleJHeight / 2), PosX + (TriangleJHeight), PosY - (TriangleJHeight / 2))
                DrawRegion.AddLine(PosX + (TriangleJHeight), PosY - (TriangleJHeight / 2), PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY - (TriangleJHeight / 2))
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY - (TriangleJHeight / 2), PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY - (TriangleSide / 2) + TriangleJHeight)
                DrawRegion.AddLine(PosX - (TriangleKHeight / 2) + TriangleJHeight, PosY - (TriangleSide / 2) + TriangleJHeight, PosX + (TriangleKHeight / 2), PosY - (TriangleSide / 2) + TriangleJHeight)
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY - (TriangleSide / 2) + TriangleJHeight, PosX + (TriangleKHeight / 2), PosY - (TriangleSide / 2))
                DrawRegion.AddLine(PosX + (TriangleKHeight / 2), PosY - (TriangleSide / 2), PosX - (TriangleKHeight / 2), PosY - (TriangleSide / 2))
                GlassLabelContainer.AddPrime(DrawRegion)

            End If
        Next
        ' The layer is attached only when at least one badge was drawn, so windows without
        ' tempered or egress glass get no empty layer.
        If GlassLabelContainer.oPrimes.Count > 0 Then
            SourceWindow.oPC.AddLayer(GlassLabelContainer)
        End If

    End Sub 'AddGlassLabels

    ''' <summary>
    ''' Overridable entry point that currently draws both kinds of label through AddGlassLabels.
    ''' </summary>
    Public Overridable Sub AddTemperedLabels(ByVal SourceWindow As AWindow)
        AddGlassLabels(SourceWindow)
    End Sub
    ''' <summary>
    ''' Default answer for bay and bow windows; subclasses can override it to hide the overall
    ''' width.
    ''' </summary>
    Public Overridable Function IsShowOverAllWidthForBayBow() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Draws alternate dimension lines as defined by the settings.
    ''' </summary>
    ''' <param name="SourceWrap"></param>
    ''' <param name="SectionToDraw"></param>
    ''' <param name="ClearPrimes"></param>
    ''' <remarks></remarks>
    Protected Sub DrawWindowDimensionLines(ByVal SourceWrap As MIREVELWrapping, ByVal SectionToDraw As DrawingSection, _
      ByVal ClearPrimes As Boolean)
        ' Settings are read before the guard, so GetDimensionDrawingSettings runs even when
        ' nothing will be drawn.
        Dim Settings As DimensionDrawingSettings = GetDimensionDrawingSettings(SourceWrap, SectionToDraw)
        ' Stops when the wrapping has no windows or its first window reports that it cannot be
        ' drawn. The other windows are not checked here.
        If SourceWrap.Windows.Count = 0 OrElse SourceWrap.Windows(0).UnableToDrawMe() Then
            Return
        End If

        ' The first pass covers the whole wrapping with the per-window flag False.
        DrawWindowDimensionLinesMain(SourceWrap, SectionToDraw, ClearPrimes, False)

        If Settings.AddToWindowPrimes AndAlso SourceWrap.Windows.Count > 0 Then
            For Each sourceWindow As AWindow In SourceWrap.Windows
                ' For each window, a cloned wrapping gets that window and, if it has one, its
                ' parent window set. DrawWindowDimensionLinesMain then runs with the flag True to
                ' add the dimensions to that window's own primes.
                Dim tmpWrap As MIREVELWrapping = SourceWrap.Clone()
                If sourceWindow.ParentWindowset IsNot Nothing Then
                    tmpWrap.WindowSets.Add(sourceWindow.ParentWindowset)
                End If
                tmpWrap.Windows.Add(sourceWindow)
                DrawWindowDimensionLinesMain(tmpWrap, SectionToDraw, ClearPrimes, True)
            Next
        End If
    End Sub

End Class
