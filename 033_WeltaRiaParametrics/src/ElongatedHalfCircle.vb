' Draws an elongated half-circle outline as nested layers: the outer frame first, then any
' numbered additional details, then the glass and finally the daylight opening. Each pass of the
' loop in DrawMeLayers turns a sill and head offset into a closed outline of optional straight
' legs, two corner arcs and a straight middle run, and adds it as a named layer to the caller's
' list. On the glass and daylight-opening passes, the same bounds and segments are also recorded
' on a Glass object. That Glass is shared through the inherited glass list: the first existing
' entry is reused, or a new one is added when the daylight opening is reached.
Imports WeltaRia.Classes
Imports System.Math

Public Class ElongatedHalfCircle
    Inherits Parametric
    Public Sub New()
    End Sub
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALPrimes As New System.Collections.ArrayList

        'Check if any glass/glass DO has been added to the glass array
        Dim bAddGlass As Boolean
        ' A new Glass is appended later only when the list was missing or empty; otherwise the
        ' first entry is reused.
        If glass Is Nothing Then
            glass = New GlassList
            bAddGlass = True
        Else
            If glass.Count > 0 Then
                bAddGlass = False
            Else
                bAddGlass = True
            End If
        End If

        'Frame Depth and Width
        Dim dFrameWidth As Double = m_AL("Frame Width").f
        Dim dFrameHeight As Double = m_AL("Frame Height").f
        Dim dFrameDepth As Double
        ' The radius point offset takes precedence over the frame short side; when neither is
        ' present, dFrameDepth stays 0.
        If IsNothing(m_AL("Radius Point Offset")) Then
            If Not IsNothing(m_AL("Frame Short Side")) Then
                dFrameDepth = m_AL("Frame Short Side").f
            End If
        Else
            dFrameDepth = m_AL("Radius Point Offset").f
        End If

        'Daylight Opening radius point
        Dim dDepth As Double = dFrameHeight - dFrameDepth

        'Layer name
        Dim strPrimeName As String

        'Start point
        Dim dx As Double = m_AL("StartX").f, dy As Double = m_AL("StartY").f
        ' Glass offsets apply from the frame edge, while daylight-opening offsets are added on top
        ' of the glass offsets.
        Dim dGlassSillOS, dGlassHeadOS, dDOSillOS, dDOHeadOS As Single

        'Loop Bools
        Dim bLoop As Boolean = True, bDetail As Boolean = False, bDO As Boolean = False

        'Sills, Heads
        Dim dSill, dHead As Single

        dGlassSillOS = m_AL("Glass Sill Offset").f
        dGlassHeadOS = m_AL("Glass Head Offset").f
        dDOSillOS = m_AL("Daylight Opening Sill Offset from Glass").f
        dDOHeadOS = m_AL("Daylight Opening Head Offset from Glass").f

        'Create Prime Fill Style
        Dim pFill As DorroTo.RenderControl.Primes.PrimeFill

        Dim gGlass As New Glass

        If bAddGlass Then
            gGlass = New Glass
        Else
            gGlass = glass(0)
        End If

        ' A reused Glass must be emptied first, or segments from an earlier draw would remain
        ' alongside the new ones.
        gGlass.oPC.ClearPrimes()
        gGlass.GlassSegments.Clear()
        gGlass.DOSegments.Clear()

        'Layer num
        Dim i As Integer = 0

        ' The loop stops only after the daylight-opening pass, which comes two passes after the
        ' last numbered detail key is found.
        While bLoop

            'Setup loop small details
            If i = 0 Then
                dSill = 0
                dHead = 0
            Else

                'See if any detail exist
                If Not IsNothing(m_AL("Additional Detail " & i & " Sill Offset")) Then
                    ' Detail keys are read in order from 1 upward; the first missing number ends
                    ' the detail passes.
                    dSill = m_AL("Additional Detail " & i & " Sill Offset").f
                    dHead = m_AL("Additional Detail " & i & " Head Offset").f
                Else

                    'If no details exist, check if in glass or DO
                    If Not bDetail Then
                        ' This is the glass pass, and the only one where bDetail is true but bDO
                        ' is false.
                        dSill = dGlassSillOS
                        dHead = dGlassHeadOS
                        bDetail = True
                    Else
                        ' Example: glass sill 2 plus DO sill 1.5 puts the daylight-opening sill at
                        ' 3.5 from the frame edge.
                        dSill = dGlassSillOS + dDOSillOS
                        dHead = dGlassHeadOS + dDOHeadOS
                        bDO = True
                    End If
                End If
            End If

            ' dy2 is the y of the straight closing edge for this layer.
            Dim dy2 As Double = dy + dSill

            'Calculate Prime Data
            Dim dr, dl, dLo, dHi, dstart As Double

            ' When the sill lies above the arc centres, the closing edge cuts the arcs, so its
            ' width is two half-chords plus the span between the centres. The sill offset minus
            ' the frame depth must not exceed the arc radius, or Sqrt and Asin give NaN.
            If dSill > dFrameDepth Then
                ' Example: width 100, height 30, depth 10 gives a radius of 20; with sill 16 and
                ' head 0, the half-chord is Sqrt(400-36)≈19.08, so dr≈98.16 and dstart≈dx+0.92.
                dr = 2 * Sqrt((dDepth - dHead) ^ 2 - (dSill - dFrameDepth) ^ 2) + (dFrameWidth - 2 * dDepth)
                dl = 0
                dstart = dx + dHead + ((dDepth - dHead) - Sqrt((dDepth - dHead) ^ 2 - (dSill - dFrameDepth) ^ 2))
                dLo = Asin((dSill - dFrameDepth) / (dDepth - dHead))
                dHi = PI - Asin((dSill - dFrameDepth) / (dDepth - dHead))
            Else
                ' Example: with sill 2 and head 2, dr=96, dl=8, dstart=dx+2, and each arc spans a
                ' full quarter.
                dr = dFrameWidth - 2 * dHead
                dl = dFrameDepth - dSill
                dstart = dx + dHead
                dLo = 0
                dHi = PI
            End If


            If bDO Then
                pFill = DorroTo.RenderControl.Primes.PrimeFill.SolidAndFrameBlankDO
            Else
                pFill = DorroTo.RenderControl.Primes.PrimeFill.SolidAndFrameBlank
            End If

            'Create draw region
            Dim oDR As New DorroTo.RenderControl.Primes.DrawRegion(pFill)

            'Set Glass/DO start points
            If bDO Then
                gGlass.DOStartX = dstart
                gGlass.DOStartY = dy2
                gGlass.DOWidth = dr
                ' This equals frame height minus sill and head, measured from dy2 up to the middle
                ' run at dy+dFrameHeight-dHead.
                gGlass.DOHeight = dFrameDepth + dDepth - dSill - dHead
            ElseIf bDetail Then
                gGlass.StartX = dstart
                gGlass.StartY = dy2
                gGlass.Width = dr
                gGlass.Height = dFrameDepth + dDepth - dSill - dHead
            End If

            'Draw Left Bottom?
            If dl > 0 Then
                'Add Line Segment From Start to Radius Start Point

                oDR.AddLine(dstart, dy2, dstart, dy2 + dl)
                ' Segments go to the Glass only on the glass and DO passes; frame and detail
                ' layers exist only in the draw region.
                If bDO Then
                    gGlass.DOSegments.AddLineSegment(dstart, dy2, dstart, dy2 + dl)
                ElseIf bDetail Then
                    gGlass.GlassSegments.AddLineSegment(dstart, dy2, dstart, dy2 + dl)
                End If
            End If

            'Draw Radius To Bottom Middle
            oDR.AddArc(dx + dDepth, dy + dFrameDepth, dDepth - dHead, PI / 2, dHi - (PI / 2))

            If bDO Then
                ' The left arc is centred on the left radius point and shrinks by the head offset;
                ' its sweep is shortened by asin when the sill cuts the arc.
                gGlass.DOSegments.AddRadiusSegment(dDepth - dHead, dx + dDepth, dy + dFrameDepth, PI / 2, dHi - (PI / 2))
            ElseIf bDetail Then
                gGlass.GlassSegments.AddRadiusSegment(dDepth - dHead, dx + dDepth, dy + dFrameDepth, PI / 2, dHi - (PI / 2))
            End If

            'Draw Line Bottum Middle
            oDR.AddLine(dx + dDepth, dy + dFrameHeight - dHead, dx + dFrameWidth - dDepth, dy + dFrameHeight - dHead)
            ' The middle run joins the two arc tops at the far edge, inset by the head offset.
            If bDO Then
                gGlass.DOSegments.AddLineSegment(dx + dDepth, dy + dFrameHeight - dHead, dx + dFrameWidth - dDepth, dy + dFrameHeight - dHead)
            ElseIf bDetail Then
                gGlass.GlassSegments.AddLineSegment(dx + dDepth, dy + dFrameHeight - dHead, dx + dFrameWidth - dDepth, dy + dFrameHeight - dHead)
            End If

            'Draw radius to side
            oDR.AddArc(dx + dFrameWidth - dDepth, dy + dFrameDepth, dDepth - dHead, dLo, PI / 2 - dLo)
            If bDO Then
                gGlass.DOSegments.AddRadiusSegment(dDepth - dHead, dx + dFrameWidth - dDepth, dy + dFrameDepth, dLo, PI / 2 - dLo)
            ElseIf bDetail Then
                gGlass.GlassSegments.AddRadiusSegment(dDepth - dHead, dx + dFrameWidth - dDepth, dy + dFrameDepth, dLo, PI / 2 - dLo)
            End If

            'Draw right bottom?
            If dl > 0 Then

                ' The right leg is drawn downward so the outline continues in one direction around
                ' the shape.
                oDR.AddLine(dstart + dr, dy2 + dl, dstart + dr, dy2)

                If bDO Then
                    gGlass.DOSegments.AddLineSegment(dstart + dr, dy2 + dl, dstart + dr, dy2)
                ElseIf bDetail Then
                    gGlass.GlassSegments.AddLineSegment(dstart + dr, dy2 + dl, dstart + dr, dy2)
                End If
            End If

            'Connect back to start point
            oDR.AddLine(dstart + dr, dy2, dstart, dy2)
            If bDO Then
                gGlass.DOSegments.AddLineSegment(dstart + dr, dy2, dstart, dy2)
            ElseIf bDetail Then
                gGlass.GlassSegments.AddLineSegment(dstart + dr, dy2, dstart, dy2)
            End If

            'Primes
            If i = 0 Then
                ' The additional-detail passes fall to the last branch because bDetail is still
                ' false for them.
                strPrimeName = "Outside Frame"
            ElseIf bDetail Then
                If bDO Then
                    strPrimeName = "Daylight Opening"
                Else
                    strPrimeName = "Glass"
                End If
            Else
                strPrimeName = "Additional Detail"
            End If

            'Add Glass?
            If bDO And bAddGlass Then
                ' Adding happens on the final pass, after the Glass holds both its glass and DO
                ' data.
                glass.Add(gGlass)
            End If

            'Create Layer
            Dim olLayer As New DorroTo.RenderControl.Primes.LayerContainer(strPrimeName)

            olLayer.AddPrime(oDR)
            ' Layers reach the caller through oALLayers, in order from outermost to innermost.
            oALLayers.Add(olLayer)

            i = i + 1
            If bDO Then bLoop = False
        End While
        ' The returned list receives no items in this method.
        Return oALPrimes
    End Function

End Class
