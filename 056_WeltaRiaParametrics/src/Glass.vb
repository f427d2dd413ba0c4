' Builds nested outlines for a window whose top is a circular arc running from a tall side down to
' a short side, one outline per pass of a loop, each inset from the frame by that pass's sill,
' side and head offsets. Each outline becomes a DrawRegion in its own LayerContainer appended to
' the caller's layer list, passing through an optional outside offset, the frame, numbered
' additional details, the glass and finally the daylight opening. The glass and daylight passes
' also write their bounding rectangle and line and arc segments onto the first Glass in the
' inherited glass list, which is cleared first and is created and added if the list is empty. The
' loop stops after the daylight pass.
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl.Functions
Imports JalveTec
Imports WelneLix

Public Class ReverseQuarterEyebrow
  Inherits Parametric
  ''' <summary>
  ''' Layers reach the caller only through oALLayers, which each pass calls Add on, so it must not
  ''' be Nothing; nothing is ever added to the list that is returned.
  ''' </summary>
  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    Dim alOut As New ArrayList
    ' True when there is no glass list or it is empty; a fresh Glass is then built and added on
    ' the daylight pass, otherwise the first existing item is rebuilt in place.
    Dim bNewGlass As Boolean
    '-----------------------------------------------------------------------------------------------
    'ensure that there is something in the glass list
    '-----------------------------------------------------------------------------------------------
    If glass Is Nothing Then
      glass = New GlassList
      bNewGlass = True
    Else
      If glass.Count > 0 Then
        bNewGlass = False
      Else
        bNewGlass = True
      End If
    End If
    '-----------------------------------------------------------------------------------------------
    'get input parameters from the arraylist m_AL
    '-----------------------------------------------------------------------------------------------
    Dim dStartPtX As Double = m_AL("StartX").f
    Dim dStartPtY As Double = m_AL("StartY").f
    ' Frame values whose keys are absent stay 0, and offsets read into Single variables below are
    ' narrowed from .f.
    Dim dWindowFrameWidth As Double
    If Not m_AL("Frame Width") Is Nothing Then dWindowFrameWidth = m_AL("Frame Width").f
    Dim dWindowFrameHeight As Double
    If Not m_AL("Frame Height") Is Nothing Then dWindowFrameHeight = m_AL("Frame Height").f
    Dim dWindowFrameRadius As Double
    If Not m_AL("Frame Radius") Is Nothing Then dWindowFrameRadius = m_AL("Frame Radius").f
    Dim sFacing As String
    If Not m_AL("Facing") Is Nothing Then sFacing = m_AL("Facing").sB
    Dim dWindowFrameShortSide As Double
    If Not m_AL("Frame Short Side") Is Nothing Then dWindowFrameShortSide = m_AL("Frame Short Side").f
    Dim fSill As Single
    If Not m_AL("Glass Sill Offset") Is Nothing Then fSill = m_AL("Glass Sill Offset").f
    Dim fSide As Single
    If Not m_AL("Glass Side Offset") Is Nothing Then fSide = m_AL("Glass Side Offset").f
    Dim fHead As Single
    If Not m_AL("Glass Head Offset") Is Nothing Then fHead = m_AL("Glass Head Offset").f

    '----------Handling the Daylight offsets from Glass -Begin-------
    Dim frawsillV As Single
    If Not m_AL("Daylight Opening Sill Offset from Glass") Is Nothing Then frawsillV = m_AL("Daylight Opening Sill Offset from Glass").f
    Dim frawsideV As Single
    If Not m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then frawsideV = m_AL("Daylight Opening Side Offset from Glass").f
    Dim frawheadV As Single
    If Not m_AL("Daylight Opening Head Offset from Glass") Is Nothing Then frawheadV = m_AL("Daylight Opening Head Offset from Glass").f
    ' These flags sequence the passes: the outside-offset pass runs at most once, the first
    ' unnumbered pass after the details is the glass, the next is the daylight opening.
    Dim bSillOffsetBoolean As Boolean = True
    Dim bInsideFrame As Boolean = True
    Dim bInsideDLO_Boolean As Boolean = False
    Dim bInFrameDL As Boolean = False
    Dim bDrawDLO_Prime As PrimeFill
    '----------Handling the Daylight offsets from Glass -End-------
    Dim oGlass As Glass
    '-----------------------------------------------------------------------------------------------
    'create render primes
    '-----------------------------------------------------------------------------------------------

    Dim iSegs As Integer = 0
    Dim sLayerDesc As String
    '-----------------------------------------------------------------------------------------------
    'define glass in master pattern coord system
    '-----------------------------------------------------------------------------------------------

    'create master glass
    If bNewGlass Then
      oGlass = New Glass
    Else
      oGlass = glass.Item(0)
    End If
    ' Clearing first keeps repeated calls from piling primes and segments onto a reused master
    ' glass.
    oGlass.oPC.ClearPrimes() 'remove all primes from master glass
    oGlass.GlassSegments.Clear()
    oGlass.DOSegments.Clear()
    '-----------------------------------------------------------------------------------------------
    iSegs = 0
    While bInsideFrame
      ' These Dims have no initializer, so VB keeps their values between passes; an Additional
      ' Detail without a Side or Head Offset key reuses the previous pass's value.
      Dim fSillOffset As Single
      Dim fSideOffset As Single
      Dim fHeadOffset As Single

      'cases
      ' 1) segment 0, offset parameter
      ' 2) segment 0, no offset parameter
      ' 3) segment 1, no previous segment
      ' 4) segment 1, previous segment

      If (iSegs = 0) Then
        'first segment, outside of frame
        If Not IsNothing(m_AL("OS Frame Sill Offset")) And bSillOffsetBoolean Then
          'there is a parameter value
          fSillOffset = (m_AL("OS Frame Sill Offset").f)
          If Not (m_AL("OS Frame Side Offset") Is Nothing) Then fSideOffset = (m_AL("OS Frame Side Offset").f)
          If Not (m_AL("OS Frame Head Offset") Is Nothing) Then fHeadOffset = (m_AL("OS Frame Head Offset").f)
          bSillOffsetBoolean = False
          ' Cancels the increment at the end of the loop so the next pass is segment 0 again, now
          ' with zero offsets, which outlines the frame itself.
          iSegs -= 1
        Else
          'there is no parameter value, use default offsets
          fSillOffset = 0
          fSideOffset = 0
          fHeadOffset = 0
        End If
      Else
        ' not first segment
        If Not IsNothing(m_AL("Additional Detail " & CStr(iSegs) & " Sill Offset")) Then
          'there is a parameter value
          fSillOffset = m_AL("Additional Detail " & CStr(iSegs) & " Sill Offset").f
          If Not IsNothing(m_AL("Additional Detail " & CStr(iSegs) & " Side Offset")) Then fSideOffset = m_AL("Additional Detail " & iSegs & " Side Offset").f
          If Not IsNothing(m_AL("Additional Detail " & CStr(iSegs) & " Head Offset")) Then fHeadOffset = m_AL("Additional Detail " & iSegs & " Head Offset").f
          sLayerDesc = "Inside Frame"
        Else
          If Not bInsideDLO_Boolean Then
            fSillOffset = fSill
            fSideOffset = fSide
            fHeadOffset = fHead
            bInsideDLO_Boolean = True
          Else
            ' Daylight offsets are measured from the glass, so they are added to the glass
            ' offsets.
            fSillOffset = fSill + frawsillV
            fSideOffset = fSide + frawsideV
            fHeadOffset = fHead + frawheadV
            bInFrameDL = True
          End If
        End If
      End If
      '---------------------------------------------------------------------
      If bInFrameDL Then
        bDrawDLO_Prime = PrimeFill.Opaque
      Else
        bDrawDLO_Prime = PrimeFill.None
      End If
      'create the segment
      Dim dR1, dR2, daylightheightv, daylightwidthv, dTheta1, dTheta2, dD As Double
      Dim layercontainerHere As LayerContainer
      Dim baseShape As New DrawRegion(bDrawDLO_Prime)
      ' dTheta1 is the angle from vertical of the chord joining the tops of the two sides; with
      ' dTheta2 it locates the arc centre dD sideways beyond the short side and dR2 above the
      ' start point.
      dTheta1 = Math.Atan(dWindowFrameWidth / (dWindowFrameHeight - dWindowFrameShortSide))
      ' Asin yields NaN unless Frame Radius is at least half the chord sqrt(W² + (H − S)²).
      dTheta2 = (Math.PI / 2) - Math.Asin(Math.Sqrt(Math.Pow(dWindowFrameWidth, 2.0) _
          + Math.Pow((dWindowFrameHeight - dWindowFrameShortSide), 2.0)) / 2.0 / dWindowFrameRadius)
      ' Example: W=24, H=30, S=20, R=26 give chord 26, dTheta1≈1.176, dTheta2=π/3, dD≈−3.34,
      ' dR2≈45.78.
      dD = dWindowFrameRadius * Math.Sin(dTheta2 - dTheta1)
      dR2 = dWindowFrameRadius * Math.Cos(dTheta2 - dTheta1) + dWindowFrameShortSide
      Dim dsH As Double = 0.0
      ' dsH is the short vertical edge: where the offset circle crosses the short side's offset
      ' line, less the sill; it stays 0 if the circle misses that line or crosses below the sill.
      If Math.Pow((dWindowFrameRadius + fHeadOffset), 2.0) > Math.Pow(dD + fSideOffset, 2.0) Then
        dsH = dR2 - fSillOffset - Math.Sqrt(Math.Pow((dWindowFrameRadius + fHeadOffset), 2.0) - Math.Pow(dD + fSideOffset, 2.0))
      End If
      If dsH < 0.0 Then dsH = 0.0
      ' With a short edge the width is the frame width less both side offsets; otherwise the arc
      ' reaches the sill first and dR1 runs from the tall edge to that crossing.
      If dsH > 0.0 Then
        dR1 = dWindowFrameWidth - 2.0F * fSideOffset
      Else
        dR1 = dWindowFrameWidth - fSideOffset + dD - Math.Sqrt(Math.Pow((dWindowFrameRadius + fHeadOffset), 2.0) - Math.Pow(dR2 - fSillOffset, 2.0))
      End If
      ' Height of the tall edge: the arc's height at the tall side's offset line, less the sill;
      ' in the example with zero offsets this gives 30, dsH gives 20 and dR1 gives 24.
      daylightheightv = dR2 - fSillOffset - Math.Sqrt(Math.Pow((dWindowFrameRadius + fHeadOffset), 2.0) - Math.Pow(dD + dWindowFrameWidth - fSideOffset, 2.0))
      Dim DOStX, DOStY, DOStartRadius As Double
      Dim dAngle As Double

      ' Any "L" in Facing puts the tall side on the right with the arc centre to the left;
      ' otherwise it is mirrored, and a missing Facing makes InStr return 0.
      If InStr(sFacing, "L") > 0 Then
        DOStX = dStartPtX + dWindowFrameWidth - fSideOffset - dR1
      Else
        DOStX = dStartPtX + fSideOffset
      End If
      DOStY = dStartPtY + fSillOffset

      If InStr(sFacing, "L") > 0 Then
        ' Start angle in radians counterclockwise from +x, at the tall edge below and to the right
        ' of the centre.
        DOStartRadius = Math.Acos((dD + dWindowFrameWidth - fSideOffset) / (dWindowFrameRadius + fHeadOffset))
        DOStartRadius = (2 * Math.PI) - DOStartRadius
      Else
        ' Start angle at the short end of the outline, below and to the left of the centre,
        ' measured back from straight down (3π/2).
        DOStartRadius = Math.Asin((dWindowFrameWidth + dD - fSideOffset - dR1) / (dWindowFrameRadius + fHeadOffset))
        DOStartRadius = (3 * Math.PI / 2) - DOStartRadius
      End If

      ' Chord between the two arc ends, turned into the swept angle by chord = 2r·sin(angle/2);
      ' the example gives 26 and π/3, drawn clockwise because it is passed negated.
      daylightwidthv = Math.Sqrt(Math.Pow(dR1, 2.0) + Math.Pow(daylightheightv - dsH, 2.0))
      dAngle = 2 * Math.Asin(daylightwidthv / 2.0 / (dWindowFrameRadius + fHeadOffset))

      '--------------------Record Glass points in the master object---Begin
      If bInFrameDL Then
        oGlass.DOStartX = CSng(DOStX)
        oGlass.DOStartY = CSng(DOStY)
        oGlass.DOWidth = CSng(dR1)
        oGlass.DOHeight = CSng(daylightheightv)

      ElseIf bInsideDLO_Boolean Then
        'get the glass bounding rectangle
        oGlass.StartX = CSng(DOStX)
        oGlass.StartY = CSng(DOStY)
        oGlass.Width = CSng(dR1)
        oGlass.Height = CSng(daylightheightv)
      End If
      '--------------------Record Glass points in the master object---End

      '--------Glass Segments 'n' Primes Processing -Begin -------
      If InStr(sFacing, "L") > 0 Then
        'facing left
        If (dsH > 0) Then
          ' Each edge goes into baseShape and, with the same coordinates, into the segment list of
          ' the current pass.
          baseShape.AddLine(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + dsH))
          If bInFrameDL Then
            oGlass.DOSegments.AddLineSegment(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + dsH))
          ElseIf bInsideDLO_Boolean Then
            oGlass.GlassSegments.AddLineSegment(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + dsH))
          End If
        End If

        baseShape.AddArc(CSng(dStartPtX - dD), CSng(dStartPtY + dR2), CSng(dWindowFrameRadius + fHeadOffset), CSng(DOStartRadius), CSng(-dAngle))
        If bInFrameDL Then
          oGlass.DOSegments.AddRadiusSegment(CSng(dWindowFrameRadius + fHeadOffset), _
               CSng(dStartPtX - dD), _
              CSng(dStartPtY + dR2), _
              CSng(DOStartRadius), _
              CSng(-dAngle))
        ElseIf bInsideDLO_Boolean Then
          oGlass.GlassSegments.AddRadiusSegment(CSng(dWindowFrameRadius + fHeadOffset), _
               CSng(dStartPtX - dD), _
              CSng(dStartPtY + dR2), _
              CSng(DOStartRadius), _
              CSng(-dAngle))
        End If

        'dx roundness for top corner
        baseShape.AddLine(CSng(DOStX + dR1), CSng(DOStY + daylightheightv), CSng(DOStX + dR1), CSng(DOStY))
        If bInFrameDL Then
          oGlass.DOSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY + daylightheightv), CSng(DOStX + dR1), CSng(DOStY))
        ElseIf bInsideDLO_Boolean Then
          oGlass.GlassSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY + daylightheightv), CSng(DOStX + dR1), CSng(DOStY))
        End If

      Else
        ' Facing right the tall edge is drawn first, from sill up, then the arc, then the short
        ' edge if it exists.
        baseShape.AddLine(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + daylightheightv))
        If bInFrameDL Then
          oGlass.DOSegments.AddLineSegment(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + daylightheightv))
        ElseIf bInsideDLO_Boolean Then
          oGlass.GlassSegments.AddLineSegment(CSng(DOStX), CSng(DOStY), CSng(DOStX), CSng(DOStY + daylightheightv))
        End If

        'dx circulartiy for top corner
        baseShape.AddArc(CSng(dStartPtX + dWindowFrameWidth + dD), CSng(dStartPtY + dR2), _
            CSng(dWindowFrameRadius + fHeadOffset), CSng(DOStartRadius), CSng(-dAngle))
        If bInFrameDL Then
          oGlass.DOSegments.AddRadiusSegment(CSng(dWindowFrameRadius + fHeadOffset), _
              CSng(dStartPtX + dWindowFrameWidth + dD), _
              CSng(dStartPtY + dR2), _
              CSng(DOStartRadius), _
              CSng(-dAngle))
        ElseIf bInsideDLO_Boolean Then
          oGlass.GlassSegments.AddRadiusSegment(CSng(dWindowFrameRadius + fHeadOffset), _
              CSng(dStartPtX + dWindowFrameWidth + dD), _
              CSng(dStartPtY + dR2), _
              CSng(DOStartRadius), _
              CSng(-dAngle))
        End If

        If (dsH > 0) Then
          baseShape.AddLine(CSng(DOStX + dR1), CSng(DOStY + dsH), CSng(DOStX + dR1), CSng(DOStY))
          If bInFrameDL Then
            oGlass.DOSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY + dsH), CSng(DOStX + dR1), CSng(DOStY))
          ElseIf bInsideDLO_Boolean Then
            oGlass.GlassSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY + dsH), CSng(DOStX + dR1), CSng(DOStY))
          End If
        End If
      End If
      '--------------------------------------------------------------
      'bottom edge
      baseShape.AddLine(CSng(DOStX + dR1), CSng(DOStY), CSng(DOStX), CSng(DOStY))

      If bInFrameDL Then
        oGlass.DOSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY), CSng(DOStX), CSng(DOStY))
      ElseIf bInsideDLO_Boolean Then
        oGlass.GlassSegments.AddLineSegment(CSng(DOStX + dR1), CSng(DOStY), CSng(DOStX), CSng(DOStY))
      End If
      ' The label follows the pass; on the outside-offset pass iSegs is −1 here, so it takes the
      ' last branch.
      If iSegs = 0 Then
        sLayerDesc = "Outside Frame"
      ElseIf bInsideDLO_Boolean Then
        If bInFrameDL Then
          sLayerDesc = "Daylight Opening"
        Else
          sLayerDesc = "Glass"
        End If
      Else
        sLayerDesc = "Additional Detail"
      End If
      ' A new Glass is added once, on the daylight pass, after the glass pass has already recorded
      ' its geometry on it.
      If bInFrameDL And bNewGlass Then glass.Add(oGlass)
      layercontainerHere = New LayerContainer(sLayerDesc)
      layercontainerHere.AddPrime(baseShape)
      oALLayers.Add(layercontainerHere)
      '--------Glass Segments 'n' Primes Processing -End -------
      iSegs += 1
      ' Only the daylight pass ends the loop.
      If bInFrameDL Then bInsideFrame = False
    End While
    Return alOut
  End Function
End Class
