' Builds the drawing layers for a regular hexagon frame: an outside outline, an inside outline for
' each numbered additional detail, then a glass outline and a daylight opening outline, each inset
' by a perpendicular offset. One loop in DrawMeLayers uses its counter and two flags to pick the
' layer, computes six vertices from Frame Height and that offset, and adds one LayerContainer per
' outline to the caller's list. The glass and daylight opening passes also store bounds and edge
' segments on a Glass entry in the inherited glass collection, reusing its first item when there
' is one.
Option Explicit On

Imports ZALDETIA.Interface
Imports System.Windows.Forms
Imports DorroTo
Imports DorroTo.RenderControl.Primes


''' <summary>
''' Parametric shape whose settings are read by name from the inherited m_AL table, each entry
''' giving its value through .f.
''' </summary>
Public Class Hexagon
    Inherits Parametric

    ''' <summary>
    ''' Appends layers to oALLayers in drawing order, outermost first; the ArrayList it returns is
    ''' created empty and is not filled, so callers get the layers through oALLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim ALReturn As New ArrayList
        Dim bGlazeBead As Boolean
        Dim bDOLayer As Boolean
        Dim bGlassLayer As Boolean
        Dim sLayerName As String

        'if glass object is Nothing, create new GlassList object
        Dim bCreateGlass As Boolean
        ' A missing or empty collection means a new Glass is built and added on the daylight
        ' opening pass; otherwise the first existing entry is refilled in place.
        If IsNothing(glass) Then
            glass = New GlassList
            bCreateGlass = True
        ElseIf glass.Count > 0 Then
            bCreateGlass = False
        Else
            bCreateGlass = True
        End If

        Dim StartX, StartY, EndY As Single
        Dim Width, FrameWidth, FrameHeight As Single

        Dim iLoopCounter As Integer
        Dim bLoop As Boolean

        ' Frame Height alone sets the hexagon's size; the width of the drawn shape follows from
        ' it.
        FrameWidth = m_AL("Frame Width").f

        FrameHeight = m_AL("Frame Height").f

        Dim fillType As PrimeFill
        Dim entGlass As Glass

        Dim tempX, tempY, tempOffset As Single
        Dim frameSideOffset, startGlassX, startGlassY As Single
        Dim endGlassX, endGlassY As Single
        Dim glassSideOffset, startDOX, startDOY As Single
        Dim endDOX, endDOY As Single

        StartX = m_AL("StartX").f
        StartY = m_AL("StartY").f

        glassSideOffset = m_AL("Glass Side Offset").f
        frameSideOffset = m_AL("Daylight Opening Side Offset from Glass").f

        'calculate glass and daylight opening bounds
        startGlassX = StartX + glassSideOffset
        startGlassY = StartY + glassSideOffset
        endGlassX = StartX + FrameWidth - glassSideOffset
        endGlassY = StartY + FrameHeight - glassSideOffset

        startDOX = startGlassX + frameSideOffset
        startDOY = startGlassY + frameSideOffset
        endDOX = endGlassX - frameSideOffset
        endDOY = endGlassY - frameSideOffset

        If bCreateGlass Then
            entGlass = New Glass
        Else
            'use the existing glass object
            entGlass = glass.Item(0)
        End If

        ' Clearing first keeps repeated calls on a reused Glass from piling up old primes and
        ' segments.
        entGlass.oPC.ClearPrimes()
        entGlass.GlassSegments.Clear()
        entGlass.DOSegments.Clear()

        iLoopCounter = 0
        bLoop = True

        ' Pass 0 draws the outside frame, pass n draws an inside frame while "Additional Detail n
        ' Sill Offset" exists, then one glass pass and one daylight opening pass follow, and the
        ' loop ends after the latter.
        While bLoop
            If iLoopCounter = 0 Then
                'draw outside frame
                tempOffset = 0
                sLayerName = "Outside Frame"
            ElseIf Not IsNothing(m_AL("Additional Detail " & iLoopCounter & " Sill Offset")) Then
                'use frame side offset
                tempOffset = m_AL("Additional Detail " & iLoopCounter & " Side Offset").f
                ' The presence test uses the Sill Offset key, but the inset comes from the Side
                ' Offset key with the same number.
                sLayerName = "Inside Frame"
            Else
                'draw inside frame
                If bGlazeBead = False Then
                    'draw glass boundary
                    tempOffset = glassSideOffset
                    ' Each flag flips once, so the glass pass always runs before the daylight
                    ' opening pass.
                    bGlazeBead = True
                    sLayerName = "Glass"
                ElseIf bDOLayer = False Then
                    'draw daylight opening
                    tempOffset = glassSideOffset + frameSideOffset
                    bDOLayer = True
                    sLayerName = "Daylight Opening"
                End If
            End If

            'draw shape
            Dim loopStartX As Single = CSng(StartX + tempOffset / Math.Sin(Math.PI / 3))
            ' The left point sits offset / sin 60° to the right of StartX, so the slanted edges
            ' are offset by the same perpendicular distance as the top and bottom edges.
            Dim loopStartY As Single = StartY + tempOffset

            ' With h = FrameHeight/2 - offset, Width = h/sin60 is the flat edge and EndY = h·tan30
            ' the horizontal run of each slanted edge, making all six edges equal. Example:
            ' FrameHeight 100, offset 0 gives h 50, Width ≈ 57.74, EndY ≈ 28.87, overall width ≈
            ' 115.47.
            Width = CSng((FrameHeight / 2 - tempOffset) / Math.Sin(Math.PI / 3))
            EndY = CSng((FrameHeight / 2 - tempOffset) * Math.Tan(Math.PI / 6))

            ' Only the daylight opening outline is hatched.
            If bDOLayer Then
                fillType = PrimeFill.Hatch
            Else
                fillType = PrimeFill.None
            End If

            Dim oV As New DrawRegion(fillType)

            ' bDOLayer is tested first because bGlazeBead stays True after the glass pass, so the
            ' daylight opening pass writes DO fields and the glass pass writes the plain ones.
            If bDOLayer Then
                'set glass NLA DO coordinates
                entGlass.DOStartX = loopStartX
                entGlass.DOStartY = loopStartY

                'set glass NLA DO boundary
                entGlass.DOWidth = Width + 2 * EndY
                ' Width + 2 * EndY is the point-to-point width; the height loses the inset at top
                ' and bottom.
                entGlass.DOHeight = FrameHeight - 2 * tempOffset
            ElseIf bGlazeBead Then
                'set glass NLA coordinates
                entGlass.StartX = loopStartX
                entGlass.StartY = loopStartY

                'set glass NLA boundary
                entGlass.Width = Width + 2 * EndY
                entGlass.Height = FrameHeight - 2 * tempOffset
            End If
            
            ' startGlassX and startGlassY now act as each edge's end point. The walk goes from one
            ' end of the flat edge at loopStartY to the left point at mid-height, to the opposite
            ' flat edge, across it, to the right point, back to loopStartY and across to close.
            tempX = loopStartX + EndY
            tempY = loopStartY
            startGlassX = loopStartX
            startGlassY = StartY + FrameHeight / 2

            ' Each edge is drawn into oV and, on the glass or daylight opening pass, copied into
            ' that outline's segment list.
            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            tempX = startGlassX
            tempY = startGlassY
            startGlassX = loopStartX + EndY
            startGlassY = StartY + FrameHeight - tempOffset

            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            tempX = startGlassX
            tempY = startGlassY
            startGlassX = tempX + Width

            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            tempX = startGlassX
            tempY = startGlassY
            startGlassX = tempX + EndY
            startGlassY = StartY + FrameHeight / 2

            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            tempX = startGlassX
            tempY = startGlassY
            startGlassX = tempX - EndY
            startGlassY = StartY + tempOffset

            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            tempX = startGlassX
            tempY = startGlassY
            ' Ending at tempX - Width returns to loopStartX + EndY, the first vertex, closing the
            ' outline.
            startGlassX = tempX - Width
            startGlassY = tempY

            oV.AddLine(CSng(tempX), CSng(tempY), CSng(startGlassX), CSng(startGlassY))

            If bDOLayer Then
                'set daylight opening segments
                entGlass.DOSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            ElseIf bGlazeBead = True Then
                'set glazed segments
                entGlass.GlassSegments.AddLineSegment(tempX, tempY, startGlassX, startGlassY)
            End If

            ' Added only on the daylight opening pass of a new Glass, so it enters the collection
            ' once per call, after its glass and DO fields are set.
            If bDOLayer And bCreateGlass = True Then
                'add glass object to glass collection
                glass.Add(entGlass)
            End If

            ' Each pass adds exactly one layer holding a single region, named by the branch that
            ' chose the offset.
            Dim oDR As New LayerContainer(sLayerName)
            oDR.AddPrime(oV)
            oALLayers.Add(oDR)

            ' Stopping here leaves the daylight opening as the innermost layer.
            If bDOLayer Then
                bLoop = False
            End If

            'increment loop counter
            iLoopCounter += 1
        End While

        ' The layers have already been added to oALLayers; this list carries none of them.
        Return ALReturn

    End Function

End Class
