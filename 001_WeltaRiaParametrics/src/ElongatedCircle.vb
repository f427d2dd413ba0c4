' Builds the drawing layers for a frame shaped as a rectangle with semicircular ends along its
' longer side. It also records the glass and daylight-opening outlines on a Glass object.
' DrawMeLayers reads the frame size, origin and offsets from m_AL, then emits nested outlines from
' the outer frame inward, each inset by a larger offset and appended to the caller's layer list.
' If the glass list already holds a glass, that glass is reused; otherwise a new one is built and
' added once the last layer is done. GetDecimal snaps the fractional part of a number to a
' tolerance step.
Imports System.Math
Imports DorroTo.RenderControl

''' <summary>
''' An elongated Circle
''' </summary>
Public Class ElongatedCircle
    Inherits Parametric


#Region "DrawMe Methods"

    ''' <summary>
    ''' Adds one LayerContainer per outline to oALLayers, which is where the drawing goes; the
    ''' returned ArrayList gets no items here.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim DrawMeObjects As New ArrayList
        Dim NewGlass As Boolean = False
        Dim DrawDO, DrawGlass As Boolean
        Dim FrameHt, FrameWd, FrameX, FrameY, BorderWidth As Double
        Dim SetBackOffset, SetHeadOffset As Single
        Dim bClearGlassDO As Boolean
        Dim fill As Primes.PrimeFill
        Dim TempGlass As Glass


        ' A missing or empty glass list means a fresh Glass must be made, while a non-empty list
        ' means its first item is reused and overwritten.
        If IsNothing(glass) Then
            glass = New GlassList
            NewGlass = True
        Else
            If glass.Count > 0 Then
                NewGlass = False
            Else
                NewGlass = True
            End If
        End If

        '*****************************************
        'This section calculates the radius of the elongated circle, and is used in setting all of
        'the following arcs and lines, so that the shape is predictable.
        FrameWd = m_AL("Frame Width").f
        FrameHt = m_AL("Frame Height").f
        ' BorderWidth is half the smaller dimension and serves as the radius of both end caps, so
        ' the straight sides run only between the caps. Example: a frame 40 wide by 20 high gives
        ' a radius of 10, with the cap centers 10 in from each end.
        If FrameWd > FrameHt Then
            BorderWidth = FrameHt / 2
        Else
            BorderWidth = FrameWd / 2
        End If
        '*****************************************

        'Get the frame's point of origin X,Y
        FrameX = m_AL("StartX").f
        FrameY = m_AL("StartY").f

        ' The glass sits SetHeadOffset inside the frame edge, and the daylight opening sits a
        ' further SetBackOffset inside the glass.
        SetHeadOffset = m_AL("Glass Head Offset").f
        SetBackOffset = m_AL("Daylight Opening Head Offset from Glass").f

        ' DrawDO keeps the loop running until the daylight opening is drawn; DrawGlass and then
        ' bClearGlassDO switch on to mark the glass and daylight layers.
        DrawDO = True
        DrawGlass = False
        bClearGlassDO = False

        'Set the glass in the list
        If NewGlass Then
            TempGlass = New Glass
        Else
            TempGlass = glass.Item(0)
        End If

        'Clear the segments 
        TempGlass.oPC.ClearPrimes()
        ' Clearing before drawing keeps a reused glass from carrying segments over from an earlier
        ' call.
        TempGlass.GlassSegments.Clear()
        TempGlass.DOSegments.Clear()

        'Go through the layers: the frame, any additional details, the glass and then the daylight opening.
        Dim Layer As Integer = 0
        Dim ElevationOffset As Single
        Dim PieceName As String
        ' Layer 0 is the frame at offset 0. Each following layer uses "Additional Detail N Head
        ' Offset" while that entry exists; the first missing entry yields the glass layer, and the
        ' next yields the daylight opening, which ends the loop. With details 1 and 2 present, the
        ' layers run frame, detail, detail, glass, daylight opening.
        While DrawDO
            'Get the offset of the current layer.

            If Layer = 0 Then
                ElevationOffset = 0
            ElseIf Not IsNothing(m_AL("Additional Detail " & Layer & " Head Offset")) Then
                ElevationOffset = m_AL("Additional Detail " & Layer & " Head Offset").f
            Else
                If Not DrawGlass Then
                    ElevationOffset = SetHeadOffset
                    DrawGlass = True
                Else
                    ElevationOffset = SetHeadOffset + SetBackOffset
                    bClearGlassDO = True
                End If
            End If


            'Now set the Offsets
            Dim ElevationOffsetY As Double = FrameY + ElevationOffset
            ' The same offset is added to both X and Y, so every outline is inset evenly from the
            ' frame's corner.
            Dim ElevationOffsetX As Double = FrameX + ElevationOffset


            'The daylight opening layer is drawn clear, all other layers are filled.
            If bClearGlassDO Then
                fill = Primes.PrimeFill.None
            Else
                fill = Primes.PrimeFill.Fill
            End If

            Dim DrawMeRegion As New Primes.DrawRegion(fill)

            'Next with this block of code, we offset the X,Y as well as the Height and Width.
            If bClearGlassDO Then
                TempGlass.DOStartX = ElevationOffsetX
                TempGlass.DOStartY = ElevationOffsetY
                ' Subtracting twice the offset removes it from both sides; a 40-wide frame with an
                ' offset of 2 gives a 36-wide opening.
                TempGlass.DOWidth = FrameWd - (2 * ElevationOffset)
                TempGlass.DOHeight = FrameHt - (2 * ElevationOffset)
            ElseIf DrawGlass Then
                TempGlass.StartX = ElevationOffsetX
                TempGlass.StartY = ElevationOffsetY
                TempGlass.Width = FrameWd - (2 * ElevationOffset)
                TempGlass.Height = FrameHt - (2 * ElevationOffset)
            End If

            'The two blocks of code Insert the primes to draw the elongated circles, depending
            'on the orientation of the part.

            If FrameWd > FrameHt Then
                'The Left Arc
                DrawMeRegion.AddArc(FrameX + BorderWidth, FrameY + BorderWidth, BorderWidth - ElevationOffset, PI / 2, PI)
                ' Each piece goes into the region for drawing. Only for the glass or daylight
                ' layer is it also copied into the matching segment list, with the same center,
                ' radius and angles; frame and detail layers add no segments.
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddRadiusSegment(BorderWidth - ElevationOffset, FrameX + BorderWidth, _
                                                          FrameY + BorderWidth, PI / 2, PI)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddRadiusSegment(BorderWidth - ElevationOffset, FrameX + BorderWidth, _
                                                             FrameY + BorderWidth, PI / 2, PI)
                End If

                'The Bottom Line
                DrawMeRegion.AddLine(FrameX + BorderWidth, FrameY + FrameHt - ElevationOffset, _
                                     FrameX + FrameWd - BorderWidth, FrameY + FrameHt - ElevationOffset)
                ' The bottom edge sits at FrameY + FrameHt - offset and spans between the two cap
                ' centers. For 40 by 20 at origin 0,0 with offset 2, it runs from (10,18) to
                ' (30,18), where the radius-8 left arc ends.
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddLineSegment(FrameX + BorderWidth, _
                                                        FrameY + FrameHt - ElevationOffset, _
                                                        FrameX + FrameWd - BorderWidth, FrameY + FrameHt - ElevationOffset)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddLineSegment(FrameX + BorderWidth, _
                                                           FrameY + FrameHt - ElevationOffset, _
                                                           FrameX + FrameWd - BorderWidth, FrameY + FrameHt - ElevationOffset)
                End If

                'The Right Arc
                DrawMeRegion.AddArc(FrameX + FrameWd - BorderWidth, FrameY + BorderWidth, BorderWidth - ElevationOffset, -PI / 2, PI)
                ' The pieces are added as left arc, bottom line, right arc, top line, which walks
                ' once around the outline.
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                          FrameX + FrameWd - BorderWidth, _
                                                          FrameY + BorderWidth, -PI / 2, PI)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                             FrameX + FrameWd - BorderWidth, _
                                                             FrameY + BorderWidth, -PI / 2, PI)
                End If

                'Top Line
                DrawMeRegion.AddLine(FrameX + FrameWd - BorderWidth, FrameY + ElevationOffset, _
                                     FrameX + BorderWidth, FrameY + ElevationOffset)
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddLineSegment(FrameX + FrameWd - BorderWidth, _
                                                        FrameY + ElevationOffset, _
                                                        FrameX + BorderWidth, FrameY + ElevationOffset)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddLineSegment(FrameX + FrameWd - BorderWidth, _
                                                           FrameY + ElevationOffset, _
                                                           FrameX + BorderWidth, FrameY + ElevationOffset)
                End If

            Else
                'The Left Line
                DrawMeRegion.AddLine(FrameX + ElevationOffset, FrameY + BorderWidth, _
                                     FrameX + ElevationOffset, FrameY + FrameHt - BorderWidth)
                ' Tall or square frames put the caps at top and bottom instead. When width equals
                ' height, both straight sides have zero length and the two arcs alone form a
                ' circle.
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddLineSegment(FrameX + ElevationOffset, _
                                                        FrameY + BorderWidth, FrameX + ElevationOffset, _
                                                        FrameY + FrameHt - BorderWidth)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddLineSegment(FrameX + ElevationOffset, _
                                                           FrameY + BorderWidth, FrameX + ElevationOffset, _
                                                           FrameY + FrameHt - BorderWidth)
                End If

                'The Bottom Arc
                DrawMeRegion.AddArc(FrameX + BorderWidth, FrameY + FrameHt - BorderWidth, _
                                    BorderWidth - ElevationOffset, 0, PI)
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                          FrameX + BorderWidth, _
                                                          FrameY + FrameHt - BorderWidth, 0, PI)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                             FrameX + BorderWidth, _
                                                             FrameY + FrameHt - BorderWidth, 0, PI)
                End If

                'The Right Side
                DrawMeRegion.AddLine(FrameX + FrameWd - ElevationOffset, _
                                     FrameY + FrameHt - BorderWidth, FrameX + FrameWd - ElevationOffset, _
                                     FrameY + BorderWidth)
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddLineSegment(FrameX + FrameWd - ElevationOffset, _
                                                        FrameY + FrameHt - BorderWidth, _
                                                        FrameX + FrameWd - ElevationOffset, _
                                                        FrameY + BorderWidth)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddLineSegment(FrameX + FrameWd - ElevationOffset, _
                                                           FrameY + FrameHt - BorderWidth, _
                                                           FrameX + FrameWd - ElevationOffset, _
                                                           FrameY + BorderWidth)
                End If

                'Top Arc
                DrawMeRegion.AddArc(FrameX + BorderWidth, FrameY + BorderWidth, _
                                    BorderWidth - ElevationOffset, PI, PI)
                ' The top arc is centered BorderWidth below the frame top, directly above the
                ' bottom arc's center.
                If bClearGlassDO Then
                    TempGlass.DOSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                          FrameX + BorderWidth, FrameY + _
                                                          BorderWidth, PI, PI)
                ElseIf DrawGlass Then
                    TempGlass.GlassSegments.AddRadiusSegment(BorderWidth - ElevationOffset, _
                                                             FrameX + BorderWidth, FrameY + _
                                                             BorderWidth, PI, PI)
                End If
            End If

            ' Names follow the loop's flags: the frame first, any details while DrawGlass is still
            ' off, then the glass, then the daylight opening.
            If Layer = 0 Then
                PieceName = "Outside Frame"
            ElseIf DrawGlass Then
                If bClearGlassDO Then
                    PieceName = "Daylight Opening"
                Else
                    PieceName = "Glass"
                End If
            Else
                PieceName = "Additional Detail"
            End If

            'Here we add in the region as a layer.
            Dim TempLayerContainer As New Primes.LayerContainer(PieceName)
            TempLayerContainer.AddPrime(DrawMeRegion)
            ' Layers are appended in loop order, so the daylight opening is the last entry this
            ' call adds to oALLayers.
            oALLayers.Add(TempLayerContainer)


            Layer += 1

            'Identify if the next block of code should be executed.
            If bClearGlassDO Then
                DrawDO = False
                ' A new glass is added to the list only after its daylight opening is filled in,
                ' so it enters the list with both outlines set.
                If NewGlass Then glass.Add(TempGlass)
            End If
        End While


        'Now all the layers are created, so we have completed the look of the elongated circle!
        Return DrawMeObjects
    End Function

#End Region
    ''' <summary>
    ''' Chooses how GetDecimal moves a fraction that falls between tolerance steps.
    ''' </summary>
    Enum RoundDirection
        Nearest = 0
        Up
        Down
    End Enum
    ''' <summary>
    ''' Splits Number into whole and fractional parts, rounds the fraction to a multiple of
    ''' Tolerance, then recombines them. Example: 2.37 with tolerance 0.25 gives a fraction of 0.37,
    ''' which is 1.48 steps, rounded to 1 step, so 2.25 for Nearest; Up raises it to 2.5 because
    ''' 0.37 exceeds 0.25.
    ''' </summary>
    Private Function GetDecimal(ByVal Number As Single, ByVal Tolerance As Single, _
                               Optional ByVal RoundDirection As RoundDirection = RoundDirection.Nearest) As Single
        Dim ReturnNumber As Single
        Dim Places As Integer
        Dim Remainder As Single
        Dim DecRemainder As Single
        Dim Whole As Single

        ' The whole part is taken from the number's text before the decimal point; without a point
        ' the value is already whole, and Fix returns it directly.
        If InStr(Number, ".") > 0 Then
            Whole = Mid(Number, 1, InStr(Number, ".") - 1)
        Else
            Whole = Fix(Number)
        End If
        Remainder = Number - Whole
        ' Places is the number of tolerance steps per unit, for example 4 for 0.25; a zero
        ' Tolerance makes 1/Tolerance infinite, which CInt cannot convert.
        Places = CInt(1 / Tolerance)
        ' CInt rounds halves to even, so a fraction lying exactly halfway between two steps goes
        ' to the even step count.
        DecRemainder = CInt(Remainder * Places)

        ReturnNumber = DecRemainder / Places
        Select Case RoundDirection
            Case RoundDirection.Up
                ' Up adds a step only when rounding went below the true fraction, and Down removes
                ' one only when rounding went above it.
                If Remainder > ReturnNumber Then
                    ReturnNumber += Tolerance
                End If
            Case RoundDirection.Down
                If Remainder < ReturnNumber Then
                    ReturnNumber -= Tolerance
                End If
        End Select

        ' A fraction that rounds to 1 carries into the whole part: 2.9 with tolerance 0.25 gives 4
        ' steps, a fraction of 1, and returns 3. A zero or negative fraction becomes 0.
        If ReturnNumber <= 0 Then
            ReturnNumber = 0
        ElseIf ReturnNumber >= 1 Then
            Whole += 1
            ReturnNumber = 0
        End If

        If Len(ReturnNumber) > 0 Then
            Return Whole + ReturnNumber
        Else
            Return Whole
        End If
    End Function

End Class
