' Draws a diamond-shaped window as a set of nested four-sided outlines, each inset from the frame
' edges by a growing perpendicular distance. DrawMeLayers reads the frame size, start point, side
' offsets and optional pitch offsets by name from m_AL. It then loops once per layer: it works out
' four vertices, adds the four edges to a DrawRegion, and appends that region, wrapped in a
' LayerContainer, to the caller's list. On the glass and daylight-opening passes it also writes
' the edges and their bounding box onto the first Glass in the glass list, creating that list and
' Glass if needed.
Option Explicit On
Imports System.Math
''' <summary>
''' Parametric subclass whose drawing is done entirely in DrawMeLayers; the constructor adds nothing
''' to the base one.
''' </summary>
Public Class Diamond
    Inherits Parametric
    Public Sub New()
        MyBase.New()


    End Sub

    ''' <summary>
    ''' Appends one LayerContainer per pass to oALLayers. The first pass is Outside Frame at offset
    ''' 0, then come Inside Frame detail passes, then Glass at the glass side offset, and last
    ''' Daylight Opening at glass plus daylight offset, after which the loop stops.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALReturn As New System.Collections.ArrayList
        Dim bMasterFirst As Boolean
        ' A new Glass is created and later added only when the list is missing or empty. Otherwise
        ' the first item is reused and overwritten in place, so repeated calls do not grow the
        ' list.
        If glass Is Nothing Then
            glass = New GlassList
            bMasterFirst = True
        ElseIf glass.Count > 0 Then
            bMasterFirst = False
        Else : bMasterFirst = True
        End If
        Dim iLayer As Integer
        Dim bContinue As Boolean
        Dim bGlassDrawn As Boolean
        Dim bDaylightOpeningDrawn As Boolean
        Dim nDiamondOffset As Single
        Dim nGlassSideOffset As Single
        Dim nDaylightOpeningSideOffset As Single
        Dim nFrameHeight As Single
        Dim nFrameWidth As Single
        Dim nYL, nYR, nYT, nYB As Single
        Dim nXL, nXR, nXT, nXB As Single
        Dim nEndXLT, nEndXLB As Single
        Dim nEndYLT, nEndYLB As Single
        Dim nFrameHorizontalPitchOffset As Single
        Dim nFrameVerticalPitchOffset As Single
        Dim nStartX As Single
        Dim nStartY As Single

        ' Unlike the pitch offsets below, these named parameters are read without a Nothing check.
        nFrameWidth = m_AL.Item("Frame Width").f
        nFrameHeight = m_AL.Item("Frame Height").f
        nStartX = m_AL.Item("StartX").f
        nStartY = m_AL.Item("StartY").f


        nGlassSideOffset = m_AL.Item("Glass Side Offset").f
        nDaylightOpeningSideOffset = m_AL.Item("Daylight Opening Side Offset from Glass").f

        nYL = nStartX + nGlassSideOffset
        nYB = nStartY + nGlassSideOffset
        nYR = nStartX + nFrameWidth - nGlassSideOffset
        nYT = nStartY + nFrameHeight - nGlassSideOffset
        nXL = nYL + nDaylightOpeningSideOffset
        nXB = nYB + nDaylightOpeningSideOffset
        nXR = nYR - nDaylightOpeningSideOffset
        nXT = nYT - nDaylightOpeningSideOffset


        ' Pitch offsets are optional and default to 0. That keeps both apex vertices at mid-width
        ' and both side vertices at mid-height.
        If Not m_AL.Item("Frame Horizontal Pitch Offset") Is Nothing Then
            nFrameHorizontalPitchOffset = m_AL.Item("Frame Horizontal Pitch Offset").f
        Else : nFrameHorizontalPitchOffset = 0.0
        End If
        If Not m_AL.Item("Frame Vertical Pitch Offset") Is Nothing Then
            nFrameVerticalPitchOffset = m_AL.Item("Frame Vertical Pitch Offset").f
        Else : nFrameVerticalPitchOffset = 0.0
        End If

        Dim oGlass As WeltaRia.Glass
        If bMasterFirst Then
            oGlass = New WeltaRia.Glass
        Else
            oGlass = glass.Item(0)
        End If
        ' Cleared first so that a Glass reused from an earlier call holds only this call's
        ' outlines.
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()
        iLayer = 0
        bContinue = True
        Dim nLayerOffset As Single
        Dim nDiamondOffsetY As Single
        While bContinue
            Dim strLayerType As String
            If iLayer = 0 Then
                nLayerOffset = 0
                strLayerType = "Outside Frame"
            ElseIf Not IsNothing(m_AL.Item("Additional Detail " & iLayer & " Sill Offset")) Then
                nLayerOffset = m_AL.Item("Additional Detail " & iLayer & " Side Offset").f
                strLayerType = "Inside Frame"
            ElseIf Not bGlassDrawn Then
                nLayerOffset = nGlassSideOffset
                bGlassDrawn = True
                strLayerType = "Glass"
            ElseIf Not bDaylightOpeningDrawn Then
                nLayerOffset = nGlassSideOffset + nDaylightOpeningSideOffset
                bDaylightOpeningDrawn = True
                strLayerType = "Daylight Opening"
            End If

            ' An inset d perpendicular to a diamond edge moves the side vertex along X by
            ' d/sin(atan(H/W)) and the apex along Y by d/sin(atan(W/H)). Example W=200, H=100,
            ' d=10: 10/0.4472 = 22.36 in X and 10/0.8944 = 11.18 in Y.
            If nLayerOffset <> 0 Then
                nDiamondOffsetY = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameWidth / nFrameHeight)))
                nDiamondOffset = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameHeight / nFrameWidth)))
            Else
                nDiamondOffsetY = 0.0
                nDiamondOffset = 0.0
            End If
            Dim nLayerDiagonalLength As Single
            Dim nLayerDiagonalSupressorRight As Single
            Dim nDiagonalLengthChangeX As Single
            Dim nDiagonalLengthChangeY As Single
            Dim nDiamondOffsetYTop, nDiamondOffsetXBottom As Single
            Dim oSL As SegmentList
            Dim nPitchDiffX As Single
            Dim nPitchDiffY As Single
            ' A vertical pitch offset p puts the apexes p from StartX, so the two edges meeting at
            ' each apex have different slopes. The inset moves the left vertex right by
            ' d/sin(atan((H/2)/p)) and the right vertex left by d/sin(atan((H/2)/(W-p))). With
            ' W=200, H=100, p=50, d=10 these are 14.14 and 31.62.
            If nFrameVerticalPitchOffset > 0.0 Then
                nLayerDiagonalLength = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameHeight / 2 / nFrameVerticalPitchOffset)))
                nLayerDiagonalSupressorRight = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameHeight / 2 / (nFrameWidth - nFrameVerticalPitchOffset))))
                nDiagonalLengthChangeY = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameWidth / 2 / (nFrameHeight - nFrameHorizontalPitchOffset))))
                nDiagonalLengthChangeX = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameWidth / 2 / nFrameHorizontalPitchOffset)))
                nDiamondOffsetXBottom = nStartX + nLayerDiagonalLength
                nDiamondOffsetYTop = nStartY + nDiamondOffsetY
            End If
            ' A horizontal pitch offset q puts the side vertices q above StartY. The inset moves
            ' the low-Y apex by d/sin(atan((W/2)/q)) and the high-Y apex by
            ' d/sin(atan((W/2)/(H-q))). When both pitches are positive this block runs second, so
            ' its start point is the one kept.
            If nFrameHorizontalPitchOffset > 0.0 Then
                nDiagonalLengthChangeY = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameWidth / 2 / (nFrameHeight - nFrameHorizontalPitchOffset))))
                nDiagonalLengthChangeX = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameWidth / 2 / nFrameHorizontalPitchOffset)))
                nLayerDiagonalLength = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameHeight / 2 / nFrameVerticalPitchOffset)))
                nLayerDiagonalSupressorRight = nLayerOffset / CSng(System.Math.Sin(System.Math.Atan(nFrameHeight / 2 / (nFrameWidth - nFrameVerticalPitchOffset))))
                nDiamondOffsetXBottom = nStartX + nDiamondOffset
                nDiamondOffsetYTop = nStartY + nDiagonalLengthChangeX
            End If
            ' Without pitch, the start point is the inset side vertex X and apex Y from the
            ' symmetric offsets above.
            If nFrameVerticalPitchOffset <= 0.0 And nFrameHorizontalPitchOffset <= 0.0 Then
                nDiamondOffsetXBottom = nStartX + nDiamondOffset
                nDiamondOffsetYTop = nStartY + nDiamondOffsetY
            End If
            ' These sizes are provisional. On glass and daylight passes, the bounding box measured
            ' from the segments further down overwrites them.
            Dim nAreaWidth, nDaylightOpeningSideCorrection As Single
            nAreaWidth = nFrameHeight
            nDaylightOpeningSideCorrection = (nFrameHeight / 2 - nLayerOffset) * System.Math.Tan(0.5235987755982988)
            Dim eBrushStyle As DorroTo.RenderControl.Primes.PrimeFill
            If bDaylightOpeningDrawn Then
                eBrushStyle = DorroTo.RenderControl.Primes.PrimeFill.DaylightOpeningDiamond
            Else
                eBrushStyle = DorroTo.RenderControl.Primes.PrimeFill.Window
            End If
            Dim oDR As New DorroTo.RenderControl.Primes.DrawRegion(eBrushStyle)

            ' Daylight opening is tested first because bGlassDrawn stays True on the daylight
            ' pass; the same order is used wherever the two are told apart.
            If bDaylightOpeningDrawn Then
                oGlass.DOStartX = nDiamondOffsetXBottom
                oGlass.DOStartY = nDiamondOffsetYTop
                oGlass.DOWidth = nAreaWidth + 2 * nDaylightOpeningSideCorrection
                oGlass.DOHeight = nFrameHeight - (nLayerOffset * 2)
            ElseIf bGlassDrawn Then
                oGlass.StartX = nDiamondOffsetXBottom
                oGlass.StartY = nDiamondOffsetYTop
                oGlass.Width = nAreaWidth + 2 * nDaylightOpeningSideCorrection
                oGlass.Height = nFrameHeight - (nLayerOffset * 2)
            End If

            ' First vertex: the low-Y apex. Its X is the inset span W-L-R scaled by p/W, then
            ' shifted by L. With the numbers above that gives StartX+14.14+50*154.24/200 =
            ' StartX+52.70.
            If nFrameVerticalPitchOffset > 0.0 Then
                nEndXLT = nStartX + nLayerDiagonalLength + nFrameVerticalPitchOffset * (nFrameWidth - nLayerDiagonalLength - nLayerDiagonalSupressorRight) / nFrameWidth
            Else : nEndXLT = nStartX + (nFrameWidth / 2)
            End If
            If nFrameHorizontalPitchOffset > 0.0 Then
                nEndYLT = nStartY + nDiagonalLengthChangeX
            ElseIf nFrameVerticalPitchOffset > 0.0 Then
                ' nPitchDiffX/p equals (W-L-R)/W, so the apex moves toward mid-height by the same
                ' ratio that shrank the width. With ratio 0.7712 it lands at StartY+50-38.56 =
                ' StartY+11.44.
                nPitchDiffX = nFrameVerticalPitchOffset * (nFrameWidth - nLayerDiagonalLength - nLayerDiagonalSupressorRight) / nFrameWidth
                nEndYLT = nStartY + (nFrameHeight / 2) - ((nFrameHeight / 2) * nPitchDiffX / nFrameVerticalPitchOffset)
            Else
                nEndYLT = nStartY + nDiamondOffsetY
            End If
            ' Second vertex: the left side vertex.
            If nFrameVerticalPitchOffset > 0.0 Then
                nEndXLB = nStartX + nLayerDiagonalLength
            Else : nEndXLB = nStartX + nDiamondOffset
            End If
            If nFrameHorizontalPitchOffset > 0.0 Then
                ' nPitchDiffY/q equals (H-CX-CY)/H, the ratio by which the inset shrinks the
                ' height. It scales both the side vertex's distance from mid-width and its height
                ' above the low-Y apex.
                nPitchDiffY = nFrameHorizontalPitchOffset * (nFrameHeight - nDiagonalLengthChangeX - nDiagonalLengthChangeY) / nFrameHeight
                nEndXLB = nStartX + (nFrameWidth / 2) - ((nFrameWidth / 2) * nPitchDiffY / nFrameHorizontalPitchOffset)
                nEndYLB = nStartY + nDiagonalLengthChangeX + nPitchDiffY
            Else : nEndYLB = nStartY + (nFrameHeight / 2)
            End If
            ' Each edge goes into the drawn region and, on glass or daylight passes, into the
            ' matching segment list. The end of one edge becomes the start of the next.
            oDR.AddLine(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            End If
            nEndXLT = nEndXLB
            nEndYLT = nEndYLB
            ' Third vertex: the high-Y apex, mirrored from the first about mid-height.
            If nFrameVerticalPitchOffset > 0.0 Then
                nEndXLB = nStartX + nLayerDiagonalLength + nFrameVerticalPitchOffset * (nFrameWidth - nLayerDiagonalLength - nLayerDiagonalSupressorRight) / nFrameWidth
            Else : nEndXLB = nStartX + (nFrameWidth / 2)
            End If
            If nFrameHorizontalPitchOffset > 0.0 Then
                nEndYLB = nStartY + nFrameHeight - nDiagonalLengthChangeY
            ElseIf nFrameVerticalPitchOffset > 0.0 Then
                nEndYLB = nStartY + (nFrameHeight / 2) + ((nFrameHeight / 2) * nPitchDiffX / nFrameVerticalPitchOffset)
            Else : nEndYLB = nStartY + nFrameHeight - nDiamondOffsetY
            End If
            oDR.AddLine(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            End If
            nEndXLT = nEndXLB
            nEndYLT = nEndYLB
            ' Fourth vertex: the right side vertex, mirrored from the second.
            If nFrameVerticalPitchOffset > 0.0 Then
                nEndXLB = nStartX + nFrameWidth - nLayerDiagonalSupressorRight
            Else : nEndXLB = nStartX + nFrameWidth - nDiamondOffset
            End If
            If nFrameHorizontalPitchOffset > 0.0 Then
                nEndXLB = nStartX + (nFrameWidth / 2) + ((nFrameWidth / 2) * nPitchDiffY / nFrameHorizontalPitchOffset)
                nEndYLB = nStartY + nDiagonalLengthChangeX + nPitchDiffY
            Else : nEndYLB = nStartY + (nFrameHeight / 2)
            End If
            oDR.AddLine(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            End If
            nEndXLT = nEndXLB
            nEndYLT = nEndYLB
            ' The last edge ends at the first vertex, recomputed with the same formulas, so the
            ' outline closes.
            If nFrameVerticalPitchOffset > 0.0 Then
                nEndXLB = nStartX + nLayerDiagonalLength + nFrameVerticalPitchOffset * (nFrameWidth - nLayerDiagonalLength - nLayerDiagonalSupressorRight) / nFrameWidth
            Else : nEndXLB = nStartX + (nFrameWidth / 2)
            End If
            If nFrameHorizontalPitchOffset > 0.0 Then
                nEndYLB = nStartY + nDiagonalLengthChangeX
            ElseIf nFrameVerticalPitchOffset > 0.0 Then
                nEndYLB = nStartY + (nFrameHeight / 2) - ((nFrameHeight / 2) * nPitchDiffX / nFrameVerticalPitchOffset)
            Else : nEndYLB = nStartY + nDiamondOffsetY
            End If
            oDR.AddLine(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddLineSegment(nEndXLT, nEndYLT, nEndXLB, nEndYLB)
            End If
            ' oSL stays Nothing on frame passes, so no bounding box is taken for them.
            oSL = Nothing
            If bDaylightOpeningDrawn Then
                oSL = oGlass.DOSegments
            ElseIf bGlassDrawn Then
                oSL = oGlass.GlassSegments
            End If
            If Not IsNothing(oSL) Then
                ' The edges form a closed loop, so every vertex starts one segment and ends
                ' another. Taking minima from start points and maxima from end points therefore
                ' covers all four vertices. Example W=H=100, d=10, start (0,0): vertices
                ' (50,14.14), (14.14,50), (50,85.86), (85.86,50) give left and bottom 14.14, and
                ' width and height 71.72.
                Dim nLeft As Single = 999
                Dim nBottom As Single = 999
                Dim nTop As Single = -999
                Dim nRight As Single = -999
                Dim oGS As ISegment
                Dim oLS As LineSegment
                Dim nWidth, nHeight As Single
                For Each oGS In oSL
                    If oGS.SegmentType = SegmentTypes.Line Then
                        oLS = oGS
                        If oLS.StartX < nLeft Then nLeft = oLS.StartX
                        If oLS.StartY < nBottom Then nBottom = oLS.StartY
                    End If
                    If oGS.SegmentType = SegmentTypes.Line Then
                        oLS = oGS
                        If oLS.EndX > nRight Then nRight = oLS.EndX
                        If oLS.EndY > nTop Then nTop = oLS.EndY
                    End If
                Next
                nWidth = nRight - nLeft
                nHeight = nTop - nBottom
                If bDaylightOpeningDrawn Then
                    oGlass.DOStartX = nLeft
                    oGlass.DOStartY = nBottom
                    oGlass.DOWidth = nWidth
                    oGlass.DOHeight = nHeight
                ElseIf bGlassDrawn Then
                    oGlass.StartX = nLeft
                    oGlass.StartY = nBottom
                    oGlass.Width = nWidth
                    oGlass.Height = nHeight
                End If
            End If
            ' A new Glass joins the list on the daylight pass, when both its glass and daylight
            ' fields are set. A reused Glass is already in the list.
            If bDaylightOpeningDrawn And bMasterFirst Then glass.Add(oGlass)

            ' The container is named by the layer type, so consumers can tell the passes apart.
            Dim lc As New DorroTo.RenderControl.Primes.LayerContainer(strLayerType)
            lc.AddPrime(oDR)

            oALLayers.Add(lc)
            ' Ending after the daylight opening caps the loop; every pass before it increments
            ' iLayer, so each index is examined once.
            If bDaylightOpeningDrawn Then bContinue = False
            iLayer += 1
        End While

        Return oALReturn
    End Function
End Class
