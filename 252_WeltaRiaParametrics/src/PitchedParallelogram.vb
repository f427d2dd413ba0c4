' Builds the outlines of a pitched parallelogram opening (sloped top and bottom) as a series of
' nested drawing layers. The layers run from the outside frame inward through any additional
' details, then the glass, and finally the daylight opening. DrawMeLayers reads dimensions and
' offsets from m_AL and shrinks the frame by each layer's offsets while keeping the slope. It
' appends one LayerContainer per outline to the caller's list. The glass and daylight-opening
' outlines are also recorded as bounding values and line segments on the first Glass in the glass
' list, which is created and added when that list is empty or unset.
Imports System.Math
Imports ZALDETIA.Services
Imports ZALDETIA.Services.External
Imports ZALDETIA.Services.External.AutoCAD
Imports DorroTo.RenderControl
Imports ZALDETIA.ClassLibrary.FacilityParameters

Public Class PitchedParallelogram

    Inherits Parametric

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Adds each layer to oALLayers, which is the real output, in order from outermost to
    ''' innermost, with the daylight opening last.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As ArrayList
        ' this functions starts the iteration

        Dim i As Integer
        Dim dblSillOffset As Single
        Dim dblSideOffset As Single
        Dim dblHeadOffset As Single

        '3/18/05 - multiple glass 4.2
        Dim DOPrime As Boolean
        Dim GlassPrime As Boolean

        Dim dblFrameH As Single
        Dim dblFrameW As Single

        '3/20/05
        Dim dblPitchOffset As Single

        Dim dblStartX As Single
        Dim dblStartY As Single

        Dim dblSecOffsetDO As Single
        Dim dblSideOffsetDO As Single
        Dim dblHeadOffsetDO As Single

        '3/4/05 - multiple glass 4.1
        Dim blnCreateNewGlass As Boolean
        Dim oGlass As Glass

        ' Nothing is ever added to this list, so the returned ArrayList is empty; callers read the
        ' layers from oALLayers.
        Dim ALTemp As New ArrayList

        '3/4/05 - multiple glass 4.1
        If glass Is Nothing Then
            glass = New GlassList
            blnCreateNewGlass = True
        ElseIf glass.Count > 0 Then
            blnCreateNewGlass = False
        Else
            blnCreateNewGlass = True
        End If

        'Multiple glass 4 - added framewidth as a param
        dblFrameW = m_AL("Frame Width").f

        '3/4/05 - multiple glass 4.1
        dblFrameH = m_AL("Frame Height").f

        '3/20/05
        dblPitchOffset = m_AL("Frame Pitch Offset").f
        ' Despite the name, this holds the rise-over-run ratio; Atan turns it into the slope angle
        ' in radians. Example: a pitch offset of 6 on a width of 48 gives 0.125, about 0.1244 rad,
        ' and Tan of that angle gives 0.125 back.
        Dim dblAngleDeg As Double = dblPitchOffset / dblFrameW
        Dim dblAngleRad As Double = Math.Atan(dblAngleDeg)

        ' Only the exact value "Left" selects the outline that rises to the right; any other value
        ' draws the one that falls to the right.
        Dim sHand As String = m_AL("Facing").sB

        'start x/y 5/16/05
        dblStartX = m_AL("StartX").f
        dblStartY = m_AL("StartY").f

        dblSillOffset = m_AL("Glass Sill Offset").f
        dblSideOffset = m_AL("Glass Side Offset").f
        dblHeadOffset = m_AL("Glass Head Offset").f
        dblSecOffsetDO = m_AL("Daylight Opening Sill Offset from Glass").f
        dblSideOffsetDO = m_AL("Daylight Opening Side Offset from Glass").f
        dblHeadOffsetDO = m_AL("Daylight Opening Head Offset from Glass").f

        '3/4/05 - multiple glass 4.1
        If blnCreateNewGlass Then
            oGlass = New Glass
        Else
            oGlass = glass(0)
        End If

        ' Clearing the reused Glass first keeps outlines from an earlier draw from piling up in
        ' its segment lists.
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()

        Dim dblTempStartX As Single
        Dim dblTempStartY As Single
        Dim dblTempFrameH As Single
        Dim dblTempFrameW As Single

        Dim dblCurSillOffset As Single
        Dim dblCurSideOffset As Single
        Dim dblCurHeadOffset As Single

        Dim ePrimeFill As DorroTo.RenderControl.Primes.PrimeFill
        Dim oPrimeTemp As DorroTo.RenderControl.Primes.DrawRegion

        i = 0
        DOPrime = False
        GlassPrime = False

        Dim LayerCount As String
        Dim blnContinue As Boolean = True

        ' Layer i = 0 is the outside frame with zero offsets, and i = 1, 2, ... use the
        ' "Additional Detail i" offsets while that entry exists. The first missing index produces
        ' the glass layer, and the next one the daylight opening, which ends the loop.
        Do While blnContinue
            If i = 0 Then
                dblCurSillOffset = 0
                dblCurSideOffset = 0
                dblCurHeadOffset = 0
                LayerCount = "Outside Frame"
            ElseIf Not IsNothing(m_AL("Additional Detail " & i & " Sill Offset")) Then
                dblCurSillOffset = m_AL("Additional Detail " & i & " Sill Offset").f
                dblCurSideOffset = m_AL("Additional Detail " & i & " Side Offset").f
                dblCurHeadOffset = m_AL("Additional Detail " & i & " Head Offset").f
                LayerCount = "Inside Frame"
            Else
                If Not GlassPrime Then
                    dblCurSillOffset = dblSillOffset
                    dblCurSideOffset = dblSideOffset
                    dblCurHeadOffset = dblHeadOffset
                    GlassPrime = True
                    LayerCount = "Glass"
                ElseIf Not DOPrime Then
                    ' Daylight-opening offsets are measured from the glass, so they are added to
                    ' the glass offsets to get offsets from the frame.
                    dblCurSillOffset = dblSillOffset + dblSecOffsetDO
                    dblCurSideOffset = dblSideOffset + dblSideOffsetDO
                    dblCurHeadOffset = dblHeadOffset + dblHeadOffsetDO
                    DOPrime = True
                    LayerCount = "Daylight Opening"
                End If
            End If

            '3/20/05 Modified Pitch Test

            'Adjust for switched sill/head offset from frame due to pitch being sumbtracted from 'frame dimensions and offset being added.
            dblTempFrameW = dblFrameW - 2 * dblCurSideOffset ' change due to start x/y change
            ' An offset measured across a sloped edge is divided by Cos to get its vertical
            ' extent, and the side inset raises the start by side times Tan. Example: W 48, H 60,
            ' pitch 6 and every glass offset 1 give Tan 0.125 and 1/Cos ≈ 1.0078. Start Y then
            ' rises by about 1.133, the width becomes 46, and the height becomes 60 − 6 − 2 ×
            ' 1.0078 ≈ 51.98.
            dblTempStartY = CSng(dblStartY + (dblCurSideOffset * Math.Tan(dblAngleRad)) + dblCurSillOffset / Math.Cos(dblAngleRad))
            dblTempStartX = dblStartX + dblCurSideOffset
            dblTempFrameH = CSng(dblFrameH - dblPitchOffset - dblCurSillOffset / Math.Cos(dblAngleRad) - dblCurHeadOffset / Math.Cos(dblAngleRad))
            ' This is the vertical rise of the sloped edges across this layer's width; for the
            ' example width of 46 it is 5.75. For the frame layer it equals the pitch offset, so
            ' the frame's overall height stays H.
            Dim dblPitchDrop As Single = CSng(dblTempFrameW * Math.Tan(dblAngleRad))

            ' Only the daylight-opening region gets fill value 2; the frame, detail and glass
            ' regions use 0.
            If DOPrime Then
                ePrimeFill = 2
            Else
                ePrimeFill = 0
            End If

            oPrimeTemp = New DorroTo.RenderControl.Primes.DrawRegion(ePrimeFill)

            'Add DO.x and DO.y here and do additional work below.
            'DOAL additions
            If DOPrime Then ' Add do attrs if appropriate
                ' Stored heights include the pitch drop, so these values form the outline's
                ' bounding box, e.g. 51.98 + 5.75 ≈ 57.73 for the example glass. DOPrime is
                ' checked before GlassPrime, which stays True, so the last pass writes the DO
                ' values and leaves the glass values intact.
                oGlass.DOStartX = dblTempStartX
                oGlass.DOStartY = dblTempStartY
                oGlass.DOWidth = dblTempFrameW
                oGlass.DOHeight = dblTempFrameH + dblPitchDrop
            ElseIf GlassPrime Then
                oGlass.StartX = dblTempStartX
                oGlass.StartY = dblTempStartY
                oGlass.Width = dblTempFrameW
                oGlass.Height = dblTempFrameH + dblPitchDrop


            End If

            ' With Left facing, the left edge is the low, short one, and the top and bottom edges
            ' both rise by the pitch drop toward the right. The four lines run left, top, right
            ' and bottom as a closed loop.
            If sHand = "Left" Then
                'sweep

                oPrimeTemp.AddLine(dblTempStartX, dblTempStartY, dblTempStartX, dblTempStartY + dblTempFrameH) 'line left
                ' Frame and detail layers only draw into the region; segments are recorded just on
                ' the glass and daylight-opening passes.
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX, dblTempStartY, dblTempStartX, dblTempStartY + dblTempFrameH)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX, dblTempStartY, dblTempStartX, dblTempStartY + dblTempFrameH)
                End If

                oPrimeTemp.AddLine(dblTempStartX, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop) 'line top
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop)
                End If

                oPrimeTemp.AddLine(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop) 'line right
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop)
                End If

                oPrimeTemp.AddLine(dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY) 'line bottom
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY)
                End If

            Else
                ' hand is right
                oPrimeTemp.AddLine(dblTempStartX, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop) 'line left
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblPitchDrop, dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop)
                End If

                ' Right facing mirrors the slope: the left edge starts at the raised height, and
                ' the top and bottom fall by the pitch drop toward the right.
                oPrimeTemp.AddLine(dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH) 'line top
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX, dblTempStartY + dblTempFrameH + dblPitchDrop, dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH)
                End If

                oPrimeTemp.AddLine(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY) 'line right
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY + dblTempFrameH, dblTempStartX + dblTempFrameW, dblTempStartY)
                End If


                oPrimeTemp.AddLine(dblTempStartX + dblTempFrameW, dblTempStartY, dblTempStartX, dblTempStartY + dblPitchDrop) 'line bottom
                If DOPrime Then '5/16/05
                    oGlass.DOSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY, dblTempStartX, dblTempStartY + dblPitchDrop)
                ElseIf GlassPrime Then
                    oGlass.GlassSegments.AddLineSegment(dblTempStartX + dblTempFrameW, dblTempStartY, dblTempStartX, dblTempStartY + dblPitchDrop)
                End If

            End If

            '3/20/05
            If DOPrime And blnCreateNewGlass Then
                ' A new Glass is added once, on the daylight-opening pass, after both its glass
                ' and DO values are set.
                glass.Add(oGlass)
            End If


            ' The LayerCount text becomes the layer name, so several layers can be named "Inside
            ' Frame".
            Dim oLayer As New DorroTo.RenderControl.Primes.LayerContainer(LayerCount)
            oLayer.AddPrime(oPrimeTemp)
            oALLayers.Add(oLayer)


            'the daylight opening is the last layer
            If DOPrime Then
                ' The daylight opening is always the final layer, and drawing it is what ends the
                ' loop.
                blnContinue = False
            End If
            i = i + 1

        Loop

        Return ALTemp

    End Function

End Class
