' Draws a double-hung window whose head is a circular-arc eyebrow, as outline layers for the outer
' frame, any numbered additional details, the glass and the daylight opening. DrawMeLayers reads
' every dimension from the inherited m_AL parameter table. It then runs one pass per region,
' insetting the same arc-and-legs outline by that region's head, side and sill offsets. The glass
' and daylight-opening passes also fill the two Glass objects in the inherited glass list: a plain
' rectangle for the lower sash and an arched shape for the upper one. A final chevron marks the
' operation type, using the geometry left by the last pass.
Imports System.Drawing
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

''' <summary>
''' A custom Parametric
''' </summary>
Public Class DoubleHungEyebrow
    Inherits Parametric

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Appends one LayerContainer per region to the caller's oALLayers, in the order outside frame,
    ''' additional details, glass, daylight opening, then an optional Operation layer.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oALLayers2 As New ArrayList
        Dim oLayer As LayerContainer
        Dim oDR As DrawRegion
        Dim dAngle1 As Double
        Dim dAngle2 As Double
        Dim dRatio As Double
        Dim dWidthAtHeight As Double
        Dim dX As Double
        Dim dY As Double
        Dim fEyebrowRadius As Double
        Dim fAdditionalHeadOffset As Single
        Dim iPrimesInRegion As Integer
        Dim fGlassLowerSillOffset(1), fGlassLowerSideOffset(1), fGlassLowerHeadOffset(1) As Single
        Dim fDOLowerSillOffsetFromGlass(1), fDOLowerSideOffsetFromGlass(1), fDOLowerHeadOffsetFromGlass(1) As Single

        Dim bDrawAnotherEntity As Boolean = True
        Dim bDrawGlassFirst As Boolean = False
        Dim bDrawingDO As Boolean = False
        Dim oGlass(1) As Glass
        Dim fOutsideStartX As Double
        Dim fOutsideStartY As Double
        Dim fAdditionalSillOffset As Single
        Dim fAdditionalSideOffset As Single
        Dim sLayerLabel As String
        Dim dTotalFrameHeight As Double
        Dim fGlassProp As Single
        Dim sPropBUFType As String
        Dim fOperationPtX() As Single
        Dim fOperationPtY() As Single
        Dim sOperation As String
        Dim oLayer2 As LayerContainer
        Dim bBuildGlassSegments As Boolean
        Dim dTotalFrameWidth As Double
        Dim dSillToFlatHeadHeight As Double
        Dim cGlassSeg As LineSegment
        Dim enumFillType As PrimeFill


        ''''''''''''''''''''''''''''''''''''''
        ' Set up the glass object if needed
        ''''''''''''''''''''''''''''''''''''''
        If glass Is Nothing Then
            glass = New GlassList '' add the glass object to master to pass back to calling app

            ' A missing or empty list means new Glass objects are created and appended after the
            ' daylight-opening pass; a list that already holds items is reused, and its first two
            ' items are rewritten in place.
            bBuildGlassSegments = True
        Else
            If glass.Count > 0 Then
                bBuildGlassSegments = False
            Else
                bBuildGlassSegments = True
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        'A Brief Word on ACS
        '------------------------------------------------
        'NE at TOP ::: + + ::: NW at TOP
        '              --
        'SE at BTM ::: + - ::: SW at BTM
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        dTotalFrameWidth = m_AL.Item("Frame Width").f
        dTotalFrameHeight = m_AL.Item("Frame Height").f
        fEyebrowRadius = m_AL.Item("Frame Radius").f
        ' The arc centre sits this far below StartY, so the top of the arc (centre plus radius)
        ' lands at StartY + Frame Height; with radius 25 and height 15 the centre is 10 below the
        ' sill.
        dSillToFlatHeadHeight = fEyebrowRadius - dTotalFrameHeight
        fOutsideStartX = m_AL.Item("StartX").f
        fOutsideStartY = m_AL.Item("StartY").f
        fGlassProp = m_AL.Item("Proportion").f
        sPropBUFType = m_AL.Item("Proportion Type").sB

        ' Index 0 holds the lower sash values and index 1 the upper sash values, for the glass and
        ' daylight-opening arrays alike.
        fGlassLowerSillOffset(0) = m_AL.Item("Glass Lower Sill Offset").f
        fGlassLowerSideOffset(0) = m_AL.Item("Glass Lower Side Offset").f
        fGlassLowerHeadOffset(0) = m_AL.Item("Glass Lower Head Offset").f
        fGlassLowerSillOffset(1) = m_AL.Item("Glass Upper Sill Offset").f
        fGlassLowerSideOffset(1) = m_AL.Item("Glass Upper Side Offset").f
        fGlassLowerHeadOffset(1) = m_AL.Item("Glass Upper Head Offset").f

        fDOLowerSillOffsetFromGlass(0) = m_AL.Item("Daylight Opening Lower Sill Offset from Glass").f
        fDOLowerSideOffsetFromGlass(0) = m_AL.Item("Daylight Opening Lower Side Offset from Glass").f
        fDOLowerHeadOffsetFromGlass(0) = m_AL.Item("Daylight Opening Lower Head Offset from Glass").f
        fDOLowerSillOffsetFromGlass(1) = m_AL.Item("Daylight Opening Upper Sill Offset from Glass").f
        fDOLowerSideOffsetFromGlass(1) = m_AL.Item("Daylight Opening Upper Side Offset from Glass").f
        fDOLowerHeadOffsetFromGlass(1) = m_AL.Item("Daylight Opening Upper Head Offset from Glass").f

        If bBuildGlassSegments Then
            oGlass(1) = New Glass
            oGlass(0) = New Glass
        Else
            oGlass(1) = glass.Item(1)
            oGlass(0) = glass.Item(0)
        End If

        ' Both Glass objects are emptied before drawing so that reused ones do not accumulate
        ' segments from earlier calls.
        oGlass(1).oPC.ClearPrimes()

        oGlass(1).GlassSegments.Clear()
        oGlass(1).DOSegments.Clear()

        oGlass(0).oPC.ClearPrimes()
        oGlass(0).GlassSegments.Clear()
        oGlass(0).DOSegments.Clear()

        ' Counts finished passes: 0 selects the outside frame, and 1 upward number the Additional
        ' Detail entries.
        iPrimesInRegion = 0

        ' Loop to draw multiple DH Units
        Do While bDrawAnotherEntity

            ' Draw the outside frame rectangle (some segments) ****** FOR NOW
            If iPrimesInRegion = 0 Then
                ' The outside frame uses the full frame outline with no inset.
                fAdditionalSillOffset = 0.0
                fAdditionalSillOffset = 0.0
                fAdditionalHeadOffset = 0.0

            ElseIf Not IsNothing(m_AL.Item("Additional Detail " & iPrimesInRegion & " Sill Offset")) Then
                ' Details are looked up by consecutive number from 1, so the first number with no
                ' Sill Offset entry moves on to the glass pass.
                fAdditionalSillOffset = m_AL.Item("Additional Detail " & iPrimesInRegion & " Sill Offset").f
                fAdditionalSideOffset = m_AL.Item("Additional Detail " & iPrimesInRegion & " Side Offset").f
                fAdditionalHeadOffset = m_AL.Item("Additional Detail " & iPrimesInRegion & " Head Offset").f

            ElseIf Not bDrawGlassFirst Then
                ' Glass pass: inset by the upper sash glass offsets; the flag makes the next
                ' unmatched pass draw the daylight opening.
                fAdditionalSillOffset = fGlassLowerSillOffset(1)
                fAdditionalSideOffset = fGlassLowerSideOffset(1)
                fAdditionalHeadOffset = fGlassLowerHeadOffset(1)
                bDrawGlassFirst = True
            Else
                ' Daylight-opening pass: glass offsets plus the offsets from glass, so this
                ' outline sits inside the glass outline.
                fAdditionalSillOffset = fGlassLowerSillOffset(1) + fDOLowerSillOffsetFromGlass(1)
                fAdditionalSideOffset = fGlassLowerSideOffset(1) + fDOLowerSideOffsetFromGlass(1)
                fAdditionalHeadOffset = fGlassLowerHeadOffset(1) + fDOLowerHeadOffsetFromGlass(1)
                bDrawingDO = True
            End If

            If bDrawingDO Then
                ' Only daylight openings are hatched; frame, details and glass stay unfilled
                ' outlines.
                enumFillType = PrimeFill.HatchPattern
            Else
                enumFillType = PrimeFill.None
            End If

            oDR = New DrawRegion(enumFillType)

            '''''''''''''''''''''''''''''''''''''''
            'Build the head of the door configuration with sloped points
            '''''''''''''''''''''''''''''''''''''''

            dRatio = (fEyebrowRadius - fAdditionalHeadOffset) ^ 2 - (dTotalFrameWidth / 2.0 - fAdditionalSideOffset) ^ 2

            ' dRatio becomes the height of the straight side legs above dY: the height where the
            ' shrunk arc crosses the inset side, from Pythagoras about the centre, less the centre
            ' depth and sill offset. Width 40, height 15, radius 25, no offsets: sqrt(625 - 400) =
            ' 15, minus 10 gives legs 5 tall.
            dRatio = System.Math.Sqrt(dRatio) - dSillToFlatHeadHeight - fAdditionalSillOffset

            ' Positive legs mean the arc reaches the inset sides, so the region spans the full
            ' inset width. Otherwise the arc meets the sill line first; a negative value under the
            ' square root gives NaN, which also fails this test.
            If dRatio > 0 Then

                dWidthAtHeight = dTotalFrameWidth - 2 * fAdditionalSideOffset

            Else

                ' Chord of the arc at the sill line; for width 40, height 5, radius 25 the centre
                ' is 20 below, giving 2 * sqrt(625 - 400) = 30.
                dWidthAtHeight = 2 * System.Math.Sqrt((fEyebrowRadius - fAdditionalHeadOffset) ^ 2 - (dSillToFlatHeadHeight + fAdditionalSillOffset) ^ 2)

            End If

            ' Centres the region horizontally in the frame, with dX as its left edge and dY as its
            ' sill.
            dX = fOutsideStartX + dTotalFrameWidth / 2 - dWidthAtHeight / 2
            dY = fOutsideStartY + fAdditionalSillOffset

            If dRatio > 0 Then
                ' Angle from the centre to the top of the right-hand leg, measured from the +X
                ' axis; in the 40 by 15 example acos(20 / 25) is about 0.64 rad.
                dAngle1 = System.Math.Acos((dTotalFrameWidth / 2.0 - fAdditionalSideOffset) / (fEyebrowRadius - fAdditionalHeadOffset))
            Else
                ' Angle where the arc meets the sill line when there are no legs; asin(20 / 25) is
                ' about 0.93 rad in the 40 by 5 example.
                dAngle1 = System.Math.Asin((dSillToFlatHeadHeight + fAdditionalSillOffset) / (fEyebrowRadius - fAdditionalHeadOffset))
            End If

            ' Mirror of dAngle1 about the vertical through the centre, so the sweep dAngle2 -
            ' dAngle1 is symmetric and passes over the top.
            dAngle2 = Math.PI - dAngle1

            If bDrawingDO Then

                'build the daylight opening segments and offset for the glass first
                oGlass(0).DOStartX = fOutsideStartX + fGlassLowerSideOffset(0) + fDOLowerSideOffsetFromGlass(0)
                ' The lower daylight opening is a rectangle inside the lower glass, inset by the
                ' lower glass and daylight-opening offsets; its height is the proportion less its
                ' own sill and head offsets.
                oGlass(0).DOStartY = fOutsideStartY + fGlassLowerSillOffset(0) + fDOLowerSillOffsetFromGlass(0)
                oGlass(0).DOWidth = dTotalFrameWidth - (2 * fGlassLowerSideOffset(0)) - (2 * fDOLowerSideOffsetFromGlass(0))
                oGlass(0).DOHeight = fGlassProp - fDOLowerSillOffsetFromGlass(0) - fDOLowerHeadOffsetFromGlass(0)

                oGlass(0).DOSegments.AddLineSegment(oGlass(0).DOStartX, oGlass(0).DOStartY, oGlass(0).DOStartX, oGlass(0).DOStartY + oGlass(0).DOHeight)
                oGlass(0).DOSegments.AddLineSegment(oGlass(0).DOStartX, oGlass(0).DOStartY + oGlass(0).DOHeight, oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY + oGlass(0).DOHeight)
                oGlass(0).DOSegments.AddLineSegment(oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY + oGlass(0).DOHeight, oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY)
                oGlass(0).DOSegments.AddLineSegment(oGlass(0).DOStartX + oGlass(0).DOWidth, oGlass(0).DOStartY, oGlass(0).DOStartX, oGlass(0).DOStartY)

                oGlass(1).DOStartX = dX
                ' Puts the upper opening's bottom at the upper glass bottom plus the upper
                ' daylight-opening sill offset; adding the lower head offset back cancels the one
                ' subtracted from the lower opening's height.
                oGlass(1).DOStartY = oGlass(0).DOStartY + oGlass(0).DOHeight + fGlassLowerHeadOffset(0) + fGlassLowerSillOffset(1) + fDOLowerHeadOffsetFromGlass(0) + fDOLowerSillOffsetFromGlass(1)
                oGlass(1).DOWidth = dWidthAtHeight
                oGlass(1).DOHeight = dTotalFrameHeight - fGlassLowerSillOffset(0) - fGlassProp - fGlassLowerHeadOffset(0) - fGlassLowerSillOffset(1) - fGlassLowerHeadOffset(1) - fDOLowerSillOffsetFromGlass(1) - fDOLowerHeadOffsetFromGlass(1)

            ElseIf bDrawGlassFirst Then
                'build the glass segments and offset for the sash
                oGlass(0).StartX = fOutsideStartX + fGlassLowerSideOffset(0)
                ' The lower glass is a rectangle inset by the lower glass offsets, with the
                ' Proportion value as its height.
                oGlass(0).StartY = fOutsideStartY + fGlassLowerSillOffset(0)
                oGlass(0).Width = dTotalFrameWidth - (2 * fGlassLowerSideOffset(0))
                oGlass(0).Height = fGlassProp

                oGlass(0).GlassSegments.AddLineSegment(oGlass(0).StartX, oGlass(0).StartY, oGlass(0).StartX, oGlass(0).StartY + oGlass(0).Height)
                oGlass(0).GlassSegments.AddLineSegment(oGlass(0).StartX, oGlass(0).StartY + oGlass(0).Height, oGlass(0).StartX + oGlass(0).Width, oGlass(0).StartY + oGlass(0).Height)
                oGlass(0).GlassSegments.AddLineSegment(oGlass(0).StartX + oGlass(0).Width, oGlass(0).StartY + oGlass(0).Height, oGlass(0).StartX + oGlass(0).Width, oGlass(0).StartY)
                oGlass(0).GlassSegments.AddLineSegment(oGlass(0).StartX + oGlass(0).Width, oGlass(0).StartY, oGlass(0).StartX, oGlass(0).StartY)

                oGlass(1).StartX = dX
                ' The upper glass starts above the lower glass, separated by the lower head and
                ' upper sill offsets; its height is what the frame height leaves after the lower
                ' height and both sashes' offsets.
                oGlass(1).StartY = oGlass(0).StartY + oGlass(0).Height + fGlassLowerHeadOffset(0) + fGlassLowerSillOffset(1)
                oGlass(1).Width = dWidthAtHeight
                oGlass(1).Height = dTotalFrameHeight - fGlassLowerSillOffset(0) - fGlassProp - fGlassLowerHeadOffset(0) - fGlassLowerSillOffset(1) - fGlassLowerHeadOffset(1)
            End If

            ' Build an Arc if this is not friendly to do a flat top
            If dRatio > 0 Then
                ' Sill
                If bDrawingDO Then
                    ' For glass and daylight opening the left side starts at the upper sash bottom
                    ' rather than dY, since the lower sash occupies the space below.
                    oDR.AddLine(dX, oGlass(1).DOStartY, dX, dY + dRatio)
                    oGlass(1).DOSegments.AddLineSegment(dX, oGlass(1).DOStartY, dX, dY + dRatio)

                ElseIf bDrawGlassFirst Then
                    oDR.AddLine(dX, oGlass(1).StartY, dX, dY + dRatio)
                    oGlass(1).GlassSegments.AddLineSegment(dX, oGlass(1).StartY, dX, dY + dRatio)
                Else
                    oDR.AddLine(dX, dY, dX, dY + dRatio)
                End If
            End If

            ' Draw the first arc 
            oDR.AddArc(fOutsideStartX + (dTotalFrameWidth / 2.0), fOutsideStartY - dSillToFlatHeadHeight, fEyebrowRadius - fAdditionalHeadOffset, dAngle1, dAngle2 - dAngle1)

            If bDrawingDO Then

                ' The same arc is stored on the upper Glass as a radius segment, so its stored
                ' outline matches the drawn region.
                oGlass(1).DOSegments.AddRadiusSegment(fEyebrowRadius - fAdditionalHeadOffset, fOutsideStartX + (dTotalFrameWidth / 2.0), fOutsideStartY - dSillToFlatHeadHeight, dAngle1, dAngle2 - dAngle1)

            ElseIf bDrawGlassFirst Then

                oGlass(1).GlassSegments.AddRadiusSegment(fEyebrowRadius - fAdditionalHeadOffset, fOutsideStartX + (dTotalFrameWidth / 2.0), fOutsideStartY - dSillToFlatHeadHeight, dAngle1, dAngle2 - dAngle1)
            End If

            If dRatio > 0 Then
                If bDrawingDO Then
                    ' Right side, mirroring the left side down to the same bottom height.
                    oDR.AddLine(dX + dWidthAtHeight, dY + dRatio, dX + dWidthAtHeight, oGlass(1).DOStartY)
                    oGlass(1).DOSegments.AddLineSegment(dX + dWidthAtHeight, dY + dRatio, dX + dWidthAtHeight, oGlass(1).DOStartY)

                ElseIf bDrawGlassFirst Then
                    oDR.AddLine(dX + dWidthAtHeight, dY + dRatio, dX + dWidthAtHeight, oGlass(1).StartY)
                    oGlass(1).GlassSegments.AddLineSegment(dX + dWidthAtHeight, dY + dRatio, dX + dWidthAtHeight, oGlass(1).StartY)
                Else
                    oDR.AddLine(dX + dWidthAtHeight, dY + dRatio, dX + dWidthAtHeight, dY)
                End If
            End If

            If bDrawingDO Then
                ' Closing bottom edge, drawn even without legs, where it is the chord; it lies at
                ' the upper sash bottom for glass and daylight opening, otherwise at dY.
                oDR.AddLine(dX + dWidthAtHeight, oGlass(1).DOStartY, dX, oGlass(1).DOStartY)
                oGlass(1).DOSegments.AddLineSegment(dX + dWidthAtHeight, oGlass(1).DOStartY, dX, oGlass(1).DOStartY)
            ElseIf bDrawGlassFirst Then

                oDR.AddLine(dX + dWidthAtHeight, oGlass(1).StartY, dX, oGlass(1).StartY)
                oGlass(1).GlassSegments.AddLineSegment(dX + dWidthAtHeight, oGlass(1).StartY, dX, oGlass(1).StartY)
            Else
                oDR.AddLine(dX + dWidthAtHeight, dY, dX, dY)
            End If

            ' Create a layer to place in the primesContainer
            If iPrimesInRegion = 0 Then
                ' The frame is always pass 0; a detail pass is any pass before the glass flag is
                ' set.
                sLayerLabel = "Outside Frame"
            ElseIf bDrawGlassFirst Then
                If bDrawingDO Then
                    sLayerLabel = "Daylight Opening"
                Else
                    sLayerLabel = "Glass"
                End If
            Else 'if not drawing glass yet, then draw the additional details segment (rails or muntins)
                sLayerLabel = "Additional Detail"
            End If

            oLayer = New LayerContainer(sLayerLabel)

            ' The layer goes into the caller's list now; the glass and daylight-opening passes
            ' still add a second prime to it below.
            oLayer.AddPrime(oDR)
            oALLayers.Add(oLayer)


            If bDrawingDO Then
                ' The lower opening is rebuilt from its stored segments as a second hatched region
                ' on the same layer, so one layer shows both openings.
                oDR = New DrawRegion(PrimeFill.HatchPattern)
                For Each cGlassSeg In oGlass(0).DOSegments
                    oDR.AddLine(cGlassSeg.StartX, cGlassSeg.StartY, cGlassSeg.EndX, cGlassSeg.EndY)
                Next
                oLayer.AddPrime(oDR)

            ElseIf bDrawGlassFirst Then

                '' add an extra layer with no fill to show the glass lite which looks better
                'cant add the glass segments on the glass layer
                oDR = New DrawRegion(PrimeFill.None)
                ' Copies the lower glass rectangle into its own unfilled region alongside the
                ' upper glass outline.
                For Each cGlassSeg In oGlass(0).GlassSegments
                    oDR.AddLine(cGlassSeg.StartX, cGlassSeg.StartY, cGlassSeg.EndX, cGlassSeg.EndY)
                Next
                oLayer.AddPrime(oDR)

            End If

            ' Moves to the next detail number, or on to glass and daylight opening once details
            ' run out.
            iPrimesInRegion += 1

            If bDrawingDO Then
                ' The daylight opening is the last pass; new Glass objects are added only here,
                ' once both are complete, lower sash first to match the order the reuse branch
                ' reads them.
                bDrawAnotherEntity = False
                oDR = New DrawRegion(PrimeFill.HatchPattern)

                If bBuildGlassSegments Then
                    glass.Add(oGlass(0))
                    glass.Add(oGlass(1))
                End If

            End If

        Loop

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Finally Place a Parametric Operation Marker
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If Not m_AL.Item("Operation") Is Nothing Then
            ' Without an Operation entry sOperation stays Nothing, and InStr then returns 0 for
            ' every letter test.
            sOperation = m_AL.Item("Operation").sB
        End If

        ' Three points make a two-segment chevron. The arrays start at zero, which the check below
        ' relies on when no letter matches. dX, dY, dWidthAtHeight and dRatio still hold the
        ' daylight-opening values, so the marker sits on that outline.
        ReDim fOperationPtX(2)
        ReDim fOperationPtY(2)

        ' Letters are tested in the order L, R, A, H, so the first one found decides the marker.
        If InStr(sOperation, "L") > 0 Then
            'Fixed in X
            fOperationPtX(0) = dX + dWidthAtHeight
            fOperationPtY(0) = dY

            fOperationPtX(1) = dX
            fOperationPtY(1) = dY + dRatio / 2.0

            fOperationPtX(2) = dX + dWidthAtHeight
            fOperationPtY(2) = dY + dRatio

        ElseIf InStr(sOperation, "R") > 0 Then
            'Fixed in X
            fOperationPtX(0) = dX
            ' Mirror of the L marker: apex on the right edge, arms to the left edge.
            fOperationPtY(0) = dY

            fOperationPtX(1) = dX + dWidthAtHeight
            fOperationPtY(1) = dY + dRatio / 2.0

            fOperationPtX(2) = dX
            fOperationPtY(2) = dY + dRatio

        ElseIf InStr(sOperation, "A") > 0 Then

            'Fixed in Y
            fOperationPtX(0) = dX
            ' Arms from both bottom corners to an apex at the top centre, at the frame top less
            ' the last pass's head offset.
            fOperationPtY(0) = dY
            fOperationPtX(1) = dX + dWidthAtHeight / 2.0
            fOperationPtY(1) = fOutsideStartY + dTotalFrameHeight - fAdditionalHeadOffset
            fOperationPtX(2) = dX + dWidthAtHeight
            fOperationPtY(2) = dY

        ElseIf InStr(sOperation, "H") > 0 Then
            'Impose an arrow for Head Hinged Windows
        End If

        ' The Operation layer is added only when the first X is positive, which skips it when no
        ' letter matched and also when that point lies at or left of X zero.
        If fOperationPtX(0) > 0 Then
            oLayer2 = New LayerContainer("Operation")
            ' Both segments share the apex, drawn in white on their own layer after all region
            ' layers.
            oLayer2.AddPrime(New DrawLine(fOperationPtX(0), fOperationPtY(0), fOperationPtX(1), fOperationPtY(1), 0, Color.White, 1))
            oLayer2.AddPrime(New DrawLine(fOperationPtX(1), fOperationPtY(1), fOperationPtX(2), fOperationPtY(2), 0, Color.White, 1))
            oALLayers.Add(oLayer2)
        End If

        Return oALLayers2

    End Function


End Class
