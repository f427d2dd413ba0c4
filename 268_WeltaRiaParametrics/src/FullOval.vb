' Draws an oval frame outline as a set of nested, progressively inset outlines. Each outline is
' built from two side arcs of the minor radius and two arcs of the major radius, and each is
' pushed onto the caller's layer list. Sizes and offsets are read from the parametric list m_AL.
' The outlines for the glass and daylight-opening layers are also recorded as start points, sizes
' and radius segments on a Glass object in the shared glass list.
Imports DorroTo.RenderControl.Primes

Public Class FullOval
    Inherits WeltaRia.Parametric

    ''' <summary>
    ''' DrawMeLayers this is it. It uses the m_AL parametric list to figure out what to draw.
    ''' </summary>
    ''' <returns>A list of warnings.</returns> 
    ''' <remarks>Glass objects are listed in glass.</remarks>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALWarnings As New System.Collections.ArrayList

        Dim glassLayerContainer As LayerContainer
        Dim glass1 As Glass

        Dim drawLimits As Boolean

        ' A missing or empty glass list means a new Glass is built and appended after drawing.
        ' Otherwise the first existing entry is overwritten in place.
        If glass Is Nothing Then
            glass = New GlassList
            drawLimits = True
        ElseIf glass.Count > 0 Then
            drawLimits = False
        Else
            drawLimits = True
        End If

        Dim oGReg As DrawRegion
        Dim glassPrimeFill As DorroTo.RenderControl.Primes.PrimeFill

        ' Missing keys are not guarded here, so every one of these entries must exist in m_AL
        ' before this call.
        Dim fFrameWidth As Single = m_AL("Frame Width").f
        Dim fFrameHeight As Single = m_AL("Frame Height").f
        Dim fFrameMinorRadius As Single = m_AL("Frame Minor Radius").f
        Dim fFrameMajorRadius As Single = m_AL("Frame Major Radius").f

        Dim dX As Single = m_AL("StartX").f
        Dim dY As Single = m_AL("StartY").f

        Dim fGlassHeadOffset As Single = m_AL("Glass Head Offset").f
        Dim fDaylightOpeningHeadOffsetFromGlass As Single = m_AL("Daylight Opening Head Offset from Glass").f

        Dim bDrawMe As Boolean = True
        Dim bFoundGlassStart As Boolean = False
        Dim bFoundDOStart As Boolean = False
        Dim iLayer As Integer = 0
        Dim strMemberLabel As String
        Dim sillOffset As Single
        Dim fX, fY As Double

        Dim dBeta1, dBeta2, dAlpha1, dAlpha2 As Double
        If drawLimits Then
            glass1 = New Glass()
        Else
            glass1 = glass(0)
        End If
        ' A reused Glass may still hold primes and segments from an earlier call, so they are
        ' cleared before any are added.
        glass1.oPC.ClearPrimes()
        glass1.GlassSegments.Clear()
        glass1.DOSegments.Clear()
        While bDrawMe
            ' Layer order is fixed: layer 0 is the outer frame at offset zero. Then come the
            ' additional-detail layers, one per consecutive index found in m_AL. Then the glass
            ' layer at the glass head offset, and last the daylight-opening layer at glass offset
            ' plus daylight offset.
            If iLayer = 0 Then
                sillOffset = 0
            ElseIf Not IsNothing(m_AL("Additional Detail " & iLayer & " Sill Offset")) Then
                sillOffset = m_AL("Additional Detail " & iLayer & " Head Offset").f
            ElseIf Not bFoundGlassStart Then
                sillOffset = fGlassHeadOffset
                bFoundGlassStart = True
            Else
                sillOffset = fGlassHeadOffset + fDaylightOpeningHeadOffsetFromGlass
                bFoundDOStart = True
            End If


            If bFoundDOStart Then
                glassPrimeFill = DorroTo.RenderControl.Primes.PrimeFill.DaylightOpening
            Else
                glassPrimeFill = DorroTo.RenderControl.Primes.PrimeFill.Window
            End If
            oGReg = New DrawRegion(glassPrimeFill)

            ' The offset moves the recorded start point diagonally inward by the same amount on
            ' both axes.
            fY = dY + sillOffset
            fX = dX + sillOffset

            ' The side arcs span twice dAlpha2 and the other two arcs span pi minus twice dAlpha2,
            ' so the four sweeps sum to a full turn. For width 200 and height 100, atan(0.5) is
            ' about 0.4636, giving dAlpha2 of about 1.1071 rad. Each side sweep is then about
            ' 2.2143 rad and each of the other sweeps about 0.9273 rad.
            dAlpha2 = (Math.PI / 2) - Math.Atan((fFrameHeight / 2) / (fFrameWidth / 2))
            dAlpha1 = -dAlpha2

            dBeta2 = dAlpha2
            dBeta1 = Math.PI - dBeta2


            If bFoundDOStart Then
                glass1.DOStartX = fX
                glass1.DOStartY = fY
                ' For width 200 and offset 10 this gives 180, which is the outer width shrunk by
                ' the offset on both sides.
                glass1.DOWidth = fFrameWidth - (2 * sillOffset)
                glass1.DOHeight = fFrameHeight - (2 * sillOffset)
            ElseIf bFoundGlassStart Then
                glass1.StartX = fX
                glass1.StartY = fY
                glass1.Width = fFrameWidth - (2 * sillOffset)
                glass1.Height = fFrameHeight - (2 * sillOffset)
            End If


            ' Arc centres stay fixed on every layer while the radius shrinks by the offset, so
            ' each layer is concentric with the outer frame.
            oGReg.AddArc(dX + fFrameMinorRadius, dY + (fFrameHeight / 2), fFrameMinorRadius - sillOffset, Math.PI - dAlpha2, dAlpha2 - dAlpha1)
            If bFoundDOStart Then
                ' The segment receives the same values as the AddArc call above, with the radius
                ' moved to the first argument.
                glass1.DOSegments.AddRadiusSegment(fFrameMinorRadius - sillOffset, dX + fFrameMinorRadius, dY + (fFrameHeight / 2), Math.PI - dAlpha2, dAlpha2 - dAlpha1)
            ElseIf bFoundGlassStart Then
                glass1.GlassSegments.AddRadiusSegment(fFrameMinorRadius - sillOffset, dX + fFrameMinorRadius, dY + (fFrameHeight / 2), Math.PI - dAlpha2, dAlpha2 - dAlpha1)
            End If


            oGReg.AddArc(dX + (fFrameWidth / 2), dY + fFrameHeight - fFrameMajorRadius, fFrameMajorRadius - sillOffset, dBeta2, dBeta1 - dBeta2)
            If bFoundDOStart Then
                glass1.DOSegments.AddRadiusSegment(fFrameMajorRadius - sillOffset, dX + (fFrameWidth / 2), dY + fFrameHeight - fFrameMajorRadius, dBeta2, dBeta1 - dBeta2)
            ElseIf bFoundGlassStart Then
                glass1.GlassSegments.AddRadiusSegment(fFrameMajorRadius - sillOffset, dX + (fFrameWidth / 2), dY + fFrameHeight - fFrameMajorRadius, dBeta2, dBeta1 - dBeta2)
            End If

            oGReg.AddArc(dX + fFrameWidth - fFrameMinorRadius, dY + (fFrameHeight / 2), fFrameMinorRadius - sillOffset, dAlpha1, dAlpha2 - dAlpha1)
            If bFoundDOStart Then
                glass1.DOSegments.AddRadiusSegment(fFrameMinorRadius - sillOffset, dX + fFrameWidth - fFrameMinorRadius, dY + (fFrameHeight / 2), dAlpha1, dAlpha2 - dAlpha1)
            ElseIf bFoundGlassStart Then
                glass1.GlassSegments.AddRadiusSegment(fFrameMinorRadius - sillOffset, dX + fFrameWidth - fFrameMinorRadius, dY + (fFrameHeight / 2), dAlpha1, dAlpha2 - dAlpha1)
            End If


            oGReg.AddArc(dX + (fFrameWidth / 2), dY + fFrameMajorRadius, fFrameMajorRadius - sillOffset, Math.PI + dBeta2, dBeta1 - dBeta2)
            If bFoundDOStart Then
                glass1.DOSegments.AddRadiusSegment(fFrameMajorRadius - sillOffset, dX + (fFrameWidth / 2), dY + fFrameMajorRadius, Math.PI + dBeta2, dBeta1 - dBeta2)
            ElseIf bFoundGlassStart Then
                glass1.GlassSegments.AddRadiusSegment(fFrameMajorRadius - sillOffset, dX + (fFrameWidth / 2), dY + fFrameMajorRadius, Math.PI + dBeta2, dBeta1 - dBeta2)
            End If

            ' The daylight-opening test has to come after the glass test, because bFoundGlassStart
            ' stays true once the daylight layer is reached.
            If iLayer = 0 Then
                strMemberLabel = "Outside Frame"
            ElseIf bFoundGlassStart Then
                If bFoundDOStart Then strMemberLabel = "Daylight Opening" Else strMemberLabel = "Glass"
            Else
                strMemberLabel = "Additional Detail"
            End If

            glassLayerContainer = New LayerContainer(strMemberLabel)
            glassLayerContainer.AddPrime(oGReg)
            oALLayers.Add(glassLayerContainer)

            iLayer += 1

            ' The loop stops only after the daylight-opening layer is drawn. A Glass object is
            ' added to the list here only when it was newly built for this call.
            If bFoundDOStart Then
                bDrawMe = False
                If drawLimits Then
                    glass.Add(glass1)
                End If
            End If

        End While


        Return oALWarnings

    End Function

End Class
