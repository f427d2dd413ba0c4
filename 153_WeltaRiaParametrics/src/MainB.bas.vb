' Draws a parametric multi-panel bifold door as named layer containers appended to the caller's
' oALLayers: an outer frame, an inset panel area, and for each panel its outline, glass and
' daylight-opening rectangles plus an optional operation symbol. Dimensions come from the m_AL
' parameter lookup (.f for numbers, .sB for the operation string). Each panel's glass and
' daylight-opening geometry is also written into a Glass record in the shared glass list, which is
' reused across calls when it already holds enough records. DrawRectangleRegen supplies every
' rectangle outline, and DrawArrow supplies the filled arrow used for panel operations.
Imports System.Drawing
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Public Class MultiBifoldDoor
    Inherits Parametric

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Layers are added to oALLayers in a fixed order: outside frame, frame-to-panel area, then for
    ''' each panel its outline, glass and daylight-opening layers and, when the operation string
    ''' qualifies, its operation layer. The value this method returns is the local oDrawLayers list,
    ''' which receives no layers here.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim oCharsToSplitWith() As Char
        Dim bIsSplit As Boolean
        Dim bIsPipeSplitWith As Boolean

        Dim nGlassSillOffset() As Single
        Dim nGlassLeftSideOffset() As Single
        Dim nGlassRightSideOffset() As Single
        Dim nGlassHeadOffset() As Single

        Dim nDOSillOffset() As Single
        Dim nDOLeftSideOffset() As Single
        Dim nDORightSideOffset() As Single
        Dim nDOHeadOffset() As Single

        Dim nFrameWidth As Single
        Dim nFrameHeight As Single

        Dim nFrameToGlassSillOffset As Single
        Dim nFrameToGlassLeftSideOffset As Single
        Dim nFrameToGlassRightSideOffset As Single
        Dim nFrameToGlassHeadOffset As Single

        Dim nPanelXOffset As Single
        Dim nPanelYOffset As Single
        Dim nPartitionFrameStartX As Single
        Dim nPartitionFrameStartY As Single

        Dim nCurrGStartX As Single
        Dim nCurrGStartY As Single
        Dim nCurrGEndX As Single
        Dim nCurrGEndY As Single

        Dim bCreateGlass As Boolean

        Dim oDrawLayers As ArrayList = New ArrayList
        Dim nFlipCount As Integer = 0

        ' The panel count is read as a Single and drives array bounds and loop limits. Zero or a
        ' negative count returns before anything is added to oALLayers or glass.
        Dim nNumPanels As Single = m_AL("Number of Panels").f
        If nNumPanels <= 0 Then
            Return oDrawLayers
        End If

        Dim nPanelUBound As Single = nNumPanels - 1

        ' Glass records are reused by index only when the list already holds at least one per
        ' panel. Otherwise a new list is made and filled with new records.
        If glass Is Nothing Then
            glass = New GlassList
            bCreateGlass = True
        ElseIf glass.Count < nNumPanels Then
            glass = New GlassList
            bCreateGlass = True
        Else
            bCreateGlass = False
        End If

        nFrameWidth = m_AL("Frame Width").f
        nFrameHeight = m_AL("Frame Height").f

        Dim oPanelPL As Object
        Dim oGlass As Glass
        Dim oOutsideFramePL As LayerContainer

        ' Each character of the operation string is taken as one panel's code, and a "|" marks the
        ' split between panels. The string is only acted on further down when it contains a pipe
        ' and is exactly one character longer than the panel count.
        Dim sPanelOperation As String = m_AL("Panel Operation").sB
        oCharsToSplitWith = sPanelOperation.ToCharArray()
        bIsPipeSplitWith = sPanelOperation.Contains("|")

        Dim nPanelHeight As Single
        Dim nPanelWidth() As Single
        Dim nCurrEndX As Single
        Dim nCurrEndY As Single
        Dim nCurrStartX As Single
        Dim nCurrStartY As Single

        Dim nStartX As Single = m_AL("StartX").f
        Dim nStartY As Single = m_AL("StartY").f

        ' The outer frame rectangle is anchored at (StartX, StartY) with the full frame width and
        ' height. Its fill argument is 0, the same value used for the outline-only layers below.
        oOutsideFramePL = New LayerContainer("Outside Frame")
        oOutsideFramePL.AddPrime(DrawRectangleRegen(0, nStartX, nStartY, nFrameWidth, nFrameHeight))
        oALLayers.Add(oOutsideFramePL)

        ReDim nGlassSillOffset(nPanelUBound)
        ReDim nGlassLeftSideOffset(nPanelUBound)
        ReDim nGlassRightSideOffset(nPanelUBound)
        ReDim nGlassHeadOffset(nPanelUBound)
        ReDim nDOSillOffset(nPanelUBound)
        ReDim nDOLeftSideOffset(nPanelUBound)
        ReDim nDORightSideOffset(nPanelUBound)
        ReDim nDOHeadOffset(nPanelUBound)
        ReDim nPanelWidth(nPanelUBound)

        nFrameToGlassSillOffset = m_AL("Frame To Panel Sill Offset").f
        nFrameToGlassLeftSideOffset = m_AL("Frame To Panel Left Side Offset").f
        nFrameToGlassRightSideOffset = m_AL("Frame To Panel Right Side Offset").f
        nFrameToGlassHeadOffset = m_AL("Frame To Panel Head Offset").f

        ' Panel area is the frame minus the four frame-to-panel offsets. For example, StartX 0,
        ' frame width 3000, and left and right offsets of 50 give nPanelXOffset 50 and
        ' nPartitionFrameStartX 2950. Those two X values are the inner left and right edges; the
        ' two Y values are the inner sill and head edges.
        nPanelHeight = nFrameHeight - (nFrameToGlassHeadOffset + nFrameToGlassSillOffset)
        nPanelXOffset = nStartX + nFrameToGlassLeftSideOffset
        nPanelYOffset = nStartY + nFrameToGlassSillOffset
        nPartitionFrameStartX = nStartX + nFrameWidth - nFrameToGlassRightSideOffset
        nPartitionFrameStartY = nStartY + nFrameHeight - nFrameToGlassHeadOffset

        oPanelPL = New LayerContainer("Frame to Panel")

        Dim nCurrDOStartX As Single
        Dim nCurrDOStartY As Single
        Dim nCurrDOEndX As Single
        Dim nCurrDOEndY As Single

        Dim sGlassOperation As String

        ' Width and height are taken as the distance from the inset start corner to the far inner
        ' edges, so this rectangle exactly encloses the row of panels placed below.
        oPanelPL.AddPrime(DrawRectangleRegen(0, nPanelXOffset, nPanelYOffset, _
                                     nPartitionFrameStartX - nPanelXOffset, _
                                     nPartitionFrameStartY - nPanelYOffset))

        oALLayers.Add(oPanelPL)

        ' Glass offsets use the same keys for every panel, so all panels share one value.
        ' Daylight-opening offsets are looked up per panel by number, e.g. "Panel 2 Daylight
        ' Opening Sill Offset".
        For nPanel As Integer = 1 To nNumPanels
            Dim nIndex As Integer = nPanel - 1

            nGlassSillOffset(nIndex) = m_AL("Glass Sill Offset").f
            nGlassLeftSideOffset(nIndex) = m_AL("Glass Left Side Offset").f
            nGlassRightSideOffset(nIndex) = m_AL("Glass Right Side Offset").f
            nGlassHeadOffset(nIndex) = m_AL("Glass Head Offset").f

            nDOSillOffset(nIndex) = m_AL("Panel " & nPanel.ToString & " Daylight Opening Sill Offset").f
            nDOLeftSideOffset(nIndex) = m_AL("Panel " & nPanel.ToString & " Daylight Opening Left Side Offset").f
            nDORightSideOffset(nIndex) = m_AL("Panel " & nPanel.ToString & " Daylight Opening Right Side Offset").f
            nDOHeadOffset(nIndex) = m_AL("Panel " & nPanel.ToString & " Daylight Opening Head Offset").f

            ' Every panel gets an equal share of the inner width. For example, (3000 - (50 + 50))
            ' / 4 = 725 per panel.
            nPanelWidth(nIndex) = (nFrameWidth - (nFrameToGlassLeftSideOffset + nFrameToGlassRightSideOffset)) / nNumPanels
        Next

        ' bIsSplit stays False until a "|" is consumed from the operation string. From then on,
        ' panels whose code is not R, L or N get an "R" arrow instead of an "L" one.
        bIsSplit = False

        For nPanel As Integer = 1 To nNumPanels
            Dim nIndex As Integer = nPanel - 1

            Dim oPanelInsidePL As LayerContainer = New LayerContainer("Panel " & nPanel.ToString)
            Dim oPanelGlassPL As LayerContainer = New LayerContainer("Panel " & nPanel.ToString & " Glass")
            Dim oPanelDOPL As LayerContainer = New LayerContainer("Panel " & nPanel.ToString & " Daylight Opening")

            ' The first panel starts at the inset corner, and each later panel starts where the
            ' previous one ended in X, keeping the same Y. With the numbers above, panel 1 spans X
            ' 50 to 775 and panel 2 spans 775 to 1500. Glass is then inset inside each panel by
            ' the shared glass offsets.
            Select Case nIndex
                Case 0
                    nCurrStartX = nPanelXOffset
                    nCurrStartY = nPanelYOffset
                    nCurrEndX = nPanelXOffset + nPanelWidth(nIndex)
                    nCurrEndY = nPanelYOffset + nPanelHeight
                    nCurrGStartX = nCurrStartX + nGlassLeftSideOffset(nIndex)
                    nCurrGStartY = nCurrStartY + nGlassSillOffset(nIndex)
                    nCurrGEndX = nCurrStartX + nPanelWidth(nIndex) - nGlassRightSideOffset(nIndex)
                    nCurrGEndY = nCurrStartY + nPanelHeight - nGlassHeadOffset(nIndex)
                Case Else
                    nCurrStartX = nCurrEndX
                    nCurrStartY = nCurrStartY
                    nCurrEndX = nCurrStartX + nPanelWidth(nIndex)
                    nCurrEndY = nCurrStartY + nPanelHeight
                    nCurrGStartX = nCurrStartX + nGlassLeftSideOffset(nIndex)
                    nCurrGStartY = nCurrStartY + nGlassSillOffset(nIndex)
                    nCurrGEndX = nCurrStartX + nPanelWidth(nIndex) - nGlassRightSideOffset(nIndex)
                    nCurrGEndY = nCurrStartY + nPanelHeight - nGlassHeadOffset(nIndex)
            End Select

            ' The daylight opening is inset inside the glass rectangle, not inside the panel
            ' outline, so its edges are panel edge plus glass offset plus daylight-opening offset.
            nCurrDOStartX = nCurrGStartX + nDOLeftSideOffset(nIndex)
            nCurrDOStartY = nCurrGStartY + nDOSillOffset(nIndex)
            nCurrDOEndX = nCurrGEndX - nDORightSideOffset(nIndex)
            nCurrDOEndY = nCurrGEndY - nDOHeadOffset(nIndex)

            'Rectangle for Outer Boundary of Panel
            oPanelInsidePL.AddPrime(DrawRectangleRegen(0, nCurrStartX, nCurrStartY, nCurrEndX - nCurrStartX, nCurrEndY - nCurrStartY))

            'Rectangle for Glass Boundary of Panel
            oPanelGlassPL.AddPrime(DrawRectangleRegen(0, nCurrGStartX, nCurrGStartY, nCurrGEndX - nCurrGStartX, nCurrGEndY - nCurrGStartY))

            'Filled rectangle over the Daylight Opening on the Daylight Opening layer
            oPanelDOPL.AddPrime(DrawRectangleRegen(2, nCurrDOStartX, nCurrDOStartY, nCurrDOEndX - nCurrDOStartX, nCurrDOEndY - nCurrDOStartY))

            If Not oPanelInsidePL Is Nothing Then oALLayers.Add(oPanelInsidePL)
            If Not oPanelGlassPL Is Nothing Then oALLayers.Add(oPanelGlassPL)
            If Not oPanelDOPL Is Nothing Then oALLayers.Add(oPanelDOPL)

            'Fill Glass Boundary of Panel
            If bCreateGlass Then oGlass = New Glass() Else oGlass = glass(nIndex)

            ' A reused record still holds the previous call's primes and segments. Without these
            ' clears, each call would append another set of four edges to it.
            oGlass.oPC.ClearPrimes()
            oGlass.GlassSegments.Clear()
            oGlass.DOSegments.Clear()

            ' Both segment lists trace the same path as DrawRectangleRegen: up the start-X edge,
            ' along the far-Y edge, back down the far-X edge, then along the start-Y edge to
            ' close.
            oGlass.GlassShape = WindowTypes.eLineSegmentCurve
            oGlass.StartX = nCurrGStartX
            oGlass.StartY = nCurrGStartY
            oGlass.Width = nCurrGEndX - nCurrGStartX
            oGlass.Height = nCurrGEndY - nCurrGStartY

            oGlass.GlassSegments.AddLineSegment(nCurrGStartX, nCurrGStartY, nCurrGStartX, nCurrGEndY)
            oGlass.GlassSegments.AddLineSegment(nCurrGStartX, nCurrGEndY, nCurrGEndX, nCurrGEndY)
            oGlass.GlassSegments.AddLineSegment(nCurrGEndX, nCurrGEndY, nCurrGEndX, nCurrGStartY)
            oGlass.GlassSegments.AddLineSegment(nCurrGEndX, nCurrGStartY, nCurrGStartX, nCurrGStartY)

            oGlass.DOStartX = nCurrDOStartX
            oGlass.DOStartY = nCurrDOStartY
            oGlass.DOWidth = nCurrDOEndX - nCurrDOStartX
            oGlass.DOHeight = nCurrDOEndY - nCurrDOStartY

            oGlass.DOSegments.AddLineSegment(nCurrDOStartX, nCurrDOStartY, nCurrDOStartX, nCurrDOEndY)
            oGlass.DOSegments.AddLineSegment(nCurrDOStartX, nCurrDOEndY, nCurrDOEndX, nCurrDOEndY)
            oGlass.DOSegments.AddLineSegment(nCurrDOEndX, nCurrDOEndY, nCurrDOEndX, nCurrDOStartY)
            oGlass.DOSegments.AddLineSegment(nCurrDOEndX, nCurrDOStartY, nCurrDOStartX, nCurrDOStartY)

            ' Only newly built records are appended, so glass(nIndex) lines up with panel nIndex.
            ' When records are reused, they stay in place and are only overwritten.
            If bCreateGlass Then glass.Add(oGlass)

            ' Cleared for each panel so an arrow direction chosen for one panel is not drawn again
            ' on the next.
            sGlassOperation = String.Empty

            Dim oPanOpPL As LayerContainer = New LayerContainer("Panel " & nPanel.ToString & " Operation")

            ' The three points of a chevron: two corners on one side of the daylight opening and
            ' the mid-height point of the opposite side.
            Dim aDoorSymbolXs(2) As Single
            Dim aDoorSymbolYs(2) As Single

            Dim oOperationPL As LayerContainer = New LayerContainer("Operation")

            oPanOpPL.ClearPrimes()

            ' The operation layer is built only when the string has one code per panel plus one
            ' pipe. For example, "LR|RL" works for four panels. A string of the wrong length, or
            ' one with no pipe, draws no operation layer for any panel.
            If bIsPipeSplitWith AndAlso oCharsToSplitWith.Length = nNumPanels + 1 Then
                ' nFlipCount is the read position in the string. Meeting the pipe sets the split
                ' flag and steps past it, so the panel reads the following character. A second
                ' pipe would add another extra step, and the last panel could then index past the
                ' end of the array.
                If oCharsToSplitWith(nFlipCount) = "|" Then
                    bIsSplit = True
                    nFlipCount += 1
                End If
                Select Case oCharsToSplitWith(nFlipCount)

                    ' Lines run from the start-X corners to the middle of the opposite edge. For a
                    ' daylight opening from (100,100) to (700,400), the apex is at (700,250).
                    Case "R"c
                        aDoorSymbolXs(0) = nCurrDOStartX
                        aDoorSymbolYs(0) = nCurrDOStartY

                        aDoorSymbolXs(1) = nCurrDOEndX
                        aDoorSymbolYs(1) = nCurrDOStartY + (nCurrDOEndY - nCurrDOStartY) / 2

                        aDoorSymbolXs(2) = nCurrDOStartX
                        aDoorSymbolYs(2) = nCurrDOEndY

                        oPanOpPL.AddPrime(New DrawLine(aDoorSymbolXs(0), aDoorSymbolYs(0), aDoorSymbolXs(1), _
                                                        aDoorSymbolYs(1), 0.0, Color.White, 1))
                        oPanOpPL.AddPrime(New DrawLine(aDoorSymbolXs(1), aDoorSymbolYs(1), aDoorSymbolXs(2), _
                                                        aDoorSymbolYs(2), 0.0, Color.White, 1))
                    ' Mirror image of "R": the lines run from the end-X corners to the mid-height
                    ' point of the start-X edge.
                    Case "L"c
                        aDoorSymbolXs(0) = nCurrDOEndX
                        aDoorSymbolYs(0) = nCurrDOStartY

                        aDoorSymbolXs(1) = nCurrDOStartX
                        aDoorSymbolYs(1) = nCurrDOStartY + (nCurrDOEndY - nCurrDOStartY) / 2

                        aDoorSymbolXs(2) = nCurrDOEndX
                        aDoorSymbolYs(2) = nCurrDOEndY

                        oPanOpPL.AddPrime(New DrawLine(aDoorSymbolXs(0), aDoorSymbolYs(0), _
                                                       aDoorSymbolXs(1), aDoorSymbolYs(1), _
                                                       0.0, Color.White, 1))
                        oPanOpPL.AddPrime(New DrawLine(aDoorSymbolXs(1), aDoorSymbolYs(1), _
                                                       aDoorSymbolXs(2), aDoorSymbolYs(2), _
                                                       0.0, Color.White, 1))

                    ' "N" leaves the operation layer with no primes. The empty layer is still
                    ' added below.
                    Case "N"c

                    ' Any other code becomes a filled arrow whose direction depends only on
                    ' whether the pipe has been passed. For example, with "XX|XX", panels 1 and 2
                    ' get "L" arrows and panels 3 and 4 get "R" arrows.
                    Case Else
                        If bIsSplit = False Then
                            sGlassOperation = "L"
                        Else
                            sGlassOperation = "R"
                        End If
                End Select

                If sGlassOperation.Length > 0 Then
                    ' The arrow is sized and centred within the daylight opening, and uses fill
                    ' argument 3.
                    oPanOpPL.AddPrime(DrawArrow(3, nCurrDOStartX, nCurrDOStartY, _
                                                        nCurrDOEndX - nCurrDOStartX, nCurrDOEndY - nCurrDOStartY, _
                                                        sGlassOperation))
                End If

                If Not oPanOpPL Is Nothing Then oALLayers.Add(oPanOpPL)

                ' Advances past this panel's code. Together with the pipe step above, four panels
                ' plus one pipe use all five characters.
                nFlipCount += 1

            End If
        Next

        Return oDrawLayers
    End Function
    ''' <summary>
    ''' Builds a closed four-edge region from (RStartX, RStartY) spanning RWidth by RHeight. It goes
    ''' along +Y first, then +X, then back to the start. A negative width or height is not rejected;
    ''' it just flips the direction of the outline. The fill value is passed straight to the
    ''' DrawRegion constructor.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal RStartX As Single, ByVal RStartY As Single, ByVal RWidth As Single, ByVal RHeight As Single) As Primes.DrawRegion
        Dim oRectangle As New Primes.DrawRegion(oFill)

        oRectangle.AddLine(RStartX, RStartY, RStartX, RStartY + RHeight)
        oRectangle.AddLine(RStartX, RStartY + RHeight, RStartX + RWidth, RStartY + RHeight)
        oRectangle.AddLine(RStartX + RWidth, RStartY + RHeight, RStartX + RWidth, RStartY)
        oRectangle.AddLine(RStartX + RWidth, RStartY, RStartX, RStartY)

        Return oRectangle
    End Function
    ''' <summary>
    ''' Returns a filled arrow outline centred in the given daylight-opening box. Its shape is
    ''' chosen by looking for substrings in Direction.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As Primes.DrawRegion
        Dim aHeight As Single
        Dim aWidth As Single
        Dim aEndX As Single
        Dim aEndY As Single
        Dim oDrawRegion As New Primes.DrawRegion(oFill)
        ' The arrow is a third of the box width and two thirds as tall as it is wide, capped at a
        ' third of the box height. For a 600 by 300 box, the width gives 200 by 133.3; that
        ' exceeds the cap of 100, so the arrow becomes 150 by 100.
        aWidth = DOWidth * 0.33333334F
        aHeight = aWidth * 2 / 3
        If aHeight >= DOHeight * 0.33333334F Then
            aHeight = DOHeight * 0.33333334F
            aWidth = aHeight * 3 / 2
        End If
        ' Centres the arrow across the width, and sets the middle line at half the box height. For
        ' the 600-wide example, (600 - 150) / 2 = 225 from the start X.
        aEndX = DOStartX + (DOWidth - aWidth) / 2
        aEndY = DOStartY + DOHeight / 2
        ' Branches are tried in order and the first substring found wins. Callers in this class
        ' pass only "L" or "R"; "R" matches none of the listed substrings and falls to the final
        ' Else. The outline spans ±aWidth/3 vertically, which is aHeight in both sizing cases.
        If InStr(Direction, "L") > 0 Then
            ' Left-pointing arrow: the tip is at (aEndX, aEndY), the head reaches aWidth/3 in X,
            ' and the shaft is aWidth/3 thick out to aEndX + aWidth. The seventh edge returns to
            ' the tip to close the region.
            oDrawRegion.AddLine(aEndX, aEndY, aEndX + aWidth / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 3, aEndX + aWidth / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 6, aEndX + aWidth, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth, aEndY + aWidth / 6, aEndX + aWidth, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 3, aEndX, aEndY)

        ElseIf InStr(Direction, "CL") > 0 Then
            oDrawRegion.AddLine(aEndX, aEndY, aEndX + aWidth / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 3, aEndX + aWidth / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 6, aEndX + aWidth / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 3, aEndX, aEndY)
        ElseIf InStr(Direction, "CR") > 0 Then
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 6, aEndX + aWidth / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 6, aEndX + aWidth * 2 / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 3, aEndX + aWidth, aEndY)
            oDrawRegion.AddLine(aEndX + aWidth, aEndY, aEndX + aWidth * 2 / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 3, aEndX + aWidth * 2 / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 6)
        ElseIf InStr(Direction, "Both") > 0 Then
            Dim aHalfWidth As Single = aWidth / 2
            oDrawRegion.AddLine(aEndX, aEndY, aEndX + aWidth / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY + aWidth / 3, aEndX + aWidth / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aHalfWidth / 3, aEndY + aWidth / 6, aEndX + aWidth * 2 / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aHalfWidth, aEndY + aWidth / 6, aEndX + aHalfWidth, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aHalfWidth, aEndY - aWidth / 6, aEndX + aWidth * 2 / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 6, aEndX + aWidth / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth / 3, aEndY - aWidth / 3, aEndX, aEndY)
            oDrawRegion.AddLine(aEndX + aHalfWidth, aEndY - aWidth / 6, aEndX + aHalfWidth, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 1.25, aEndY + aWidth / 6, aEndX + aWidth / 2, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 6, aEndX + aWidth * 2 / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 3, aEndX + aWidth, aEndY)
            oDrawRegion.AddLine(aEndX + aWidth, aEndY, aEndX + aWidth * 2 / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 3, aEndX + aWidth * 2 / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth / 2, aEndY - aWidth / 6, aEndX + aWidth / 2, aEndY - aWidth / 6)
        Else
            ' Right-pointing arrow: the shaft starts at aEndX and is aWidth/3 thick, the head
            ' begins at two thirds of the width, and the tip is at aEndX + aWidth on the middle
            ' line.
            oDrawRegion.AddLine(aEndX, aEndY - aWidth / 6, aEndX, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX, aEndY + aWidth / 6, aEndX + aWidth * 2 / 3, aEndY + aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 6, aEndX + aWidth * 2 / 3, aEndY + aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY + aWidth / 3, aEndX + aWidth, aEndY)
            oDrawRegion.AddLine(aEndX + aWidth, aEndY, aEndX + aWidth * 2 / 3, aEndY - aWidth / 3)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 3, aEndX + aWidth * 2 / 3, aEndY - aWidth / 6)
            oDrawRegion.AddLine(aEndX + aWidth * 2 / 3, aEndY - aWidth / 6, aEndX, aEndY - aWidth / 6)
        End If
        Return oDrawRegion
    End Function
End Class
