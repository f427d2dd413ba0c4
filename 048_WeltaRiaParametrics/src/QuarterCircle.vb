' Builds the drawing layers for a quarter-circle window outline, mirrored by the Facing value.
' DrawMeLayers reads sizes and offsets from m_AL by key, then runs one loop pass per nested
' outline: an optional inset frame, the outside frame, any numbered additional details, the glass
' and finally the daylight opening. Each pass works out the outline from the current sill, side
' and head offsets and adds it as a DrawRegion in its own LayerContainer. The glass and daylight
' passes also record segments on the shared glass list. Double Hung operations add a rectangular
' lower sash below the arched piece, and L or R operations add a two-line Operation layer.
Imports System.Math
Imports DorroTo.RenderControl.Primes
Public Class QuarterCircle
Inherits Parametric


  ''' <summary>
  ''' Appends layers to oALLayers in drawing order, outermost first, and fills or reuses the glass
  ''' list field; the returned ArrayList is a new, empty one, so callers read the result from
  ''' oALLayers.
  ''' </summary>
  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

    Dim oSegment As LineSegment
    Dim bOutsideFrameDrawn As Boolean
    Dim bCornerHeadDrawn As Boolean
    Dim bSillDrawn As Boolean
    Dim bNewGlass As Boolean
    Dim fASOSSillO() As Single
    Dim fASOSSideO() As Single
    Dim fASOSHeadO() As Single
    Dim fASDOSillO() As Single
    Dim fASDOSideO() As Single
    Dim fASDOHeadO() As Single

    Dim iASIndex As Integer
    Dim sLayerName As String
    Dim fSillProp As Single
    Dim sPropType As String


    Dim oDrawRegion As DrawRegion
    Dim oLayer As LayerContainer
    Dim oOperationLayer As LayerContainer
    Dim fill As PrimeFill

    Dim glass0 As Glass
    Dim glass1 As Glass

    Dim fOSCurrentSillO As Single
    Dim fOSCurrentSideO As Single
    Dim fOSCurrentHeadO As Single

    Dim bFirstGlass As Boolean

    Dim fStartX As Double
    Dim fStartY As Double
    Dim fCurrentStartY As Double
    Dim fSlidingStartY As Double


    Dim fLowerEndAngle As Double
    Dim fEndAngle As Double
    Dim fStartAngle As Double
    Dim fSlideWidth As Double

    Dim fROP As Double
    Dim fRW As Double
    Dim fRH As Double

    Dim fDO_Radius As Double

    Dim fUDL As Double
    Dim fSW As Single
    Dim fSH As Single


    ' Existing glass objects are reused only when the list already holds some. A missing or empty
    ' list means new Glass objects are made here and added to the list once the daylight pass
    ' ends.
    If glass Is Nothing Then
      glass = New GlassList
      bNewGlass = True
    ElseIf glass.Count > 0 Then
      bNewGlass = False
    Else
      bNewGlass = True
    End If

    ' fRH falls back to fRW when no height key exists, and fUDL is the straight height below the
    ' arc's center line. Example: width 1000, no height and radius 1000 give fUDL 0, so the
    ' outline is a pure quarter circle.
    fRW = m_AL("Frame Width").f
    If m_AL("Frame Height") Is Nothing Then
      fRH = fRW
    Else
      fRH = m_AL("Frame Height").f
    End If
    fROP = m_AL("Frame Radius").f
    fUDL = fRH - fROP


    Dim sFacing As String

    'fields
    sFacing = m_AL("Facing").sB

    ' Shifts the arc's center in from the frame edge; when the key is absent the shift is 0.
    If IsNothing(m_AL("Radius Point Offset")) Then
      fDO_Radius = 0
    Else
      fDO_Radius = m_AL("Radius Point Offset").f
    End If

    fStartX = m_AL("StartX").f
    fStartY = m_AL("StartY").f

    Dim sOperation As String

    If m_AL("Operation") IsNot Nothing Then
      sOperation = m_AL("Operation").sB
    End If

    ' Any operation containing Hung is treated as Double Hung, and fSillProp then sets the height
    ' of the lower sash glass.
    If InStr(sOperation, "Hung") > 0 Then
      sOperation = "Double Hung"
      fSillProp = m_AL("Proportion").f
      sPropType = m_AL("Proportion Type").sB
    End If

    ' Slot 0 holds the lower sash offsets and slot 1 holds the upper or only glass offsets;
    ' non-hung operations fill slot 1 only.
    ReDim fASOSSillO(1)
    ReDim fASOSSideO(1)
    ReDim fASOSHeadO(1)

    ReDim fASDOSillO(1)
    ReDim fASDOSideO(1)
    ReDim fASDOHeadO(1)

    If sOperation = "Double Hung" Then
      fASOSSillO(0) = m_AL("Glass Lower Sill Offset").f
      fASOSSideO(0) = m_AL("Glass Lower Side Offset").f
      fASOSHeadO(0) = m_AL("Glass Lower Head Offset").f

      ' Without the Upper keys, the plain glass offsets serve the upper sash, and a missing side
      ' key leaves 0.
      If m_AL("Glass Upper Sill Offset") IsNot Nothing Then
        fASOSSillO(1) = m_AL("Glass Upper Sill Offset").f
        fASOSSideO(1) = m_AL("Glass Upper Side Offset").f
        fASOSHeadO(1) = m_AL("Glass Upper Head Offset").f
      Else
        fASOSSillO(1) = m_AL("Glass Sill Offset").f
        If m_AL("Glass Side Offset") IsNot Nothing Then
          fASOSSideO(1) = m_AL("Glass Side Offset").f
        End If

        fASOSHeadO(1) = m_AL("Glass Head Offset").f
      End If

      fASDOSillO(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
      fASDOSideO(0) = m_AL("Daylight Opening Lower Side Offset from Glass").f
      fASDOHeadO(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f

      If m_AL("Daylight Opening Upper Sill Offset from Glass") IsNot Nothing Then
        fASDOSillO(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
        fASDOSideO(1) = m_AL("Daylight Opening Upper Side Offset from Glass").f
        fASDOHeadO(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
      Else
        fASDOSillO(1) = m_AL("Daylight Opening Sill Offset from Glass").f
        If m_AL("Daylight Opening Side Offset from Glass") IsNot Nothing Then
          fASDOSideO(1) = m_AL("Daylight Opening Side Offset from Glass").f
        End If
        fASDOHeadO(1) = m_AL("Daylight Opening Head Offset from Glass").f
      End If

    Else

      fASOSSillO(1) = m_AL("Glass Sill Offset").f
      fASOSSideO(1) = m_AL("Glass Side Offset").f
      fASOSHeadO(1) = m_AL("Glass Head Offset").f

      fASDOSillO(1) = m_AL("Daylight Opening Sill Offset from Glass").f
      fASDOSideO(1) = m_AL("Daylight Opening Side Offset from Glass").f
      fASDOHeadO(1) = m_AL("Daylight Opening Head Offset from Glass").f

    End If

    ' bOutsideFrameDrawn keeps the loop going, while bSillDrawn and bCornerHeadDrawn mark the
    ' glass and daylight passes, the only passes that write glass segments.
    bFirstGlass = True
    bOutsideFrameDrawn = True
    bSillDrawn = False
    bCornerHeadDrawn = False

    If bNewGlass Then
      ' then no glass is currently defined, flag to remember to add them
      glass0 = New Glass
      If sOperation = "Double Hung" Then
        glass1 = New Glass
      End If
    Else
      ' Index 1 is the upper piece and index 0 is the lower sash, matching the order in which new
      ' glass is added at the end of the loop.
      If sOperation = "Double Hung" Then
        glass0 = glass(1)
        glass1 = glass(0)
      Else
        glass0 = glass(0)
      End If
    End If
    ' Segments and primes are cleared so that a redraw doesn't stack onto the previous one.
    glass0.oPC.ClearPrimes()
    glass0.GlassSegments.Clear()
    glass0.DOSegments.Clear()

    If sOperation = "Double Hung" Then
      glass1.oPC.ClearPrimes()
      glass1.GlassSegments.Clear()
      glass1.DOSegments.Clear()
    End If

    iASIndex = 0
    ' Each pass sets the three current offsets, builds one outline and its layer, and the daylight
    ' opening pass ends the loop. The loop finishes only once the numbered Additional Detail keys
    ' run out.
    Do While bOutsideFrameDrawn

      If iASIndex = 0 Then ' frame

        ' When the OS Frame keys exist, the first pass draws that inset outline and iASIndex steps
        ' back to -1. After the increment, index 0 runs again with zero offsets for the outside
        ' frame, and the -1 pass is named Additional Detail by the layer name rules below.
        If Not IsNothing(m_AL("OS Frame Sill Offset")) And bFirstGlass Then
          fOSCurrentSillO = m_AL("OS Frame Sill Offset").f
          fOSCurrentSideO = m_AL("OS Frame Side Offset").f
          fOSCurrentHeadO = m_AL("OS Frame Head Offset").f

          'this offset should only be used on one glass only
          bFirstGlass = False

          iASIndex -= 1

        Else

          fOSCurrentSillO = 0.0!
          fOSCurrentSideO = 0.0!
          fOSCurrentHeadO = 0.0!

        End If
      Else
        If Not IsNothing(m_AL("Additional Detail " & iASIndex & " Sill Offset")) Then

          fOSCurrentSillO = m_AL("Additional Detail " & iASIndex & " Sill Offset").f
          fOSCurrentSideO = m_AL("Additional Detail " & iASIndex & " Side Offset").f
          fOSCurrentHeadO = m_AL("Additional Detail " & iASIndex & " Head Offset").f

        Else
          ' Once the details run out, the first fallback pass draws the glass outline and the next
          ' adds the daylight offsets on top of it.
          If Not bSillDrawn Then

            If sOperation = "Double Hung" Then
              ' In Double Hung the upper glass sits above the lower sash, so its sill offset
              ' stacks the lower sill, the sash height, the lower head and the upper sill.
              ' Example: 20 + 500 + 20 + 10 gives 550.
              fOSCurrentSillO = fASOSSillO(0) + fSillProp + fASOSHeadO(0) + fASOSSillO(1)
            Else
              fOSCurrentSillO = fASOSSillO(1)
            End If
            fOSCurrentSideO = fASOSSideO(1)
            fOSCurrentHeadO = fASOSHeadO(1)

            bSillDrawn = True

          Else

            If sOperation = "Double Hung" Then
              fOSCurrentSillO = fASOSSillO(0) + fSillProp + fASOSHeadO(0) + fASOSSillO(1) + fASDOSillO(1)
            Else
              fOSCurrentSillO = fASOSSillO(1) + fASDOSillO(1)
            End If

            fOSCurrentSideO = fASOSSideO(1) + fASDOSideO(1)
            fOSCurrentHeadO = fASOSHeadO(1) + fASDOHeadO(1)

            bCornerHeadDrawn = True
          End If

        End If
      End If
      ' fLowerEndAngle holds the outline's left X. Facing Left puts the arc's center on the right,
      ' so when the sill is above that center line the left edge is where the arc crosses the sill
      ' height.
      If sFacing = "Left" Then
        If fUDL > fOSCurrentSillO Then
          fLowerEndAngle = fStartX + fOSCurrentSideO
        Else

          fLowerEndAngle = fStartX + fRW - fDO_Radius - Sqrt(Pow((fROP - fOSCurrentHeadO), 2) - Pow((fOSCurrentSillO - fUDL), 2))

        End If
      Else
        fLowerEndAngle = fStartX + fOSCurrentSideO
      End If

      ' fCurrentStartY is the bottom Y of this outline.
      fCurrentStartY = fStartY + fOSCurrentSillO

      ' fEndAngle is the outline's width, not an angle: the full inset width while the sill is
      ' below the arc center, otherwise the arc's half-chord at the sill height plus the center
      ' shift. Example: width 1000, radius 1000, fUDL 0 and all offsets 50 give sqrt(950^2 - 50^2)
      ' - 50, about 898.7.
      If fUDL > fOSCurrentSillO Then
        fEndAngle = fRW - (2! * fOSCurrentSideO)
      Else
        fEndAngle = Sqrt(Pow((fROP - fOSCurrentHeadO), 2) - Pow((fOSCurrentSillO - fUDL), 2)) - fOSCurrentSideO + fDO_Radius

      End If

      ' fSlideWidth is the outline's height, from the sill up to where the inset side meets the
      ' arc; with the same numbers it is also about 898.7. When the side offset doesn't reach past
      ' the center shift, the plain inset height is used.
      If fDO_Radius < fOSCurrentSideO Then
        fSlideWidth = Sqrt(Pow((fROP - fOSCurrentHeadO), 2) - Pow((fOSCurrentSideO - fDO_Radius), 2)) - fOSCurrentSillO + fUDL
      Else
        fSlideWidth = fRH - fOSCurrentSillO - fOSCurrentHeadO
      End If

      ' fStartAngle and fSlidingStartY are the arc's start and end angles in radians, and the
      ' sweep passed on is their difference. Facing Left runs from near PI/2 to near PI and the
      ' other facing from near 0 to near PI/2, trimmed where the sill or side offsets cut the
      ' circle; offsets of 50 in the example give about 0.053 to 1.518.
      If sFacing = "Left" Then
        If fDO_Radius < fOSCurrentSideO Then
          fStartAngle = PI - Acos((fOSCurrentSideO - fDO_Radius) / (fROP - fOSCurrentHeadO))
        Else
          fStartAngle = PI / 2
        End If

        If fUDL < fOSCurrentSillO Then
          fSlidingStartY = PI - Atan((fOSCurrentSillO - fUDL) / (fEndAngle + fOSCurrentSideO - fDO_Radius))
        Else
          fSlidingStartY = PI
        End If
      Else
        If fUDL < fOSCurrentSillO Then
          fStartAngle = Atan((fOSCurrentSillO - fUDL) / (fEndAngle + fOSCurrentSideO - fDO_Radius))
        Else
          fStartAngle = 0
        End If

        If fDO_Radius < fOSCurrentSideO Then
          fSlidingStartY = (PI / 2) - Atan((fOSCurrentSideO - fDO_Radius) / (fSlideWidth + fOSCurrentSillO - fUDL))
        Else
          fSlidingStartY = PI / 2
        End If
      End If

      ' On the daylight pass in Double Hung, the lower sash daylight rectangle is inset by the
      ' slot 0 glass and daylight offsets and stored as four closed segments.
      If bCornerHeadDrawn Then

        If sOperation = "Double Hung" Then
          glass1.DOStartX = fStartX + fASOSSideO(0) + fASDOSideO(0)
          glass1.DOStartY = fStartY + fASOSSillO(0) + fASDOSillO(0)

          glass1.DOWidth = fRW - (2 * fASOSSideO(0)) - (2 * fASDOSideO(0))
          glass1.DOHeight = fSillProp - fASDOSillO(0) - fASDOHeadO(0)

          glass1.DOSegments.AddLineSegment(glass1.DOStartX, glass1.DOStartY, glass1.DOStartX, glass1.DOStartY + glass1.DOHeight)
          glass1.DOSegments.AddLineSegment(glass1.DOStartX, glass1.DOStartY + glass1.DOHeight, glass1.DOStartX + glass1.DOWidth, glass1.DOStartY + glass1.DOHeight)
          glass1.DOSegments.AddLineSegment(glass1.DOStartX + glass1.DOWidth, glass1.DOStartY + glass1.DOHeight, glass1.DOStartX + glass1.DOWidth, glass1.DOStartY)
          glass1.DOSegments.AddLineSegment(glass1.DOStartX + glass1.DOWidth, glass1.DOStartY, glass1.DOStartX, glass1.DOStartY)

        End If

        glass0.DOStartX = fLowerEndAngle
        glass0.DOStartY = fCurrentStartY
        glass0.DOWidth = fEndAngle

        If sOperation = "Double Hung" Then
          ' In double hung, the current sill offset already holds the lower sash proportion.
          glass0.DOHeight = fUDL + fROP - fOSCurrentSillO - fOSCurrentHeadO
        Else
          ' Without hung, the height is the plain top when the center shift exceeds the side
          ' offset, else the arc's height at the inset side, the same formula as fSlideWidth.
          If fDO_Radius > fOSCurrentSideO Then
            glass0.DOHeight = fUDL + fROP - fOSCurrentSillO - fOSCurrentHeadO
          Else
            glass0.DOHeight = Sqrt(Pow((fROP - fOSCurrentHeadO), 2) - Pow((fOSCurrentSideO - fDO_Radius), 2)) - fOSCurrentSillO + fUDL
          End If
        End If

      ElseIf bSillDrawn Then

        ' On the glass pass in Double Hung, the lower sash glass is a rectangle fSillProp tall,
        ' starting at the lower sill offset.
        If sOperation = "Double Hung" Then
          glass1.StartX = fStartX + fASOSSideO(0)
          glass1.StartY = fStartY + fASOSSillO(0)
          glass1.Width = fRW - (2 * fASOSSideO(0))
          glass1.Height = fSillProp
          glass1.GlassSegments.AddLineSegment(glass1.StartX, glass1.StartY, glass1.StartX, glass1.StartY + glass1.Height)
          glass1.GlassSegments.AddLineSegment(glass1.StartX, glass1.StartY + glass1.Height, glass1.StartX + glass1.Width, glass1.StartY + glass1.Height)
          glass1.GlassSegments.AddLineSegment(glass1.StartX + glass1.Width, glass1.StartY + glass1.Height, glass1.StartX + glass1.Width, glass1.StartY)
          glass1.GlassSegments.AddLineSegment(glass1.StartX + glass1.Width, glass1.StartY, glass1.StartX, glass1.StartY)

        End If

        glass0.StartX = fLowerEndAngle
        glass0.StartY = fCurrentStartY
        glass0.Width = fEndAngle

        ' The upper glass height subtracts every stacked offset from the full height fUDL + fROP.
        If sOperation = "Double Hung" Then
          'pass top pieces
          glass0.Height = fUDL + fROP - fASOSSillO(0) - fSillProp - fASOSHeadO(0) - fASOSSillO(1) - fASOSHeadO(1)

        Else
          If fDO_Radius > fOSCurrentSideO Then
            glass0.Height = fUDL + fROP - fASOSSillO(1) - fASOSHeadO(1)
          Else
            glass0.Height = Sqrt(Pow((fROP - fOSCurrentHeadO), 2) - Pow((fOSCurrentSideO - fDO_Radius), 2)) - fOSCurrentSillO + fUDL
          End If
        End If
      End If

      ' Only the daylight outline is filled; the frame, detail and glass outlines are drawn as
      ' lines.
      If bCornerHeadDrawn Then
        fill = PrimeFill.DrawFill
      Else
        fill = PrimeFill.None
      End If


      oDrawRegion = New DrawRegion(fill)

      ' Each edge goes into the region and, on the glass or daylight pass, is also copied to the
      ' matching segment list of glass0, so the stored segments follow the drawn outline edge by
      ' edge.
      If sFacing = "Left" Then

        'side
        If fOSCurrentSillO < fUDL Then
          ' The straight side exists only where the sill is below the arc's center line, and its
          ' length is fUDL minus the sill offset.
          oDrawRegion.AddLine(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO)
          If bCornerHeadDrawn Then
            glass0.DOSegments.AddLineSegment(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO)
          ElseIf bSillDrawn Then
            glass0.GlassSegments.AddLineSegment(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO)
          End If
        End If

        'head corner
        oDrawRegion.AddArc(fStartX + fRW - fDO_Radius, fStartY + fUDL, fROP - fOSCurrentHeadO, fStartAngle, fSlidingStartY - fStartAngle)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddRadiusSegment(fROP - fOSCurrentHeadO, fStartX + fRW - fDO_Radius, fStartY + fUDL, fStartAngle, fSlidingStartY - fStartAngle)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddRadiusSegment(fROP - fOSCurrentHeadO, fStartX + fRW - fDO_Radius, fStartY + fUDL, fStartAngle, fSlidingStartY - fStartAngle)
        End If
        
        'head
        If fOSCurrentSideO < fDO_Radius Then
          ' A flat head piece bridges the gap between the arc's top and the inset side when the
          ' center shift exceeds the side offset.
          oDrawRegion.AddLine(fLowerEndAngle + fEndAngle - Abs(fOSCurrentSideO) - fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth)
          If bCornerHeadDrawn Then
            glass0.DOSegments.AddLineSegment(fLowerEndAngle + fEndAngle - Abs(fOSCurrentSideO) - fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth)
          ElseIf bSillDrawn Then
            glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fEndAngle - Abs(fOSCurrentSideO) - fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth)
          End If
        End If

        ' Right edge, running from the top back down to the sill.
        oDrawRegion.AddLine(fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY + fSlideWidth, fLowerEndAngle + fEndAngle, fCurrentStartY)
        End If

        'line to make closed region
        oDrawRegion.AddLine(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        End If

      Else

        'side + offset
        oDrawRegion.AddLine(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fSlideWidth)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddLineSegment(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fSlideWidth)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddLineSegment(fLowerEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY + fSlideWidth)
        End If

        ' A flat piece at the top left, between the side and the start of the arc, is present only
        ' when the center shift exceeds the side offset.
        If fOSCurrentSideO < fDO_Radius Then
          oDrawRegion.AddLine(fLowerEndAngle + Abs(fOSCurrentSideO) + fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + Abs(fOSCurrentSideO), fCurrentStartY + fSlideWidth)
          If bCornerHeadDrawn Then
            glass0.DOSegments.AddLineSegment(fLowerEndAngle + fOSCurrentSideO + fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + fOSCurrentSideO, fCurrentStartY + fSlideWidth)
          ElseIf bSillDrawn Then
            glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fOSCurrentSideO + fDO_Radius, fCurrentStartY + fSlideWidth, fLowerEndAngle + fOSCurrentSideO, fCurrentStartY + fSlideWidth)
          End If
        End If

        'head corner
        oDrawRegion.AddArc(fStartX + fDO_Radius, fStartY + fUDL, fROP - fOSCurrentHeadO, fStartAngle, fSlidingStartY - fStartAngle)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddRadiusSegment(fROP - fOSCurrentHeadO, fStartX + fDO_Radius, fStartY + fUDL, fStartAngle, fSlidingStartY - fStartAngle)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddRadiusSegment(fROP - fOSCurrentHeadO, fStartX + fDO_Radius, fStartY + fUDL, fStartAngle, fSlidingStartY - fStartAngle)
        End If

        'sill
        If fOSCurrentSillO < fUDL Then
          ' The right side below the arc is drawn only while the sill sits below the center line.
          oDrawRegion.AddLine(fLowerEndAngle + fEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO, fLowerEndAngle + fEndAngle, fCurrentStartY)
          If bCornerHeadDrawn Then
            glass0.DOSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO, fLowerEndAngle + fEndAngle, fCurrentStartY)
          ElseIf bSillDrawn Then
            glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY + fUDL - fOSCurrentSillO, fLowerEndAngle + fEndAngle, fCurrentStartY)
          End If
        End If

        'line to make closed region
        oDrawRegion.AddLine(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        If bCornerHeadDrawn Then
          glass0.DOSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        ElseIf bSillDrawn Then
          glass0.GlassSegments.AddLineSegment(fLowerEndAngle + fEndAngle, fCurrentStartY, fLowerEndAngle, fCurrentStartY)
        End If

      End If
      ' The layer name follows the pass: index 0 is the outside frame; otherwise the two flags
      ' pick glass, daylight opening or additional detail.
      If iASIndex = 0 Then
        sLayerName = "Outside Frame"
      Else
        If bSillDrawn Then
          If bCornerHeadDrawn Then
            sLayerName = "Daylight Opening"
          Else
            sLayerName = "Glass"
          End If
        Else
          sLayerName = "Additional Detail"
        End If
      End If


      oLayer = New LayerContainer(sLayerName)
      With oLayer
        .AddPrime(oDrawRegion)
        ' In Double Hung, the lower sash outline is drawn into the same layer as a second region,
        ' filled only on the daylight pass.
        If sOperation = "Double Hung" Then
          If bCornerHeadDrawn Then
            oDrawRegion = New DrawRegion(PrimeFill.DrawFill)
            For Each oSegment In glass1.DOSegments
              oDrawRegion.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
            Next

            .AddPrime(oDrawRegion)
          ElseIf bSillDrawn Then
            oDrawRegion = New DrawRegion(PrimeFill.None)
            For Each oSegment In glass1.GlassSegments
              oDrawRegion.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
            Next
            .AddPrime(oDrawRegion)
          End If
          ' The key number is iASIndex + 1, summed before concatenation. When that detail exists,
          ' a white line crosses the outline at the top of the lower sash daylight opening; this
          ' overwrites fCurrentStartY, which the operation marks below also read.
          If Not IsNothing(m_AL("Additional Detail " & iASIndex + 1 & " Type")) Then
            'add a separator between double hungs
            fCurrentStartY = fStartY + fASOSSillO(0) + fSillProp - fASDOHeadO(0)
            .AddPrime(New DrawLine(fLowerEndAngle, fCurrentStartY, fLowerEndAngle + fEndAngle, fCurrentStartY, 0, Drawing.Color.White, 0))

          End If

        End If

        oALLayers.Add(oLayer)

      End With

      iASIndex += 1

      ' After the daylight pass the loop stops, and new glass objects are added with the lower
      ' sash first so that it lands at index 0.
      If bCornerHeadDrawn Then

        bOutsideFrameDrawn = False

        If bNewGlass Then
          If sOperation = "Double Hung" Then
            glass.Add(glass1)
          End If
          glass.Add(glass0)
        End If

      End If

    Loop

    Dim fXs() As Single
    Dim fYs() As Single

    ' These hold the three points of an open V; entries left unset stay 0.
    ReDim fXs(2)
    ReDim fYs(2)

    ' fSH and fSW use the last pass's values, where fSlideWidth is the outline height and
    ' fEndAngle its width, so one of them is height minus width.
    If sFacing = "Left" Then
      fSH = fSlideWidth - fEndAngle
      fSW = fSlideWidth
    Else
      fSH = fSlideWidth
      fSW = fSlideWidth - fEndAngle
    End If

    ' For an operation containing L, the V's tips lie on the right edge and its apex on the left
    ' edge, at half of fSW or at fSH if that is lower.
    If InStr(sOperation, "L") > 0 Then
      fXs(0) = fLowerEndAngle + fEndAngle
      fYs(0) = fCurrentStartY

      fXs(1) = fLowerEndAngle
      If fSW / 2 < fSH Then
        fYs(1) = fCurrentStartY + fSW / 2
      Else
        fYs(1) = fCurrentStartY + fSH
      End If

      fXs(2) = fLowerEndAngle + fEndAngle
      fYs(2) = fCurrentStartY + fSW

    ElseIf InStr(sOperation, "R") > 0 Then
      ' R mirrors this, with the tips on the left edge and the apex on the right edge.
      fXs(0) = fLowerEndAngle
      fYs(0) = fCurrentStartY

      fXs(1) = fLowerEndAngle + fEndAngle
      If fSH / 2 < fSW Then
        fYs(1) = fCurrentStartY + fSH / 2
      Else
        fYs(1) = fCurrentStartY + fSW
      End If

      fXs(2) = fLowerEndAngle
      fYs(2) = fCurrentStartY + fSH

    End If

    ' When neither letter matched, fXs(0) is still 0 and no Operation layer is added; an outline
    ' whose first point has X of 0 or less is skipped as well.
    If fXs(0) > 0 Then
      oOperationLayer = New LayerContainer("Operation")
      With oOperationLayer

        .AddPrime(New DrawLine(fXs(0), fYs(0), fXs(1), fYs(1), 0, Drawing.Color.White, 1))
        .AddPrime(New DrawLine(fXs(1), fYs(1), fXs(2), fYs(2), 0, Drawing.Color.White, 1))
        oALLayers.Add(oOperationLayer)
      End With
    End If


    Return New System.Collections.ArrayList

  End Function

End Class
