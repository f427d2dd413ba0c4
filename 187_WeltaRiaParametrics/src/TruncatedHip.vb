''' <summary>
''' TruncatedHip geometry
''' </summary>
''' <remarks></remarks>
Public Class TruncatedHip
  Inherits Parametric

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Add the geometry
  ''' </summary>
  ''' <param name="oALLayers"></param>
  ''' <returns>System.Collections.ArrayList</returns>
  ''' <remarks></remarks>
  Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    'The XiMlStream geometry is defined here
    Dim alReturn As New System.Collections.ArrayList

    'Check if there is a glass arraylist defined
    Dim bNewGlass As Boolean
    ' Decides whether a new Glass must be made later: with no list, or an empty one, a new Glass
    ' is built and added; with one or more entries, item 0 is reused and rewritten in place.
    If glass Is Nothing Then
      'If no glass arraylist make one
      glass = New GlassList
      bNewGlass = True
    ElseIf glass.Count > 0 Then
      ' Reuse the existing glass
      bNewGlass = False
    Else
      ' If there is no glass
      bNewGlass = True
    End If


    Dim fFrameWidth As Single = m_AL("Frame Width").f
    Dim fFrameHeight As Single = m_AL("Frame Height").f
    Dim fFrameHeadLength As Single = m_AL("Frame Head Length").f

    ' Rise over run of a slanted side: height over half the difference between the base width and
    ' the head length. For example, width 100, head 40 and height 30 give 30 / 30 = 1, so Atan
    ' yields 45 degrees in radians.
    Dim dDegFrameSlant As Double = fFrameHeight / ((fFrameWidth - fFrameHeadLength) / 2)
    Dim dRadFrameSlant As Double = Math.Atan(dDegFrameSlant)

    Dim PF As DorroTo.RenderControl.Primes.PrimeFill
    Dim oGlass As Glass
    '#### >>> End of variable declarations

    Dim fStartX As Single = m_AL("StartX").f
    Dim fStartY As Single = m_AL("StartY").f
    Dim fGlassSillOffset As Single = m_AL("Glass Sill Offset").f
    Dim fGlassSideOffset As Single = m_AL("Glass Side Offset").f
    Dim fGlassHeadOffset As Single = m_AL("Glass Head Offset").f

    ' Create vars for daylight opening
    Dim fDaylightOpeningSillOffset As Single = m_AL("Daylight Opening Sill Offset from Glass").f
    Dim fDaylightOpeningSideOffset As Single = m_AL("Daylight Opening Side Offset from Glass").f
    Dim fDaylightOpeningHeadOffset As Single = m_AL("Daylight Opening Head Offset from Glass").f

    Dim x As Integer = 0
    Dim fSillOffset As Single
    Dim fSideOffset As Single
    Dim fHeadOffset As Single
    Dim bGlassCreated As Boolean
    Dim bDOCreated As Boolean
    Dim bDone As Boolean = True
    Dim sTypeLayer As String '##IGNORE##

    ' Each pass builds one closed outline and its layer, in a fixed order: the outside frame at x
    ' = 0, then "Additional Detail 1", "Additional Detail 2" and so on for as long as the sill key
    ' exists, then the glass, then the daylight opening, whose pass ends the loop.
    While bDone
      If x = 0 Then
        ' Create outstide frame
        fSillOffset = 0.0
        fSideOffset = 0.0
        fHeadOffset = 0.0
        sTypeLayer = "Outside Frame"
      ElseIf Not IsNothing(m_AL("Additional Detail " & x & " Sill Offset")) Then
        ' Create inside detail
        fSillOffset = m_AL("Additional Detail " & x & " Sill Offset").f
        fSideOffset = m_AL("Additional Detail " & x & " Side Offset").f
        fHeadOffset = m_AL("Additional Detail " & x & " Head Offset").f
        sTypeLayer = "Inside Frame"
      ElseIf Not bGlassCreated Then
        ' Create glass perimeter
        fSillOffset = fGlassSillOffset
        fSideOffset = fGlassSideOffset
        fHeadOffset = fGlassHeadOffset
        bGlassCreated = True
        sTypeLayer = "Glass"
      ElseIf Not bDOCreated Then
        ' Create DO
        fSillOffset = fGlassSillOffset + fDaylightOpeningSillOffset
        fSideOffset = fGlassSideOffset + fDaylightOpeningSideOffset
        fHeadOffset = fGlassHeadOffset + fDaylightOpeningHeadOffset
        bDOCreated = True
        sTypeLayer = "Daylight Opening"
      End If

      ' Side offsets are taken square to the slanted edge, so dividing by Sin turns them into a
      ' horizontal shift. Raising the base by the sill offset moves the slanted edge inward by
      ' sill / Tan. At 45 degrees, side 1 and sill 1 shift the start by 1.414 + 1 = 2.414.
      Dim fStartDetailX As Single = CSng(fStartX + fSideOffset / Math.Sin(dRadFrameSlant) + fSillOffset / Math.Tan(dRadFrameSlant))
      Dim fStartDetailY As Single = CSng(fStartY + fSillOffset)
      Dim fOuterWidth As Single = CSng(fFrameWidth - 2 * fSideOffset / Math.Sin(dRadFrameSlant) - 2 * fSillOffset / Math.Tan(dRadFrameSlant))
      ' The top edge sits lower by the head offset, so it widens by head / Tan per side before the
      ' side inset is removed. With head 40, 45 degrees and all offsets 1, this gives 40 + 2 -
      ' 2.83 = 39.17.
      Dim fInnerWidth As Single = CSng(fFrameHeadLength + 2 * fHeadOffset / Math.Tan(dRadFrameSlant) - 2 * fSideOffset / Math.Sin(dRadFrameSlant))
      Dim fLeftRightWidth As Single = CSng((fOuterWidth - fInnerWidth) / 2)
      Dim fDetailHeight As Single = CSng(fFrameHeight - fSillOffset - fHeadOffset)

      ' The daylight opening layer gets fill value 2, and every other layer gets 0.
      If bDOCreated Then
        PF = 2
      Else
        PF = 0
      End If

      Dim oPR As New DorroTo.RenderControl.Primes.DrawRegion(PF)

      ' The daylight opening pass writes into the Glass set up on the previous glass pass, so the
      ' glass pass must come first.
      If bDOCreated Then
        oGlass.DOStartX = fStartDetailX
        oGlass.DOStartY = fStartDetailY
        oGlass.DOWidth = fOuterWidth
        oGlass.DOHeight = fDetailHeight
      ElseIf bGlassCreated Then
        ' Init the glass array
        If bNewGlass Then
          oGlass = New Glass()
        Else
          oGlass = glass.Item(0)
        End If
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()

        oGlass.StartX = fStartDetailX
        oGlass.StartY = fStartDetailY
        oGlass.Width = fOuterWidth
        oGlass.Height = fDetailHeight
      End If

      ' The outline runs from bottom left up the left slant, across the top, down the right slant
      ' and back along the base. Each edge is also stored in the glass or daylight opening segment
      ' list on the matching pass.
      oPR.AddLine(fStartDetailX, fStartDetailY, fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight)

      If bDOCreated Then
        oGlass.DOSegments.AddLineSegment(fStartDetailX, fStartDetailY, fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight)
      ElseIf bGlassCreated Then
        oGlass.GlassSegments.AddLineSegment(fStartDetailX, fStartDetailY, fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight)
      End If

      oPR.AddLine(fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight, fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight)

      If bDOCreated Then
        oGlass.DOSegments.AddLineSegment(fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight, fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight)
      ElseIf bGlassCreated Then
        oGlass.GlassSegments.AddLineSegment(fStartDetailX + fLeftRightWidth, fStartDetailY + fDetailHeight, fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight)
      End If

      oPR.AddLine(fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight, fStartDetailX + fOuterWidth, fStartDetailY)

      If bDOCreated Then
        oGlass.DOSegments.AddLineSegment(fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight, fStartDetailX + fOuterWidth, fStartDetailY)
      ElseIf bGlassCreated Then
        oGlass.GlassSegments.AddLineSegment(fStartDetailX + fLeftRightWidth + fInnerWidth, fStartDetailY + fDetailHeight, fStartDetailX + fOuterWidth, fStartDetailY)
      End If

      oPR.AddLine(fStartDetailX + fOuterWidth, fStartDetailY, fStartDetailX, fStartDetailY)

      If bDOCreated Then
        oGlass.DOSegments.AddLineSegment(fStartDetailX + fOuterWidth, fStartDetailY, fStartDetailX, fStartDetailY)
      ElseIf bGlassCreated Then
        oGlass.GlassSegments.AddLineSegment(fStartDetailX + fOuterWidth, fStartDetailY, fStartDetailX, fStartDetailY)
      End If

      ' The Glass is added only once, at the end of its last pass. A reused Glass is already in
      ' the list.
      If bDOCreated And bNewGlass Then
        glass.Add(oGlass)
      End If

      ' The layer takes the name of the outline type chosen for this pass.
      Dim oLayer As New DorroTo.RenderControl.Primes.LayerContainer(sTypeLayer)
      oLayer.AddPrime(oPR)
      oALLayers.Add(oLayer)

      If bDOCreated Then bDone = False

      x += 1
    End While

    ' Layers reach the caller through oALLayers. The returned list is never filled.
    Return alReturn
  End Function


End Class
