' Draws the nested outlines of a slanted, parallelogram-shaped frame as drawing layers: the outer
' frame, any numbered inner detail outlines, the glass and the daylight opening. DrawMeLayers
' reads sizes and offsets from m_AL and derives the slope angle once. It then runs a loop that
' insets the outline for each layer and appends one LayerContainer per layer to the caller's list.
' The glass and daylight opening outlines are also stored, as bounds and edge segments, on a Glass
' held in the glass list. The loop depends on the bGlass and bDaylightOpening flags being set in
' that order, and it stops after the daylight opening layer.
Imports System.Windows.Forms
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports WeltaRia.Parametrics.Parametric
Public Class Parallelogram
    Inherits Parametric
    ''' <summary>
    ''' Layers are added to oALLayers in drawing order, outside first, so the caller's list is where
    ''' the output appears.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturnLayersAL As New ArrayList
        Dim iLayerNum As Integer
        Dim bKeepGoing As Boolean
        Dim bDaylightOpening As Boolean
        Dim bGlass As Boolean
        Dim bNeedDefaultOffsets As Boolean
        Dim dDOSillOffset As Single
        Dim dDOSideOffset As Single
        Dim dDOHeadOffset As Single
        Dim bIsDaylightOpening As Boolean
        Dim bIsGlass As Boolean
        Dim dSillOffset As Single
        Dim dSideOffset As Single
        Dim dHeadOffset As Single
        Dim dFaceHead As Single
        Dim sLayerType As String


        'lets initialize the glass
        If Me.glass Is Nothing Then
            ' A missing or empty glass list means a new Glass is built and added at the end; a
            ' non-empty list has its first entry rebuilt in place instead.
            glass = New GlassList
            bNeedDefaultOffsets = True
        Else : If Me.glass.Count > 0 Then
                bNeedDefaultOffsets = False
            Else : bNeedDefaultOffsets = True
            End If
        End If

        'alias the variables
        Dim dFrameWidth As Single = m_AL("Frame Width").f
        Dim dFrameHeight As Single = m_AL("Frame Height").f
        Dim dFramePitchOffset As Single = m_AL("Frame Pitch Offset").f
        ' Height divided by pitch offset is the tangent of the slope angle. For example, height 30
        ' and pitch offset 10 give tan 3, about 71.6 degrees. A zero pitch offset makes this
        ' infinite, so the angle becomes pi/2 and the outline degenerates into a rectangle.
        Dim dSlopeLength As Double = dFrameHeight / dFramePitchOffset
        Dim dSlopeAngleRadians As Double = Math.Atan(dSlopeLength)
        Dim sFacing As String = m_AL("Facing").sB
        Dim dFaceX As Single
        Dim dFaceY As Single
        Dim dStartX As Single
        Dim dStartY As Single
        Dim dStartWidth As Single
        Dim dStartHeight As Single

        'offset stuff
        dStartX = m_AL("StartX").f
        dStartY = m_AL("StartY").f
        dSillOffset = m_AL("Glass Sill Offset").f      'glass sill offset
        dSideOffset = m_AL("Glass Side Offset").f      'glass side offset
        dHeadOffset = m_AL("Glass Head Offset").f      'glass head offset
        dDOSillOffset = m_AL("Daylight Opening Sill Offset from Glass").f      'daylight opening sill offset from glass
        dDOSideOffset = m_AL("Daylight Opening Side Offset from Glass").f      'daylight opening side offset
        dDOHeadOffset = m_AL("Daylight Opening Head Offset from Glass").f     'daylight opening head offset

        'create a new temp glass object and clear out the segments and prims
        'that way we are ready to roll 'n tumble
        Dim oTempGlass As Glass
        ' Reusing glass(0) keeps the caller's existing Glass object, so clearing its primes and
        ' segments is needed to stop edges from earlier calls piling up.
        If bNeedDefaultOffsets = True Then
            oTempGlass = New Glass
        Else : oTempGlass = Me.glass(0)
        End If
        oTempGlass.oPC.ClearPrimes()
        oTempGlass.GlassSegments.Clear()
        oTempGlass.DOSegments.Clear()

        'main loop hereeeeeeeeeeeeeeeee
        iLayerNum = 0
        bKeepGoing = True
        ' Each pass draws one layer. Detail layers are read for numbers 1, 2 and upward until the
        ' first number whose Sill Offset key is missing, and then the glass and daylight opening
        ' layers follow.
        Do While bKeepGoing = True
            'initialize layer
            If iLayerNum = 0 Then     'outside rect
                dFaceY = 0
                dFaceX = 0
                dFaceHead = 0.0F
                sLayerType = "Outside Frame"
            Else : If IsNothing(m_AL("Additional Detail " & iLayerNum & " Sill Offset")) = False Then
                    'Determine if we need to find the inside "glazing reference plane" rectangle
                    dFaceY = m_AL("Additional Detail " & iLayerNum & " Sill Offset").f
                    ' Only the Sill Offset key is tested, so the Side and Head keys for the same
                    ' number must also exist.
                    dFaceX = m_AL("Additional Detail " & iLayerNum & " Side Offset").f
                    dFaceHead = m_AL("Additional Detail " & iLayerNum & " Head Offset").f
                    sLayerType = "Inside Frame"
                Else : If bGlass = False Then
                        'then we need to get the glass rectangle
                        dFaceY = dSillOffset
                        dFaceX = dSideOffset
                        dFaceHead = dHeadOffset
                        bGlass = True
                        sLayerType = "Glass"
                    Else : If bDaylightOpening = False Then
                            'then we are doing the daylight opening
                            dFaceY = dSillOffset + dDOSillOffset
                            ' Daylight opening offsets are measured from the glass, so they are
                            ' added to the glass offsets rather than to the frame.
                            dFaceX = dSideOffset + dDOSideOffset
                            dFaceHead = dHeadOffset + dDOHeadOffset
                            bDaylightOpening = True
                            sLayerType = "Daylight Opening"
                        End If
                    End If
                End If
            End If

            'always setup the start x, start y and the height and width
            Dim dPitchLine As Single = (dFrameWidth - dFramePitchOffset - 2 * dFaceX / Math.Sin(dSlopeAngleRadians))
            Dim dPitchHeight As Single = dFrameHeight - dFaceY - dFaceHead
            ' This is the horizontal run of a slanted side over the layer's height. For the outer
            ' frame it equals the pitch offset, so dPitchLine + dHorBase gives back the full frame
            ' width.
            Dim dHorBase As Single = dPitchHeight / Math.Tan(dSlopeAngleRadians)
            Dim dX3D1 As Single
            Dim dY3D1 As Single
            ' For Left facing, the anchor is the bottom-left corner, so the sill inset slides it
            ' along the slope. For other facings, the anchor lies on the top edge, so the head
            ' inset is used. In both cases the side inset adds faceX/sin.
            If sFacing = "Left" Then
                dX3D1 = dStartX + (dFaceY) / Math.Tan(dSlopeAngleRadians) _
                 + (dFaceX) / (Math.Sin(dSlopeAngleRadians))
                dY3D1 = dStartY + dFaceY
            Else
                dX3D1 = dStartX + (dFaceHead) / Math.Tan(dSlopeAngleRadians) _
                + (dFaceX) / (Math.Sin(dSlopeAngleRadians))
                dY3D1 = dStartY + dFaceY
            End If

            'finally, create the layer
            'is this a glass layer or a daylight opening
            Dim eFill As PrimeFill
            ' Only the daylight opening gets a hatched fill; every other outline is drawn
            ' unfilled.
            If bDaylightOpening = True Then
                eFill = PrimeFill.DoubleHatch
            Else
                eFill = PrimeFill.None
            End If
            Dim oDR As New DrawRegion(eFill)

            'set the values
            If bDaylightOpening = True Then
                ' The daylight opening branch is checked first because bGlass stays True during
                ' that pass too; otherwise its bounds would overwrite the glass bounds.
                oTempGlass.DOStartX = dX3D1
                oTempGlass.DOStartY = dY3D1
                oTempGlass.DOWidth = dPitchLine + dHorBase
                oTempGlass.DOHeight = dPitchHeight
            Else : If bGlass = True Then
                    oTempGlass.StartX = dX3D1
                    oTempGlass.StartY = dY3D1
                    oTempGlass.Width = dPitchLine + dHorBase
                    oTempGlass.Height = dPitchHeight
                End If
            End If
            If sFacing = "Left" Then
                ' Four edges are drawn in order, bottom-left, top-left, top-right, bottom-right
                ' and back, leaning right. The same segments are copied into the glass or daylight
                ' opening segment lists.
                oDR.AddLine(dX3D1, dY3D1, dX3D1 + dHorBase, dY3D1 + dPitchHeight)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1, dY3D1, dX3D1 + dHorBase, dY3D1 + dPitchHeight)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1, dY3D1, dX3D1 + dHorBase, dY3D1 + dPitchHeight)
                    End If
                End If
                oDR.AddLine(dX3D1 + dHorBase, dY3D1 + dPitchHeight, dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dHorBase, dY3D1 + dPitchHeight, dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dHorBase, dY3D1 + dPitchHeight, dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight)
                    End If
                End If
                oDR.AddLine(dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dHorBase + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1)
                    End If
                End If
                oDR.AddLine(dX3D1 + dPitchLine, dY3D1, dX3D1, dY3D1)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dPitchLine, dY3D1, dX3D1, dY3D1)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dPitchLine, dY3D1, dX3D1, dY3D1)
                    End If
                End If
            Else
                ' For other facings the slant is mirrored: it starts at bottom (x + horBase) and
                ' goes up to the top-left at x, so the top edge starts at the anchor.
                oDR.AddLine(dX3D1 + dHorBase, dY3D1, dX3D1, dY3D1 + dPitchHeight)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dHorBase, dY3D1, dX3D1, dY3D1 + dPitchHeight)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dHorBase, dY3D1, dX3D1, dY3D1 + dPitchHeight)
                    End If
                End If
                oDR.AddLine(dX3D1, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1 + dPitchHeight)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1 + dPitchHeight)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1, dY3D1 + dPitchHeight, dX3D1 + dPitchLine, dY3D1 + dPitchHeight)
                    End If
                End If
                oDR.AddLine(dX3D1 + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine + dHorBase, dY3D1)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine + dHorBase, dY3D1)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dPitchLine, dY3D1 + dPitchHeight, dX3D1 + dPitchLine + dHorBase, dY3D1)
                    End If
                End If
                oDR.AddLine(dX3D1 + dPitchLine + dHorBase, dY3D1, dX3D1 + dHorBase, dY3D1)
                If bDaylightOpening = True Then
                    oTempGlass.DOSegments.AddLineSegment(dX3D1 + dPitchLine + dHorBase, dY3D1, dX3D1 + dHorBase, dY3D1)
                Else : If bGlass = True Then
                        oTempGlass.GlassSegments.AddLineSegment(dX3D1 + dPitchLine + dHorBase, dY3D1, dX3D1 + dHorBase, dY3D1)
                    End If
                End If
            End If

            'store the new glass once the daylight opening is done
            If bDaylightOpening And bNeedDefaultOffsets Then
                ' The Glass is added only on the final pass and only when it was newly made, so a
                ' reused glass(0) is never added twice.
                Me.glass.Add(oTempGlass)
            End If
            'create the layer in the layerlist
            Dim oLayer As New LayerContainer(sLayerType)
            oLayer.AddPrime(oDR)
            ' Each layer holds exactly one DrawRegion, and the layer name carries its type.
            oALLayers.Add(oLayer)

            'see if we are at the end of the road
            If bDaylightOpening = True Then bKeepGoing = False

            'increment
            iLayerNum = iLayerNum + 1
        Loop

        'end of return
        Return oReturnLayersAL
    End Function

End Class
