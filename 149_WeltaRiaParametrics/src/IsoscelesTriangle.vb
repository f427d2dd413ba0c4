' Draws a window frame whose outline is a rectangle Frame Short Side tall, capped by a symmetric
' gable that rises to an apex at Frame Height, or a plain triangle when the short side is zero or
' less, as a stack of nested layers. DrawMeLayers reads every size from m_AL and turns the
' proportion settings into the split height of a double-hung unit. It then loops from the outer
' frame inward through any additional details, the glass surface and the daylight opening,
' appending one LayerContainer per pass to the caller's list. Along the way it fills one Glass
' object, or a lower and upper pair for DoubleHung, with bounds and outline segments, stores them
' in the glass list on first build and reuses them by index on later calls. Last, it may add an
' Operation layer with a two-line mark for operations containing L or R.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DorroTo.RenderControl.Primes

Public Class IsoscelesTriangle
  Inherits WeltaRia.Parametric

  ''' <summary>
  ''' Output goes into oALLayers, which is appended to and not cleared here, and into the glass
  ''' list; the returned ArrayList is created empty and nothing is added to it.
  ''' </summary>
  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    'Start with a updated beginning path
    Dim oReturnPath As New System.Collections.ArrayList
    Dim oGlass As Glass
    Dim oLowerGlass As Glass

    ' Establish extreme points
    '-------------------------
    Dim bAddGlass As Boolean
    ' bAddGlass is True when the list is missing or empty, meaning new Glass objects are built and
    ' appended when the loop ends; with a non-empty list the existing Glass objects are reused in
    ' place.
    If glass Is Nothing Then
      glass = New WeltaRia.GlassList
      bAddGlass = True
    ElseIf glass.Count > 0 Then
      bAddGlass = False
    Else
      bAddGlass = True
    End If

    Dim fFrameWidth As Single
    Dim fFrameHeight As Single
    Dim fFrameShortSide As Single
    fFrameWidth = m_AL("Frame Width").f
    fFrameHeight = m_AL("Frame Height").f
    ' tan_T below holds the base angle of the gable in radians, not a tangent: rise (height minus
    ' short side) over half the width, e.g. width 40, height 35, short side 15 gives Atan(20 / 20)
    ' = 45 degrees.
    fFrameShortSide = m_AL("Frame Short Side").f

    ' Calculate the angle at the base of the triangle
    Dim tan_T As Single = System.Math.Atan((fFrameHeight - fFrameShortSide) / (fFrameWidth / 2))
    Dim slope As Single = (fFrameHeight - fFrameShortSide) / fFrameWidth

    Dim fFramePtX, fFramePtY As Single
    fFramePtX = m_AL("StartX").f
    fFramePtY = m_AL("StartY").f

    'Calculate the proportions
    Dim fProportion As Single
    Dim sProportionType As String

    ' Without a Proportion entry both values stay unset; InStr on a Nothing string returns 0, so
    ' the block further down ends at fProportion = short side - 0, the whole short side.
    If Not IsNothing(m_AL("Proportion")) Then
      fProportion = m_AL("Proportion").f
      sProportionType = m_AL("Proportion Type").sb
    End If

    Dim sOperation As String
    ' With no Operation entry sOperation stays Nothing, which VB string equality treats as an
    ' empty string, so every single-sash branch below is taken.
    If m_AL("Operation") IsNot Nothing Then
      sOperation = m_AL("Operation").sb
    End If

    Dim nSashCount As Integer

    Dim sDirection As String

    If sOperation = "DoubleHung" Then
      nSashCount = 2
    Else
      nSashCount = 1
    End If

    'Set or retrieve the glass offset arrays
    Dim fGlassSillOffsets(1) As Single
    Dim fGlassSideOffsets(1) As Single
    Dim fGlassRSideOffsets(1) As Single
    Dim fGlassHeadOffsets(1) As Single

    ' Index 0 holds the lower sash and index 1 the upper sash; a single sash fills only index 1
    ' and leaves index 0 at zero, so shared formulas that add index 0 terms are unaffected.
    If sOperation = "DoubleHung" Then
      'Retrieve variables
      fGlassSillOffsets(0) = m_AL("Lower Glass Sill Offset").f
      fGlassSideOffsets(0) = m_AL("Lower Glass Left Side Offset").f
      fGlassRSideOffsets(0) = m_AL("Lower Glass Right Side Offset").f
      fGlassHeadOffsets(0) = m_AL("Lower Glass Head Offset").f
      fGlassSillOffsets(1) = m_AL("Upper Glass Sill Offset").f
      fGlassSideOffsets(1) = m_AL("Upper Glass Left Side Offset").f
      fGlassRSideOffsets(1) = m_AL("Upper Glass Right Side Offset").f
      fGlassHeadOffsets(1) = m_AL("Upper Glass Head Offset").f
    Else
      'Retrieve glass variables
      fGlassSillOffsets(1) = m_AL("Glass Sill Offset").f
      fGlassHeadOffsets(1) = m_AL("Glass Head Offset").f
      ' Side offsets fall back in order: one symmetric value, then separate left and right values,
      ' then the head offset for both sides.
      If m_AL("Glass Side Offset") IsNot Nothing Then
        fGlassSideOffsets(1) = m_AL("Glass Side Offset").f
        fGlassRSideOffsets(1) = m_AL("Glass Side Offset").f
      ElseIf m_AL("Glass Left Side Offset") IsNot Nothing Then
        fGlassSideOffsets(1) = m_AL("Glass Left Side Offset").f
        fGlassRSideOffsets(1) = m_AL("Glass Right Side Offset").f
      Else : fGlassSideOffsets(1) = fGlassHeadOffsets(1)
             fGlassRSideOffsets(1) = fGlassHeadOffsets(1)
      End If
    End If

    'Set or retrieve the DO offset arrays
    Dim fDOSillOffsets(1) As Single
    Dim fDOSideOffsets(1) As Single
    Dim fDORSideOffsets(1) As Single
    Dim fDOHeadOffsets(1) As Single

    ' Daylight opening offsets are measured inward from the glass edge and follow the same index
    ' and fallback rules as the glass offsets.
    If sOperation = "DoubleHung" Then
      'Retrieve variables
      fDOSillOffsets(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
      fDOSideOffsets(0) = m_AL("Daylight Opening Lower Left Side Offset from Glass").f
      fDORSideOffsets(0) = m_AL("Daylight Opening Lower Right Side Offset from Glass").f
      fDOHeadOffsets(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
      fDOSillOffsets(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
      fDOSideOffsets(1) = m_AL("Daylight Opening Upper Left Side Offset from Glass").f
      fDORSideOffsets(1) = m_AL("Daylight Opening Upper Right Side Offset from Glass").f
      fDOHeadOffsets(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
    Else
      'Retrieve variables
      fDOSillOffsets(1) = m_AL("Daylight Opening Sill Offset from Glass").f
      fDOHeadOffsets(1) = m_AL("Daylight Opening Head Offset from Glass").f
      If m_AL("Daylight Opening Side Offset from Glass") IsNot Nothing Then
        fDOSideOffsets(1) = m_AL("Daylight Opening Side Offset from Glass").f
        fDORSideOffsets(1) = m_AL("Daylight Opening Side Offset from Glass").f
      ElseIf m_AL("Daylight Opening Left Side Offset from Glass") IsNot Nothing Then
        fDOSideOffsets(1) = m_AL("Daylight Opening Left Side Offset from Glass").f
        fDORSideOffsets(1) = m_AL("Daylight Opening Right Side Offset from Glass").f
      Else : fDOSideOffsets(1) = fDOHeadOffsets(1)
             fDORSideOffsets(1) = fDOHeadOffsets(1)
      End If
    End If

    'Save the top sash height
    If InStr(sProportionType, "Percent") > 0 Then
      ' This block leaves fProportion as the height from the frame sill to the split between
      ' sashes. Percent types scale what remains of the short side after removing the offsets,
      ' then add back the lower sash offsets, e.g. short side 40, four glass offsets of 2 and
      ' Proportion 0.5 give (40 - 8) * 0.5 + 4 = 20; the non-Glass variant also removes and
      ' restores daylight opening offsets.
      If InStr(sProportionType, "Glass") > 0 Then
        fProportion = (fFrameShortSide - fGlassSillOffsets(0) - fGlassHeadOffsets(0) _
      - fGlassSillOffsets(1) - fGlassHeadOffsets(1)) * fProportion
        fProportion = fProportion + fGlassSillOffsets(0) + fGlassHeadOffsets(0)
      Else
        fProportion = (fFrameShortSide - fGlassSillOffsets(0) - fGlassHeadOffsets(0) _
      - fGlassSillOffsets(1) - fGlassHeadOffsets(1) - fDOSillOffsets(0) - fDOHeadOffsets(0) _
      - fDOSillOffsets(1) - fDOHeadOffsets(1)) * fProportion
        fProportion = fProportion + fGlassSillOffsets(0) + fDOSillOffsets(0) + fDOHeadOffsets(0) + fGlassHeadOffsets(0)
      End If
    Else
      ' Absolute glass heights: a Bottom value gets the lower glass and opening offsets added;
      ' otherwise the value is the upper glass height, and it plus the upper offsets is taken from
      ' the short side.
      If (InStr(sProportionType, "Glass Height") > 0) Then
        If InStr(sProportionType, "Bottom") > 0 Then
          fProportion = fProportion + fGlassSillOffsets(0) + fDOSillOffsets(0) + fDOHeadOffsets(0) + fGlassHeadOffsets(0)
        Else
          fProportion = fFrameShortSide - (fProportion + fGlassSillOffsets(1) + fDOSillOffsets(1) + fDOHeadOffsets(1) + fGlassHeadOffsets(1))
        End If
      Else
        ' A plain value measures the bottom sash when the type contains Bottom and is kept as is;
        ' otherwise it measures the top sash and is subtracted from the short side.
        If InStr(sProportionType, "Bottom") <= 0 Then
          'Calculate the height of the bottom sash
          fProportion = fFrameShortSide - fProportion
        End If
      End If
    End If

    'Set or retrieve the dimension arrays
    Dim fOpeningPtX(1) As Single
    Dim fOpeningPtY(1) As Single
    Dim fClosingPtX(1) As Single
    Dim fClosingPtY(1) As Single
    Dim fGlassPtX(1) As Single
    Dim fGlassPtY(1) As Single
    Dim fDOPtX(1) As Single
    Dim fDOPtY(1) As Single

    ' Opening points are lower-left and closing points upper-right corners inside the glass
    ' offsets; for DoubleHung the lower sash ends and the upper starts at the split height
    ' fProportion.
    If sOperation = "DoubleHung" Then
      fOpeningPtX(0) = fFramePtX + fGlassSideOffsets(0)
      fOpeningPtY(0) = fFramePtY + fGlassSillOffsets(0)
      fClosingPtX(0) = fFramePtX + fFrameWidth - fGlassRSideOffsets(0)
      fClosingPtY(0) = fFramePtY + fProportion - fGlassHeadOffsets(0)
      fOpeningPtX(1) = fFramePtX + fGlassSideOffsets(1)
      fOpeningPtY(1) = fFramePtY + fProportion + 0 + fGlassSillOffsets(1)
      fClosingPtX(1) = fFramePtX + fFrameWidth - fGlassRSideOffsets(1)
      fClosingPtY(1) = fFramePtY + fFrameHeight - fGlassHeadOffsets(1)

      ' fGlassPt is the opening point moved inward by the daylight opening offsets; index 1 places
      ' the operation mark after the loop.
      fGlassPtX(0) = fOpeningPtX(0) + fDOSideOffsets(0)
      fGlassPtY(0) = fOpeningPtY(0) + fDOSillOffsets(0)
      fDOPtX(0) = fClosingPtX(0) - fDORSideOffsets(0)
      fDOPtY(0) = fClosingPtY(0) - fDOHeadOffsets(0)

      fGlassPtX(1) = fOpeningPtX(1) + fDOSideOffsets(1)
      fGlassPtY(1) = fOpeningPtY(1) + fDOSillOffsets(1)
      fDOPtX(1) = fClosingPtX(1) - fDORSideOffsets(1)
      fDOPtY(1) = fClosingPtY(1) - fDOHeadOffsets(1)
    Else
      fOpeningPtX(1) = fFramePtX + fGlassSideOffsets(1)
      fOpeningPtY(1) = fFramePtY + fGlassSillOffsets(1)
      fClosingPtX(1) = fFramePtX + fFrameWidth - fGlassRSideOffsets(1)
      fClosingPtY(1) = fFramePtY + fFrameHeight - fGlassHeadOffsets(1)

      fGlassPtX(1) = fOpeningPtX(1) + fDOSideOffsets(1)
      fGlassPtY(1) = fOpeningPtY(1) + fDOSillOffsets(1)
      fDOPtX(1) = fClosingPtX(1) - fDORSideOffsets(1)
      fDOPtY(1) = fClosingPtY(1) - fDOHeadOffsets(1)
    End If

    'If the Glass variable exists, set the DOSegments to nothing.
    'Otherwise create a glass class and use in subsequent calls
    If bAddGlass Then
      ' Reuse relies on the order the list was filled in: for DoubleHung item 0 is the lower and
      ' item 1 the upper Glass, otherwise item 0 is the only one.
      oGlass = New Glass
      If sOperation = "DoubleHung" Then oLowerGlass = New Glass
    Else
      If sOperation = "DoubleHung" Then
        oGlass = glass.Item(1)
        oLowerGlass = glass.Item(0)
      Else : oGlass = glass.Item(0)
      End If
    End If

    ' Clearing first keeps primitives and segments from piling up when the method runs again on
    ' reused Glass objects.
    oGlass.oPC.ClearPrimes()
    oGlass.GlassSegments.Clear()
    oGlass.DOSegments.Clear()
    If sOperation = "DoubleHung" Then
      oLowerGlass.oPC.ClearPrimes()
      oLowerGlass.GlassSegments.Clear()
      oLowerGlass.DOSegments.Clear()
    End If

    'Draw the sash
    '-------------
    Dim nSashCounter As Integer = 0

    ' Each loop pass draws one nested outline: pass 0 the outer frame, then Additional Detail
    ' entries, then the glass surface, then the daylight opening, which ends the loop. bGlass and
    ' bDO stay set once set, so the glass and opening passes each run once.
    Dim bFill As Boolean = True
    Dim bGlass As Boolean
    Dim bDO As Boolean
    Dim nDetailCounter As Integer

    Dim dOFsFifteenPtX As Single
    Dim dOFsTempPtX As Single
    Dim dEndPtY As Single

    Do While bFill
      Dim fSillOffset As Single
      Dim fLeftOffset As Single
      Dim fRightOffset As Single
      Dim fHeadOffset As Single
      Dim fStartPtX As Single
      Dim fStartPtY As Single
      Dim fEndPtY As Single
      Dim oLS As LineSegment
      Dim oLayer As LayerContainer
      Dim oDrawRegion As DrawRegion
      Dim ePrimeFill As DorroTo.RenderControl.Primes.PrimeFill

      'Establish the path at the sill
      If nSashCounter = 0 Then
        'Set the detail to the first layer which is the frame surface
        fSillOffset = 0
        fLeftOffset = 0
        fRightOffset = 0
        fHeadOffset = 0
        sDirection = "Outside Frame"
      ElseIf Not IsNothing(m_AL("Additional Detail " & CStr(nSashCounter) & " Sill Offset")) Then
        ' Details are looked up by pass number, so the glass pass comes at the first pass number
        ' with no Sill Offset entry.
        fSillOffset = m_AL("Additional Detail " & CStr(nSashCounter) & " Sill Offset").f
        fLeftOffset = m_AL("Additional Detail " & CStr(nSashCounter) & " Left Side Offset").f
        fRightOffset = m_AL("Additional Detail " & CStr(nSashCounter) & " Right Side Offset").f
        fHeadOffset = m_AL("Additional Detail " & CStr(nSashCounter) & " Head Offset").f
        sDirection = "Inside Frame"
      ElseIf Not bGlass Then
        'drop down to the glass surface
        If sOperation = "DoubleHung" Then
          ' For DoubleHung the upper glass sits above the lower sash, so its sill stacks the lower
          ' sill offset, split height, lower head offset and upper sill offset.
          fSillOffset = fGlassSillOffsets(0) _
          + fProportion _
          + fGlassHeadOffsets(0) _
          + fGlassSillOffsets(1)
        Else : fSillOffset = fGlassSillOffsets(1)
        End If
        fLeftOffset = fGlassSideOffsets(1)
        fRightOffset = fGlassRSideOffsets(1)
        fHeadOffset = fGlassHeadOffsets(1)
        bGlass = True
        sDirection = "Glass"
      ElseIf Not bDO Then
        If sOperation = "DoubleHung" Then
          ' Opening offsets add the daylight opening offsets to the glass offsets, so this outline
          ' nests inside the glass outline.
          fSillOffset = fGlassSillOffsets(0) _
           + fProportion _
           + fGlassHeadOffsets(0) _
           + fGlassSillOffsets(1) _
           + fDOSillOffsets(1)
        Else : fSillOffset = fGlassSillOffsets(1) + fDOSillOffsets(1)
        End If
        fLeftOffset = fGlassSideOffsets(1) + fDOSideOffsets(1)
        fRightOffset = fGlassRSideOffsets(1) + fDORSideOffsets(1)
        fHeadOffset = fGlassHeadOffsets(1) + fDOHeadOffsets(1)
        bDO = True
        sDirection = "Daylight Opening"
      End If

      'Next calculate the offset frame points
      'Calculate the point along the miter
      Dim fMiterLeftPtX As Single = 0
      Dim fMiterRightPtY As Single
      Dim fHeadOffsetY As Single

      ' A head offset measured square to the slope drops it vertically by fHeadOffset /
      ' cos(angle), and moving fLeftOffset inward along the slope raises it by fLeftOffset *
      ' tan(angle), giving the drop at the inner left corner; at 45 degrees with both offsets 2
      ' that is 2.828 - 2 = 0.828. On pass 0 both stay zero.
      If nSashCounter <> 0 Then
        fMiterRightPtY = fHeadOffset / Math.Cos(tan_T) - fLeftOffset * Math.Tan(tan_T)
        fHeadOffsetY = fHeadOffset / Math.Cos(tan_T)
      End If

      ' With vertical sides the inner width is the frame width less both side offsets, and
      ' dOFsTempPtX and dEndPtY are the height of the inner vertical sides from the offset sill up
      ' to where the slope starts.
      If fFrameShortSide > 0 Then
        dOFsFifteenPtX = fFrameWidth - fLeftOffset - fRightOffset
        dOFsTempPtX = fFrameShortSide - fMiterRightPtY - fSillOffset
        dEndPtY = fFrameShortSide - fMiterRightPtY - fSillOffset
        fMiterLeftPtX = fFramePtX + fLeftOffset
      Else
        ' With no vertical sides the inner corners lie on the base, so each moves in by sill /
        ' tan(angle) + side / sin(angle); at 45 degrees with sill 2 and side 2 that is 2 + 2.828 =
        ' 4.828, and the width shrinks by twice that.
        dOFsFifteenPtX = fFrameWidth - 2 * CSng(fSillOffset / Math.Tan(tan_T) + fLeftOffset / Math.Sin(tan_T))
        dOFsTempPtX = 0
        dEndPtY = 0
        fMiterLeftPtX = fFramePtX + fSillOffset / Math.Tan(tan_T) + fLeftOffset / Math.Sin(tan_T)
      End If

      'Add the first layer and set the cutout if appropriate
      If bDO Then
        ' Only the daylight opening pass draws a cutout; other passes use no fill.
        ePrimeFill = DorroTo.RenderControl.Primes.PrimeFill.Cutout
      Else : ePrimeFill = DorroTo.RenderControl.Primes.PrimeFill.None
      End If
      oDrawRegion = New DrawRegion(ePrimeFill)

      'Add the glass or DO spacer and set the stepping units
      If bDO Then
        If sOperation = "DoubleHung" Then
          ' The lower sash opening is set from index 0 offsets and the split height, and its edges
          ' are added left side up, across the top, right side down, then back along the bottom.
          oLowerGlass.DOStartX = fFramePtX + fGlassSideOffsets(0) + fDOSideOffsets(0)
          oLowerGlass.DOStartY = fFramePtY + fGlassSillOffsets(0) + fDOSillOffsets(0)
          oLowerGlass.DOWidth = fFrameWidth - fGlassRSideOffsets(0) - fGlassSideOffsets(0) - fDORSideOffsets(0) - fDOSideOffsets(0)
          oLowerGlass.DOHeight = fProportion - fDOSillOffsets(0) - fDOHeadOffsets(0)
          oLowerGlass.DOSegments.AddLineSegment(oLowerGlass.DOStartX, oLowerGlass.DOStartY, oLowerGlass.DOStartX, oLowerGlass.DOStartY + oLowerGlass.DOHeight)
          oLowerGlass.DOSegments.AddLineSegment(oLowerGlass.DOStartX, oLowerGlass.DOStartY + oLowerGlass.DOHeight, oLowerGlass.DOStartX + oLowerGlass.DOWidth, oLowerGlass.DOStartY + oLowerGlass.DOHeight)
          oLowerGlass.DOSegments.AddLineSegment(oLowerGlass.DOStartX + oLowerGlass.DOWidth, oLowerGlass.DOStartY + oLowerGlass.DOHeight, oLowerGlass.DOStartX + oLowerGlass.DOWidth, oLowerGlass.DOStartY)
          oLowerGlass.DOSegments.AddLineSegment(oLowerGlass.DOStartX + oLowerGlass.DOWidth, oLowerGlass.DOStartY, oLowerGlass.DOStartX, oLowerGlass.DOStartY)
        End If
        ' The upper or only opening shares this pass's left corner and inner width; for DoubleHung
        ' its height is based on the short side rather than the frame height.
        oGlass.DOStartX = fMiterLeftPtX
        oGlass.DOStartY = fFramePtY + fSillOffset
        oGlass.DOWidth = dOFsFifteenPtX
        If sOperation = "DoubleHung" Then
          oGlass.DOHeight = fFrameShortSide - fHeadOffsetY - fSillOffset - fHeadOffset
        Else : oGlass.DOHeight = fFrameHeight - fHeadOffsetY - fSillOffset
        End If
      ElseIf bGlass Then
        If sOperation = "DoubleHung" Then
          ' The lower glass is built the same way, from index 0 glass offsets and the split
          ' height.
          oLowerGlass.StartX = fFramePtX + fGlassSideOffsets(0)
          oLowerGlass.StartY = fFramePtY + fGlassSillOffsets(0)
          oLowerGlass.Width = fFrameWidth - fGlassRSideOffsets(0) - fGlassSideOffsets(0)
          oLowerGlass.Height = fProportion
          oLowerGlass.GlassSegments.AddLineSegment(oLowerGlass.StartX, oLowerGlass.StartY, oLowerGlass.StartX, oLowerGlass.StartY + oLowerGlass.Height)
          oLowerGlass.GlassSegments.AddLineSegment(oLowerGlass.StartX, oLowerGlass.StartY + oLowerGlass.Height, oLowerGlass.StartX + oLowerGlass.Width, oLowerGlass.StartY + oLowerGlass.Height)
          oLowerGlass.GlassSegments.AddLineSegment(oLowerGlass.StartX + oLowerGlass.Width, oLowerGlass.StartY + oLowerGlass.Height, oLowerGlass.StartX + oLowerGlass.Width, oLowerGlass.StartY)
          oLowerGlass.GlassSegments.AddLineSegment(oLowerGlass.StartX + oLowerGlass.Width, oLowerGlass.StartY, oLowerGlass.StartX, oLowerGlass.StartY)
        End If

        ' The upper or only glass takes this pass's bounds; the DoubleHung height removes the
        ' stacked lower sash offsets and split height from the short side.
        oGlass.StartX = fMiterLeftPtX
        oGlass.StartY = fFramePtY + fSillOffset
        oGlass.Width = dOFsFifteenPtX
        If sOperation = "DoubleHung" Then
          oGlass.Height = fFrameShortSide - fHeadOffsetY - fGlassSillOffsets(0) - fProportion - fGlassHeadOffsets(0) - fGlassSillOffsets(1) - fGlassHeadOffsets(1)
        Else : oGlass.Height = fFrameHeight - fHeadOffsetY - fSillOffset
        End If
      End If

      ' Draw the appropriate segments
      fEndPtY = fFramePtY + fSillOffset
      ' The outline is walked left side up, slope to apex, slope down to the right corner, right
      ' side down, then base back left. Each segment is also stored as an opening segment on the
      ' opening pass or a glass segment on the glass pass; bDO is tested first because bGlass is
      ' still True then.
      fStartPtY = fEndPtY + dOFsTempPtX
      ' Zero-length vertical sides are skipped, which happens on every pass when the short side is
      ' zero or less.
      If fStartPtY <> fEndPtY Then
        oDrawRegion.AddLine(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        If bDO Then
          oGlass.DOSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        ElseIf bGlass Then
          oGlass.GlassSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        End If
      End If

      fEndPtY = fStartPtY
      ' The apex stays at the horizontal centre and sits fHeadOffsetY below the frame height.
      fStartPtY = fFramePtY + fFrameHeight - fHeadOffsetY
      fStartPtX = fFramePtX + fFrameWidth / 2
      oDrawRegion.AddLine(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      If bDO Then
        oGlass.DOSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      ElseIf bGlass Then
        oGlass.GlassSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      End If

      ' From here fMiterLeftPtX is the current X; fLeftCornerPtX keeps the left corner so the
      ' right corner is the left corner plus the inner width.
      Dim fLeftCornerPtX As Single = fMiterLeftPtX
      fMiterLeftPtX = fStartPtX
      fEndPtY = fStartPtY
      fStartPtX = fLeftCornerPtX + dOFsFifteenPtX
      fStartPtY = fFramePtY + fSillOffset + dEndPtY
      oDrawRegion.AddLine(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      If bDO Then
        oGlass.DOSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      ElseIf bGlass Then
        oGlass.GlassSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fStartPtY)
      End If

      fMiterLeftPtX = fStartPtX
      fEndPtY = fStartPtY
      fStartPtY = fFramePtY + fSillOffset
      If fEndPtY <> fStartPtY Then
        oDrawRegion.AddLine(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        If bDO Then
          oGlass.DOSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        ElseIf bGlass Then
          oGlass.GlassSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fMiterLeftPtX, fStartPtY)
        End If
      End If

      ' The base runs back to the left corner X, closing the outline.
      fStartPtX = fMiterLeftPtX - dOFsFifteenPtX
      fEndPtY = fStartPtY
      oDrawRegion.AddLine(fMiterLeftPtX, fEndPtY, fStartPtX, fEndPtY)
      If bDO Then
        oGlass.DOSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fEndPtY)
      ElseIf bGlass Then
        oGlass.GlassSegments.AddLineSegment(fMiterLeftPtX, fEndPtY, fStartPtX, fEndPtY)
      End If

      ' Create a new layer with the same attributes as first layer
      oLayer = New LayerContainer(sDirection)
      ' Each pass gets its own layer named Outside Frame, Inside Frame, Glass or Daylight Opening.
      oLayer.AddPrime(oDrawRegion)
      oALLayers.Add(oLayer)

      If sOperation = "DoubleHung" Then
        'Add the lower glass surface
        If bDO Then
          ' For DoubleHung the lower sash outline built in this pass joins the same layer, as a
          ' cutout on the opening pass and unfilled on the glass pass; frame and detail passes add
          ' nothing here.
          oDrawRegion = New DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.Cutout)
          For Each oLS In oLowerGlass.DOSegments
            oDrawRegion.AddLine(oLS.StartX, oLS.StartY, oLS.EndX, oLS.EndY)
          Next
          oLayer.AddPrime(oDrawRegion)
        ElseIf bGlass Then
          oDrawRegion = New DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None)
          For Each oLS In oLowerGlass.GlassSegments
            oDrawRegion.AddLine(oLS.StartX, oLS.StartY, oLS.EndX, oLS.EndY)
          Next
          oLayer.AddPrime(oDrawRegion)
        End If

        'Add a line to the overlap area
        If Not IsNothing(m_AL("Additional Detail " & CStr(nDetailCounter + 1) & " Type")) Then
          ' nDetailCounter is not changed anywhere, so this tests for an Additional Detail 1 Type
          ' entry; when present, a white line is drawn at the top of the lower daylight opening.
          fEndPtY = fFramePtY + fGlassSillOffsets(0) + fProportion - fDOHeadOffsets(0)
          oLayer.AddPrime(New DrawLine(fMiterLeftPtX, fEndPtY, fMiterLeftPtX + dOFsFifteenPtX, fEndPtY, 0, Color.White, 0))
        End If
      End If

      'Test for terminating the layers
      If bDO Then
        ' The opening pass ends the loop; new Glass objects are appended lower first, then upper,
        ' matching the indices read back on the next call.
        bFill = False
        If bAddGlass Then
          If sOperation = "DoubleHung" Then glass.Add(oLowerGlass)
          glass.Add(oGlass)
        End If
      End If

      nSashCounter = nSashCounter + 1
    Loop

    ' The operation mark reuses the inner width and side heights left by the final, daylight
    ' opening pass.
    Dim sngEndPtsX(2) As Single
    Dim sngEndPtsY(2) As Single
    Dim oLayer2 As LayerContainer

    If sOperation <> "Double Hung" Then
      ' L draws a V whose point sits at mid-height of the left side and whose ends sit at the
      ' right: start (10, 5), width 20 and side height 8 give (30, 5), (10, 9), (30, 13). L is
      ' tested before R, so a string with both gets the L mark.
      If InStr(sOperation, "L") > 0 Then
        sngEndPtsX(0) = fGlassPtX(1) + dOFsFifteenPtX
        sngEndPtsY(0) = fGlassPtY(1)
        sngEndPtsX(1) = fGlassPtX(1)
        sngEndPtsY(1) = fGlassPtY(1) + dOFsTempPtX / 2
        sngEndPtsX(2) = fGlassPtX(1) + dOFsFifteenPtX
        sngEndPtsY(2) = fGlassPtY(1) + dEndPtY
      ElseIf InStr(sOperation, "R") > 0 Then
        ' R mirrors the mark toward the right side; H and other operations leave the arrays at
        ' zero.
        sngEndPtsX(0) = fGlassPtX(1)
        sngEndPtsY(0) = fGlassPtY(1)
        sngEndPtsX(1) = fGlassPtX(1) + dOFsFifteenPtX
        sngEndPtsY(1) = fGlassPtY(1) + dEndPtY / 2
        sngEndPtsX(2) = fGlassPtX(1)
        sngEndPtsY(2) = fGlassPtY(1) + dOFsTempPtX
      ElseIf InStr(sOperation, "H") > 0 Then
      End If
    End If
    ' A zero first X means no mark was set, so no Operation layer is added; a computed start X at
    ' or below zero also skips it.
    If sngEndPtsX(0) > 0 Then
      oLayer2 = New LayerContainer("Operation")
      oLayer2.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(sngEndPtsX(0), sngEndPtsY(0), sngEndPtsX(1), sngEndPtsY(1), 0, Color.White, 1))
      oLayer2.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(sngEndPtsX(1), sngEndPtsY(1), sngEndPtsX(2), sngEndPtsY(2), 0, Color.White, 1))
      oALLayers.Add(oLayer2)
    End If

    ' Always an empty list; the drawing is delivered through oALLayers and the glass list.
    DrawMeLayers = oReturnPath
  End Function
End Class
