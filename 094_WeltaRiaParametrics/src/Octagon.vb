' Draws an octagonal frame as nested octagon outlines, one layer per outline, and records the
' glass and daylight-opening outlines on a Glass object. DrawMeLayers reads sizes and offsets from
' m_AL, then works inward: offset 0, each "Additional Detail n Side Offset" that is found, the
' glass side offset, and finally glass offset plus daylight offset. Each pass builds a closed
' eight-edge DrawRegion, wraps it in a LayerContainer named for the pass and appends it to the
' caller's oALLayers. The first Glass in the shared glass list is reused and cleared; otherwise a
' new one is made and added on the last pass. That last pass may also add white operation lines
' chosen by letters in the "Operation" value.
Imports System.Drawing
Imports System.Math
Imports DorroTo.RenderControl.Primes

Public Class Octagon
    Inherits Parametric

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Output goes into the caller's oALLayers, which must not be Nothing. The frame size, start,
    ''' glass side offset and daylight offset keys are read through .f without a check, so all of
    ''' them must be present in m_AL.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        DrawMeLayers = New ArrayList

        Dim gl As Glass
        Dim bNewGlass As Boolean
        ' A missing or empty glass list means a new Glass is built and listed on the
        ' daylight-opening pass. Otherwise glass(0) is reused and its bounds and segments are
        ' overwritten.
        If glass Is Nothing Then
            glass = New GlassList
            bNewGlass = True
        ElseIf glass.Count > 0 Then
            bNewGlass = False
        Else
            bNewGlass = True
        End If

        Dim FrameWidth As Single = m_AL("Frame Width").f
        Dim FrameHeight As Single = m_AL("Frame Height").f


        Dim sStartX As Single = m_AL("StartX").f
        Dim sStartY As Single = m_AL("StartY").f
        Dim snSideOffset As Single
        Dim sdlX As Single

        Dim sGlX1 As Single
        Dim sGlY1 As Single
        Dim sGlX2 As Single
        Dim sGlY2 As Single
        Dim sDOX1 As Single
        Dim sDOY1 As Single
        Dim sDOX2 As Single
        Dim sDOY2 As Single


        snSideOffset = m_AL("Glass Side Offset").f
        sdlX = m_AL("Daylight Opening Side Offset from Glass").f

        ' These are the glass rectangle and then the daylight-opening rectangle, inset by sdlX
        ' more. The latter matches the bounding box of the final pass and anchors the operation
        ' lines.
        sGlX1 = sStartX + snSideOffset
        sGlY1 = sStartY + snSideOffset
        sGlX2 = sStartX + FrameWidth - snSideOffset
        sGlY2 = sStartY + FrameHeight - snSideOffset
        sDOX1 = sGlX1 + sdlX
        sDOY1 = sGlY1 + sdlX
        sDOX2 = sGlX2 - sdlX
        sDOY2 = sGlY2 - sdlX

        Dim sPrevMullX As Single
        Dim sPrevMullY As Single


        ' The reused Glass is cleared first so primes and segments from an earlier call do not
        ' pile up.
        If bNewGlass Then gl = New Glass Else gl = glass(0)
        gl.oPC.ClearPrimes()
        gl.GlassSegments.Clear()
        gl.DOSegments.Clear()

        Dim baGl As Boolean
        Dim bDO As Boolean
        Dim i As Integer = 0
        Dim bContinue As Boolean = True
        ' Pass order is i = 0 for the outside frame, then i = 1, 2, ... while that detail key
        ' exists, then one glass pass, then one daylight-opening pass, which ends the loop.
        ' Example: with details 1 and 2 present, the passes are outside, inside, inside, glass (i
        ' = 3), daylight opening (i = 4).
        Do While bContinue
            Dim snFrameOffset As Single
            Dim sType As String
            If i = 0 Then
                snFrameOffset = 0
                sType = "Outside Frame"
            ElseIf Not IsNothing(m_AL("Additional Detail " & i & " Side Offset")) Then
                snFrameOffset = m_AL("Additional Detail " & i & " Side Offset").f
                sType = "Inside Frame"
            ElseIf Not baGl Then
                snFrameOffset = snSideOffset
                baGl = True
                sType = "Glass"
            ElseIf Not bDO Then
                snFrameOffset = snSideOffset + sdlX
                bDO = True
                sType = "Daylight Opening"
            End If

            sPrevMullX = sStartX + 0 + snFrameOffset
            'X1
            sPrevMullY = sStartY + 0 + snFrameOffset
            'Y1


            Dim DrawR As DrawRegion
            Dim snOH As Single
            Dim DrawTiltHeight As Single
            Dim DrawTiltWidth As Single

            Dim snTemp As Single
            ' The shorter side sets the shape. DrawTiltHeight is the length of the horizontal
            ' edges, DrawTiltWidth the length of the vertical edges, and snOH the corner leg, so
            ' snOH + DrawTiltHeight + snOH spans the inset width and snOH + DrawTiltWidth + snOH
            ' spans the inset height. Example: a 100 x 150 frame at offset 0 with tan 22.5° ≈
            ' 0.4142 gives DrawTiltHeight ≈ 41.42, DrawTiltWidth ≈ 91.42 and snOH ≈ 29.29, and
            ' 29.29 + 91.42 + 29.29 = 150. A square frame gives a regular octagon.
            If FrameHeight >= FrameWidth Then
                ' Tilt width, height
                snTemp = (FrameWidth - (2 * snFrameOffset)) * Math.Tan(22.5 * Math.PI / 180)
                DrawTiltHeight = snTemp
                DrawTiltWidth = DrawTiltHeight + 0 + FrameHeight - FrameWidth
                snOH = ((FrameWidth - (2 * snFrameOffset)) - DrawTiltHeight) / 2
            Else
                snTemp = (FrameHeight - (2 * snFrameOffset)) * Math.Tan(22.5 * Math.PI / 180)
                DrawTiltWidth = snTemp
                DrawTiltHeight = DrawTiltWidth + 0 + FrameWidth - FrameHeight
                snOH = ((FrameHeight - (2 * snFrameOffset)) - DrawTiltWidth) / 2
            End If
            'Horizontal/Vertical offset for tilt

            Dim pfFill As PrimeFill
            ' Only the daylight-opening outline is filled; frame and glass passes are drawn
            ' unfilled.
            If bDO Then
                pfFill = PrimeFill.FILLED
            Else
                pfFill = PrimeFill.None
            End If
            DrawR = New DrawRegion(pfFill)

            Dim sX1 As Single
            Dim sY2 As Single
            ' bDO is tested before baGl because baGl stays True during the daylight pass. Frame
            ' passes set neither set of bounds.
            If bDO Then
                gl.DOStartX = sStartX + snFrameOffset
                gl.DOStartY = sStartY + snFrameOffset
                gl.DOWidth = FrameWidth - 2 * snFrameOffset
                gl.DOHeight = FrameHeight - 2 * snFrameOffset
            ElseIf baGl Then
                gl.StartX = sStartX + snFrameOffset
                gl.StartY = sStartY + snFrameOffset
                gl.Width = FrameWidth - 2 * snFrameOffset
                gl.Height = FrameHeight - 2 * snFrameOffset
            End If

            'Seg X1
            sPrevMullX += snOH
            sX1 = sPrevMullX - snOH
            'Seg Y1

            sPrevMullY = sPrevMullY
            'Seg X2
            sY2 = sPrevMullY + snOH
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            End If

            sPrevMullX = sX1
            sPrevMullY = sY2
            sY2 = sPrevMullY + DrawTiltWidth
            DrawR.AddLine(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            End If

            sX1 = sPrevMullX + snOH
            sPrevMullY = sY2
            sY2 = sPrevMullY + snOH
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            End If

            sPrevMullX = sX1
            sX1 = sPrevMullX + DrawTiltHeight
            sPrevMullY = sY2
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            End If

            sPrevMullX = sX1
            sX1 = sPrevMullX + snOH
            sPrevMullY = sY2
            sY2 = sPrevMullY - snOH
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            End If

            sPrevMullX = sX1
            sPrevMullY = sY2
            sY2 = sPrevMullY - DrawTiltWidth
            DrawR.AddLine(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sPrevMullX, sY2)
            End If

            sX1 = sPrevMullX - snOH
            sPrevMullY = sY2
            sY2 = sPrevMullY - snOH
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sY2)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sY2)
            End If

            sPrevMullX = sX1
            sPrevMullY = sY2
            sX1 = sPrevMullX - DrawTiltHeight
            DrawR.AddLine(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            If bDO Then
                gl.DOSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            ElseIf baGl Then
                gl.GlassSegments.AddLineSegment(sPrevMullX, sPrevMullY, sX1, sPrevMullY)
            End If

            ' This runs only on the daylight pass, after both the glass and the daylight bounds
            ' are set, so a new Glass is added to the list once.
            If bDO And bNewGlass Then
                glass.Add(gl)
            End If

            Dim layerGL As New LayerContainer(sType)
            layerGL.AddPrime(DrawR)
            oALLayers.Add(layerGL)
            If bDO Then
                bContinue = False
            End If
            i += 1
            Dim sOperation As String
            ' When the key is missing, sOperation stays Nothing, InStr returns 0 for every test,
            ' and no operation lines are drawn.
            If m_AL("Operation") IsNot Nothing Then sOperation = m_AL("Operation").sB

            ' When the precomputed left X is not positive, the corners fall back to the end points
            ' of the last edge drawn.
            If Not (sDOX1 > 0) Then
                sDOX1 = sPrevMullX
                sDOY1 = sPrevMullY
                sDOX2 = sX1
                sDOY2 = sY2
            End If
            Dim sX(2) As Single
            Dim sY(2) As Single
            Dim lrContainer3 As LayerContainer = New LayerContainer("Operation")
            ' Branch order matters: the Tilt and H-with-A combinations are checked before the
            ' single letters they contain. Combined cases add one triangle here and leave the
            ' second in sX/sY for the shared block below.
            If InStr(sOperation, "L") > 0 And InStr(sOperation, "Tilt") > 0 Then
                ' The apex is at mid-height on the sDOX1 side and the base on the sDOX2 corners.
                ' The second triangle then has its apex at mid-X on sDOY1 and its base on the
                ' sDOY2 corners.
                sX(0) = sDOX2
                sY(0) = sDOY1
                sX(1) = sDOX1
                sY(1) = sDOY1 + (sDOY2 - sDOY1) / 2
                sX(2) = sDOX2
                sY(2) = sDOY2
                lrContainer3.AddPrime(New DrawLine(sX(0), sY(0), sX(1), sY(1), 0, Color.White, 1))
                lrContainer3.AddPrime(New DrawLine(sX(1), sY(1), sX(2), sY(2), 0, Color.White, 1))
                sX(0) = sDOX1
                sY(0) = sDOY2
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY1
                sX(2) = sDOX2
                sY(2) = sDOY2
            ElseIf InStr(sOperation, "R") > 0 And InStr(sOperation, "Tilt") > 0 Then
                ' This mirrors the L case, with the apex at mid-height on the sDOX2 side.
                sX(0) = sDOX1
                sY(0) = sDOY1
                sX(1) = sDOX2
                sY(1) = sDOY1 + (sDOY2 - sDOY1) / 2
                sX(2) = sDOX1
                sY(2) = sDOY2
                lrContainer3.AddPrime(New DrawLine(sX(0), sY(0), sX(1), sY(1), 0, Color.White, 1))
                lrContainer3.AddPrime(New DrawLine(sX(1), sY(1), sX(2), sY(2), 0, Color.White, 1))
                sX(0) = sDOX1
                sY(0) = sDOY2
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY1
                sX(2) = sDOX2
                sY(2) = sDOY2
            ElseIf InStr(sOperation, "L") > 0 Then
                'Long pointer at the left
                sX(0) = sDOX2
                sY(0) = sDOY1
                sX(1) = sDOX1
                sY(1) = sDOY1 + (sDOY2 - sDOY1) / 2
                sX(2) = sDOX2
                sY(2) = sDOY2
            ElseIf InStr(sOperation, "R") > 0 Then
                sX(0) = sDOX1
                sY(0) = sDOY1
                sX(1) = sDOX2
                sY(1) = sDOY1 + (sDOY2 - sDOY1) / 2
                sX(2) = sDOX1
                sY(2) = sDOY2
            ElseIf InStr(sOperation, "H") > 0 And InStr(sOperation, "A") > 0 Then

                ' There are two opposed triangles: the apex on sDOY1 rising from the sDOY2
                ' corners, then the apex on sDOY2 from the sDOY1 corners.
                sX(0) = sDOX1
                sY(0) = sDOY2
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY1
                sX(2) = sDOX2
                sY(2) = sDOY2
                lrContainer3.AddPrime(New DrawLine(sX(0), sY(0), sX(1), sY(1), 0, Color.White, 1))
                lrContainer3.AddPrime(New DrawLine(sX(1), sY(1), sX(2), sY(2), 0, Color.White, 1))
                sX(0) = sDOX1
                sY(0) = sDOY1
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY2
                sX(2) = sDOX2
                sY(2) = sDOY1
            ElseIf InStr(sOperation, "A") > 0 Then
                'Short Point at top
                If FrameHeight >= FrameWidth Then
                    ' The corner leg of this pass is recomputed, so the two arms start at sDOY1 +
                    ' snOH, where the diagonal corners end, and meet at mid-X on sDOY2.
                    snOH = ((FrameWidth - (2 * snFrameOffset)) - DrawTiltHeight) / 2
                Else
                    snOH = ((FrameHeight - (2 * snFrameOffset)) - DrawTiltWidth) / 2
                End If

                sX(0) = sDOX1
                sY(0) = sDOY1 + snOH
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY2
                sX(2) = sDOX2
                sY(2) = sDOY1 + snOH
            ElseIf InStr(sOperation, "H") > 0 Then
                sX(0) = sDOX1
                sY(0) = sDOY2
                sX(1) = sDOX1 + (sDOX2 - sDOX1) / 2
                sY(1) = sDOY1
                sX(2) = sDOX2
                sY(2) = sDOY2
            End If
            ' sX starts all zero, so the layer is added only when a branch set a point. This block
            ' sits inside the loop, so the layer is added only on the daylight opening pass.
            If sX(0) > 0 And bDO Then
                lrContainer3.AddPrime(New DrawLine(sX(0), sY(0), sX(1), sY(1), 0, Color.White, 1))
                lrContainer3.AddPrime(New DrawLine(sX(1), sY(1), sX(2), sY(2), 0, Color.White, 1))
                oALLayers.Add(lrContainer3)
            End If
        Loop


        Return DrawMeLayers
    End Function
End Class
