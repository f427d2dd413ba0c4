' Builds 3D mesh layers for two window shapes, a three-panel slider and an octagon, from a
' parametric item list, and adds them to the drawing section's container. Both routines read the
' frame size, depth, start point and glass offsets, and flip sash depth offsets when an interior
' view is requested. Shared helpers derive the frame and sash profile dimensions. Each routine
' then builds sash meshes first, frame meshes second and a rectangular hit-test layer last, and
' grille bars are drawn after that. The slider works out left, center and right glass rectangles
' from proportion settings, while the octagon derives its corner cut from width and height and
' builds eight quadrilateral pieces per component.
Imports System.Math
Imports System.Drawing
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

    'This covers the Passive, Handle and Operator???
    Private Sub DrawTripleSliderParametric3D(ByVal window As WeltaRia.AWindow, _
                                             ByVal drawingSection As WeltaRia.DrawingSection, _
                                             ByVal parameters As WeltaRia.ParametricItemList, _
                                             ByVal drawingInfo As DrawingInformation)

        ' Returning here adds no layers at all for this section, so a unit missing required 3D
        ' values draws nothing rather than a partial model.
        If IsMissingRequired3DParameters(parameters) Then Return

        Dim wallDepth As Single
        Dim WinWidth, WinHt As Single
        Dim SashProp As String = Nothing
        Dim FixedDirect As String

        'Frame textures
        Dim FrameSideTexture As String = Nothing
        Dim FrameSideTexWidth, FrameSideTexHeight As Single
        Dim FrameSillTexture As String = Nothing
        Dim FrameSillTexWidth, FrameSillTexHeight As Single

        'Sash Depth & Texture
        Dim SashDepth As Single
        Dim SashSideTexture As String = Nothing
        Dim SashSideTexWidth, SashSideTexHeight As Single

        'check for glass to sash offsets for passives
        Dim hasPassives As Boolean
        ' Depth positions of the left, center and right sashes at indices 0, 1 and 2; the ReDim
        ' below gives the array those three slots before it is filled.
        Dim sashDepthOffset() As Single
        Dim FrmWidth, FrmOffset, frmHeadRabbet As Single

        ' The texture variables declared above are handed to this helper and are later passed as
        ' the texture inputs of the frame and sash meshes.
        GetFrameSashTextures(parameters, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, _
                             FrameSillTexture, FrameSillTexWidth, FrameSillTexHeight, _
                             SashSideTexture, SashSideTexWidth, SashSideTexHeight)

        ' The result decides whether glass-to-sash offsets are read below; when it is False those
        ' arrays stay at zero, so each sash outline equals its glass rectangle.
        hasPassives = DrawSashLinesForUnit(window, parameters, "Left Glass to Sash Head Offset")

        'Lists of windows, given arrays of components at each position
        Dim lstOutsideSashes As New ArrayList
        Dim sashPrimes As New ArrayList

        'Key variables/parameters
        Dim TopRailHt As Single
        WinWidth = parameters.Item("Frame Width").F
        WinHt = parameters.Item("Frame Height").F

        If Not parameters.Item("Operation") Is Nothing Then
            FixedDirect = parameters.Item("Operation").SB
        End If
        SashProp = parameters.Item("Proportion Type").SB
        Dim interiorView As Boolean
        ' True only when the "Interior View" item exists and its text is "true" in any letter
        ' case; a missing item or any other text gives the exterior view.
        interiorView = (If(parameters.Item("Interior View") Is Nothing OrElse _
            Not parameters.Item("Interior View").SB.Equals("true", StringComparison.InvariantCultureIgnoreCase), 0, 1) = 1)

        ReDim sashDepthOffset(2)
        wallDepth = parameters.Item("Frame Depth").F

        'Upate SashDEpth for all the offsets
        SashDepth = parameters.Item("Sash Depth").F
        sashDepthOffset(0) = parameters.Item("Left Sash Depth Offset").F
        sashDepthOffset(1) = parameters.Item("Center Sash Depth Offset").F
        sashDepthOffset(2) = parameters.Item("Right Sash Depth Offset").F
        ' In interior view each offset is measured from the opposite face of the frame, e.g. frame
        ' depth 4, sash depth 1.5 and offset 0.5 give 4 - 1.5 - 0.5 = 2.
        If interiorView Then
            sashDepthOffset(0) = wallDepth - SashDepth - sashDepthOffset(0)
            sashDepthOffset(1) = wallDepth - SashDepth - sashDepthOffset(1)
            sashDepthOffset(2) = wallDepth - SashDepth - sashDepthOffset(2)
        End If


        Dim FrmDepth As Single
        Dim FrmStartX As Single = parameters.Item("StartX").F
        Dim FrmStartY As Single = parameters.Item("StartY").F
        'Glass to sash offsets for passives
        Dim sashLeftOff(2), sashRightOff(2), sashHeadOff(2), sashSillOff(2) As Single

        '******* Offsets for Frame ***********************
        Dim FrmSillOff(2), FrmSideOff(2), FrmInterLkOff(2), FrmHeadOff(2) As Single
        '**GLS_TO_FRM OFFSETS********************************************
        Dim OutGlsStY2(2), OutGlsStX2(2), FrmGlsStX3(2), OutGlsEnY2(2) As Single

        ' Across all three panels FrmSideOff holds the glass offset at the panel's left edge and
        ' FrmInterLkOff the offset at its right edge; the daylight arrays follow the same
        ' left/right pattern.
        FrmSillOff(0) = parameters.Item("Glass Left Sill Offset").F
        FrmSideOff(0) = parameters.Item("Glass Left Side Offset").F
        FrmInterLkOff(0) = parameters.Item("Glass Left Interlock Offset").F
        FrmHeadOff(0) = parameters.Item("Glass Left Head Offset").F

        '******* Offsets for Daylight Opening from Glass**************
        OutGlsStY2(0) = parameters.Item("Daylight Opening Left Sill Offset from Glass").F
        OutGlsStX2(0) = parameters.Item("Daylight Opening Left Side Offset from Glass").F
        FrmGlsStX3(0) = parameters.Item("Daylight Opening Left Interlock Offset from Glass").F
        OutGlsEnY2(0) = parameters.Item("Daylight Opening Left Head Offset from Glass").F

        If hasPassives Then
            sashHeadOff(0) = parameters.Item("Left Glass to Sash Head Offset").F
            sashSillOff(0) = parameters.Item("Left Glass to Sash Sill Offset").F
            sashLeftOff(0) = parameters.Item("Left Glass to Sash Side Offset").F
            ' The left passive uses its single side offset for both its left and right edges.
            sashRightOff(0) = sashLeftOff(0)
        End If

        FrmSillOff(1) = parameters.Item("Glass Center Sill Offset").F
        FrmSideOff(1) = parameters.Item("Glass Center Left Interlock Offset").F
        FrmInterLkOff(1) = parameters.Item("Glass Center Right Interlock Offset").F
        FrmHeadOff(1) = parameters.Item("Glass Center Head Offset").F

        OutGlsStY2(1) = parameters.Item("Daylight Opening Center Sill Offset from Glass").F
        OutGlsStX2(1) = parameters.Item("Daylight Opening Center Left Interlock Offset from Glass").F
        FrmGlsStX3(1) = parameters.Item("Daylight Opening Center Right Interlock Offset from Glass").F
        OutGlsEnY2(1) = parameters.Item("Daylight Opening Center Head Offset from Glass").F

        If hasPassives Then
            sashLeftOff(1) = parameters.Item("Center Glass to Sash Left Side Offset").F
            sashHeadOff(1) = parameters.Item("Center Glass to Sash Head Offset").F
            sashSillOff(1) = parameters.Item("Center Glass to Sash Sill Offset").F
            sashRightOff(1) = parameters.Item("Center Glass to Sash Right Side Offset").F
        End If

        FrmSillOff(2) = parameters.Item("Glass Right Sill Offset").F
        ' For the right panel the keys are swapped compared with the left panel, because this
        ' panel's left edge is the interlock and its right edge is the frame side.
        FrmSideOff(2) = parameters.Item("Glass Right Interlock Offset").F
        FrmInterLkOff(2) = parameters.Item("Glass Right Side Offset").F
        FrmHeadOff(2) = parameters.Item("Glass Right Head Offset").F

        OutGlsStY2(2) = parameters.Item("Daylight Opening Right Sill Offset from Glass").F
        OutGlsStX2(2) = parameters.Item("Daylight Opening Right Interlock Offset from Glass").F
        FrmGlsStX3(2) = parameters.Item("Daylight Opening Right Side Offset from Glass").F
        OutGlsEnY2(2) = parameters.Item("Daylight Opening Right Head Offset from Glass").F

        If hasPassives Then
            sashHeadOff(2) = parameters.Item("Right Glass to Sash Head Offset").F
            sashSillOff(2) = parameters.Item("Right Glass to Sash Sill Offset").F
            sashRightOff(2) = parameters.Item("Right Glass to Sash Side Offset").F
            ' The right passive mirrors its single side offset onto its left edge.
            sashLeftOff(2) = sashRightOff(2)
        End If

        'PARADIGM-10945
        Dim PVRight, PVLeft As Single
        ' PVLeft and PVRight end up as the widths of the left and right panels and TopRailHt as
        ' the center panel width; if neither text matches, all three stay 0 and every panel is
        ' laid out from zero widths.
        If InStr(SashProp, "Proportion") > 0 Then
            'Sash Window
            If InStr(SashProp, "Flanker") > 0 Then
                ' Flanker case: the sides are given and the center takes the rest, e.g. width 72
                ' with sides 18 and 18 leaves a center of 36.
                PVLeft = parameters.Item("Left Proportion").F
                PVRight = parameters.Item("Right Proportion").F
                TopRailHt = WinWidth - PVLeft - PVRight
            Else
                ' Otherwise the center is given and the rest is split evenly, e.g. center 30 of
                ' width 72 gives 21 per side.
                TopRailHt = parameters.Item("Center Proportion").F
                PVLeft = (WinWidth - TopRailHt) / 2
                PVRight = PVLeft
            End If

        ElseIf InStr(SashProp, "Glass Width") > 0 Then

            ' Here the proportion is a side panel's glass width, so the panel width adds the left
            ' panel's edge offsets, e.g. 1 + 20 + 1.5 = 22.5, giving a center of 72 - 45 = 27;
            ' both sides use the left panel's offsets.
            PVLeft = FrmSideOff(0) + parameters.Item("Proportion").F + FrmInterLkOff(0)
            PVRight = PVLeft
            TopRailHt = WinWidth - PVLeft - PVRight

        End If

        'Redimension the sash/glass arrays accordingly
        '** Frm GLS Start X and End X
        Dim GlsStX(2), GlsStY(2), GlsEnX(2), GlsEnY(2) As Single

        ' The left glass runs from the frame's left edge plus its side offset to the panel
        ' boundary StartX + PVLeft minus its interlock offset, e.g. StartX 0, PVLeft 21 and
        ' offsets 1 and 1.5 give 1 to 19.5.
        GlsStX(0) = FrmStartX + FrmSideOff(0)
        GlsStY(0) = FrmStartY + FrmSillOff(0)
        GlsEnX(0) = FrmStartX + PVLeft - FrmInterLkOff(0)
        GlsEnY(0) = FrmStartY + WinHt - FrmHeadOff(0)

        'Center
        GlsStX(1) = GlsEnX(0) + FrmInterLkOff(0) + FrmSideOff(1)
        GlsStY(1) = FrmStartY + FrmSillOff(1)
        ' The center glass begins at the left panel boundary StartX + PVLeft plus its own left
        ' offset, and ends at the right panel boundary minus its right interlock offset.
        GlsEnX(1) = FrmStartX + WinWidth - PVRight - FrmInterLkOff(1)
        GlsEnY(1) = FrmStartY + WinHt - FrmHeadOff(1)

        'Right
        GlsStX(2) = FrmStartX + WinWidth - PVRight + FrmSideOff(2)
        GlsStY(2) = FrmStartY + FrmSillOff(2)
        ' The right glass starts at the boundary StartX + WinWidth - PVRight plus its interlock
        ' offset and ends at the frame's right edge minus its side offset.
        GlsEnX(2) = FrmStartX + WinWidth - FrmInterLkOff(2)
        GlsEnY(2) = FrmStartY + WinHt - FrmHeadOff(2)


        'We now have all the offsets to get our frame and sash dimensions
        SetFrameDimensionsForSlider(hasPassives, _
                            sashDepthOffset, FrmSillOff, FrmSideOff, FrmInterLkOff, FrmHeadOff, _
                            sashLeftOff, sashRightOff, sashHeadOff, sashSillOff, _
                            FrmWidth, FrmOffset, frmHeadRabbet, FrmDepth)

        ' FrmWidth, FrmOffset, frmHeadRabbet and FrmDepth, which come from the frame helper call
        ' just above, feed only the frame mesh built after this loop.
        Dim sashIndex As Integer = 0
        Dim SashWidth, SashOffset, SashLeftHead, SashLeftOffset As Single
        'Loop for each sash
        Do
            ' The profile values are recomputed from each panel's daylight and glass-to-sash
            ' offsets on every pass, so each of the three sashes gets its own profile.
            SetSashDimensions(OutGlsStY2(sashIndex), OutGlsStX2(sashIndex), FrmGlsStX3(sashIndex), OutGlsEnY2(sashIndex), _
                            sashLeftOff(sashIndex), sashRightOff(sashIndex), sashHeadOff(sashIndex), sashSillOff(sashIndex), _
                            SashWidth, SashOffset, SashLeftHead, SashLeftOffset)


            Dim sashStartX, sashHeight, sashNewWd As Single
            Dim sashNewOffset, sashTop As Single
            ' The sash outline is the glass rectangle grown by the glass-to-sash offsets, e.g.
            ' glass x 1 to 19.5 with side offsets 0.75 gives start 0.25 and width 0.75 + 0.75 +
            ' 18.5 = 20; glass y 1 to 47 with sill and head 0.5 gives bottom 0.5 and height 47.
            sashStartX = GlsStX(sashIndex) - sashLeftOff(sashIndex)
            sashNewWd = sashLeftOff(sashIndex) + sashRightOff(sashIndex) + (GlsEnX(sashIndex) - GlsStX(sashIndex))
            sashNewOffset = GlsStY(sashIndex) - sashSillOff(sashIndex)
            sashTop = GlsEnY(sashIndex) + sashHeadOff(sashIndex)
            sashHeight = sashTop - sashNewOffset

            ' One "Sash" layer per panel, so three sash layers come before the frame layer in
            ' sashPrimes.
            Dim lc As New DorroTo.RenderControl.Primes.LayerContainer("Sash")
            ' Sashes pass the negated depth offset, the sash side texture in both texture slots,
            ' and True for the flag that the frame call passes as False.
            For Each sash As DorroTo.RenderControl.Primes.Draw3DMesh In CreateRecangleSashMeshes(sashStartX, sashNewOffset, sashNewWd, sashHeight, _
                                                                                    SashWidth, SashOffset, SashLeftHead, SashLeftOffset, _
                                                                                    -sashDepthOffset(sashIndex), SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, _
                                                                                    SashSideTexture, SashSideTexWidth, SashSideTexHeight, True, interiorView)
                lc.AddPrime(sash)
            Next
            sashPrimes.Add(lc)
            sashIndex += 1
        Loop Until sashIndex > 2

        'plain rectangle shapes
        Dim FrameComps As New LayerContainer("Frame")
        ' The frame covers the full frame rectangle from depth 0 through the frame depth, and uses
        ' the side texture and then the sill texture.
        For Each rect As Draw3DMesh In CreateRecangleSashMeshes(FrmStartX, FrmStartY, WinWidth, WinHt, _
                                                                            FrmWidth, FrmOffset, frmHeadRabbet, FrmDepth, _
                                                                            0, wallDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, _
                                                                            FrameSillTexture, FrameSillTexWidth, FrameSillTexHeight, False, interiorView)
            FrameComps.AddPrime(rect)
        Next
        sashPrimes.Add(FrameComps)

        ' This hit-test layer is added after the frame; note that height comes before width in its
        ' arguments.
        sashPrimes.Add(GetRectangleHitTestLayer(FrmStartX, FrmStartY, WinHt, WinWidth, interiorView))

        ' The container for this drawing section comes from the window, and layers are added to it
        ' in list order: three sashes, then the frame, then the hit-test layer.
        Dim pc As DorroTo.RenderControl.Primes.PrimeContainer = window.GetPC(drawingSection)

        'add sash/frame to the actual win (same Win static sections though) 
        For Each anObj As Object In lstOutsideSashes
            pc.AddPrime(anObj)
        Next

        'add back
        For Each anLayer As Object In sashPrimes
            pc.AddLayer(anLayer)
        Next

        'grille drawing
        Dim sashDepthFactor(2) As Single
        ' Grille bars sit at the middle of each sash's depth, e.g. offset 2 and sash depth 1.5
        ' give 2.75.
        sashDepthFactor(0) = sashDepthOffset(0) + SashDepth / 2
        sashDepthFactor(1) = sashDepthOffset(1) + SashDepth / 2
        sashDepthFactor(2) = sashDepthOffset(2) + SashDepth / 2

        If Not window.Grillepattern Is Nothing Then
            For Each gb As WeltaRia.GrilleBar In window.Grillepattern.GrilleBars
                Dim sashIndx As Integer = 0
                ' A bar lying wholly between the end of the left glass and the start of the right
                ' glass belongs to the center sash; otherwise a bar starting at or beyond the end
                ' of the center glass belongs to the right sash, and any other bar to the left
                ' sash.
                If gb.DrawStartX >= GlsEnX(0) AndAlso gb.DrawEndX <= GlsStX(2) Then
                    sashIndx = 1
                ElseIf gb.DrawStartX >= GlsEnX(1) Then
                    sashIndx = 2
                End If
                ' The decrement accumulates per sash, so bars in the same sash are never drawn at
                ' exactly the same depth; after three center bars the depth is 2.75 - 0.003 =
                ' 2.747.
                sashDepthFactor(sashIndx) -= 0.001F
                DrawGrilleBar3D(gb, drawingSection, parameters, sashDepthFactor(sashIndx))
            Next
        End If

        ' Shading is applied only when the parameter is present, and it runs after every layer has
        ' been added to the container it receives.
        If Not parameters.Item("Background Color Shading") Is Nothing Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters.Item("Background Color Shading").SB)
        End If
    End Sub

    ''' <summary>
    ''' Builds an octagonal unit inside the frame's bounding rectangle: one sash layer and one frame
    ''' layer, each made of four straight pieces and four 45-degree diagonal pieces, then a hit-test
    ''' layer and the grille.
    ''' </summary>
    Private Sub DrawOctagonParametric3D(ByVal window As WeltaRia.AWindow, _
                                        ByVal drawingSection As WeltaRia.DrawingSection, _
                                        ByVal parameters As WeltaRia.ParametricItemList, _
                                        ByVal drawingInfo As DrawingInformation)

        If IsMissingRequired3DParameters(parameters) Then Return

        ' 22.5 and 67.5 degrees; tan(22.5°) ≈ 0.4142 relates an octagon's edge length to its
        ' width.
        Const angle1 As Double = PI / 8
        Const angle2 As Double = 3 * PI / 8

        Dim sideOffset, sideFactor, height, nhaHt, halfNhaHt As Single
        Dim FrameSideTexture As String = Nothing
        Dim FrameSideTexWidth, FrameSideTexHeight As Single
        Dim FrameSillTexture As String = Nothing
        Dim FrameSillTexWidth, FrameSillTexHeight As Single

        Dim WinDepth, SashDepth As Single
        Dim SashSideTexture As String = Nothing
        Dim SashSideTexWidth, SashSideTexHeight As Single

        GetFrameSashTextures(parameters, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, _
                             FrameSillTexture, FrameSillTexWidth, FrameSillTexHeight, _
                             SashSideTexture, SashSideTexWidth, SashSideTexHeight)

        Dim hasPassives As Boolean
        hasPassives = DrawSashLinesForUnit(window, parameters, "Glass to Sash Left Side Offset")

        Dim lstSashAndFrame As New ArrayList
        Dim frameWidth As Single
        Dim paneSideOffset As Single
        Dim SashSideOffset, SashLeftThick As Single
        Dim frameSideRabbet, sashSideRabbet As Single

        Dim interiorView As Boolean
        interiorView = (If(parameters.Item("Interior View") Is Nothing OrElse _
            Not parameters.Item("Interior View").SB.Equals("true", StringComparison.InvariantCultureIgnoreCase), 0, 1) = 1)

        'set some default values
        frameWidth = parameters.Item("Frame Width").F
        height = parameters.Item("Frame Height").F
        WinDepth = parameters.Item("Frame Depth").F

        ' Sash depth offset, flipped to measure from the opposite face in interior view in the
        ' same way as the slider.
        SashLeftThick = parameters.Item("Sash Depth Offset").F
        SashDepth = parameters.Item("Sash Depth").F
        If interiorView Then
            SashLeftThick = WinDepth - SashDepth - SashLeftThick
        End If

        Dim FrmStartX, FrmStartY As Single
        FrmStartX = parameters.Item("StartX").F
        FrmStartY = parameters.Item("StartY").F

        ' A missing glass side offset leaves 0.
        If Not parameters.Item("Glass Side Offset") Is Nothing Then
            paneSideOffset = parameters.Item("Glass Side Offset").F
        End If

        ' The first key is preferred, the second is a fallback, and 0 is used when neither exists.
        If Not parameters.Item("Glass to Daylight Opening Side Offset") Is Nothing Then
            sideOffset = parameters.Item("Glass to Daylight Opening Side Offset").F
        ElseIf Not parameters.Item("Daylight Opening Side Offset from Glass") Is Nothing Then
            sideOffset = parameters.Item("Daylight Opening Side Offset from Glass").F
        End If

        If hasPassives Then
            SashSideOffset = parameters.Item("Glass to Sash Left Side Offset").F
        End If

        ' The octagon uses one offset value for all four sides, and frameSideRabbet, which the
        ' geometry below uses for every edge, is the variable handed in for each result.
        SetFrameDimensions(window, hasPassives, _
                           paneSideOffset, paneSideOffset, paneSideOffset, paneSideOffset, _
                           SashSideOffset, SashSideOffset, SashSideOffset, SashSideOffset, _
                           frameSideRabbet, frameSideRabbet, frameSideRabbet, frameSideRabbet)

        SetSashDimensions(sideOffset, sideOffset, sideOffset, sideOffset, _
                            SashSideOffset, SashSideOffset, SashSideOffset, SashSideOffset, _
                            sashSideRabbet, sashSideRabbet, sashSideRabbet, sashSideRabbet)

        ' sideFactor is the corner cut measured along both x and y, sized so the shorter dimension
        ' gets a regular-octagon edge: width 48 and height 60 give nhaHt 19.88, sideFactor 14.06
        ' and a vertical edge of 60 - 28.12 = 31.88; width 60 and height 48 give the same values
        ' with the roles of the axes swapped.
        If height >= frameWidth Then
            nhaHt = CSng(frameWidth * Tan(angle1))
            halfNhaHt = nhaHt + height - frameWidth
            sideFactor = (frameWidth - nhaHt) / 2
        Else
            halfNhaHt = CSng(height * Tan(angle1))
            nhaHt = halfNhaHt + frameWidth - height
            sideFactor = (height - halfNhaHt) / 2
        End If

        Dim sideNHA As Double = Sqrt(0.5)
        ' Insetting a 135-degree corner by a rabbet moves the inner corner along the edge by
        ' rabbet / tan(67.5°), e.g. a rabbet of 2 gives about 0.83, so the straight and diagonal
        ' pieces meet on a common mitre.
        Dim frmSideFactor As Single = CSng(frameSideRabbet / Tan(angle2))
        Dim sashSideFactor As Single = CSng(sashSideRabbet / Tan(angle2))

        '"we" draws rectangles on the sash
        Dim sashComps As New LayerContainer("Sash")
        Dim p1, p2, p3, p4 As System.Drawing.PointF

        'we will create the 8 sides for each of the unit components and pass the values to the graphics method
        p1 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        ' Each sash piece's outer edge lies on the frame's inner edge, inset by frameSideRabbet,
        ' and its inner edge lies a further sashSideRabbet inward, with its ends pulled in by the
        ' matching side factors.
        p2 = New PointF(FrmStartX + frameSideRabbet + sashSideRabbet, FrmStartY + height - sideFactor - frmSideFactor - sashSideFactor)
        p3 = New PointF(FrmStartX + frameSideRabbet + sashSideRabbet, FrmStartY + sideFactor + frmSideFactor + sashSideFactor)
        p4 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        ' Sash pieces use the negated sash offset, the sash depth and the sash side texture.
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p2 = New PointF(FrmStartX + frameWidth - frameSideRabbet - sashSideRabbet, FrmStartY + sideFactor + frmSideFactor + sashSideFactor)
        p3 = New PointF(FrmStartX + frameWidth - frameSideRabbet - sashSideRabbet, FrmStartY + height - sideFactor - frmSideFactor - sashSideFactor)
        p4 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + height - frameSideRabbet)
        p2 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor - sashSideFactor, FrmStartY + height - frameSideRabbet - sashSideRabbet)
        p3 = New PointF(FrmStartX + sideFactor + frmSideFactor + sashSideFactor, FrmStartY + height - frameSideRabbet - sashSideRabbet)
        p4 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + height - frameSideRabbet)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + frameSideRabbet)
        p2 = New PointF(FrmStartX + sideFactor + frmSideFactor + sashSideFactor, FrmStartY + frameSideRabbet + sashSideRabbet)
        p3 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor - sashSideFactor, FrmStartY + frameSideRabbet + sashSideRabbet)
        p4 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + frameSideRabbet)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        ' The diagonal pieces join the ends of the neighbouring straight pieces, so their corner
        ' points repeat those already used above.
        p1 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + height - frameSideRabbet)
        p2 = New PointF(FrmStartX + sideFactor + frmSideFactor + sashSideFactor, FrmStartY + height - frameSideRabbet - sashSideRabbet)
        p3 = New PointF(FrmStartX + frameSideRabbet + sashSideRabbet, FrmStartY + height - sideFactor - frmSideFactor - sashSideFactor)
        p4 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        p2 = New PointF(FrmStartX + frameWidth - frameSideRabbet - sashSideRabbet, FrmStartY + height - sideFactor - frmSideFactor - sashSideFactor)
        p3 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor - sashSideFactor, FrmStartY + height - frameSideRabbet - sashSideRabbet)
        p4 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + height - frameSideRabbet)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + frameSideRabbet)
        p2 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor - sashSideFactor, FrmStartY + frameSideRabbet + sashSideRabbet)
        p3 = New PointF(FrmStartX + frameWidth - frameSideRabbet - sashSideRabbet, FrmStartY + sideFactor + frmSideFactor + sashSideFactor)
        p4 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p2 = New PointF(FrmStartX + frameSideRabbet + sashSideRabbet, FrmStartY + sideFactor + frmSideFactor + sashSideFactor)
        p3 = New PointF(FrmStartX + sideFactor + frmSideFactor + sashSideFactor, FrmStartY + frameSideRabbet + sashSideRabbet)
        p4 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + frameSideRabbet)
        sashComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, -SashLeftThick, SashDepth, SashSideTexture, SashSideTexWidth, SashSideTexHeight, False, interiorView))

        lstSashAndFrame.Add(sashComps)

        Dim FrameComps As New LayerContainer("Frame")

        ' Frame pieces have their outer edges on the bounding rectangle and their inner edges
        ' inset by frameSideRabbet, using the same piece order as the sash.
        p1 = New PointF(FrmStartX, FrmStartY + height - sideFactor)
        p2 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        p3 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p4 = New PointF(FrmStartX, FrmStartY + sideFactor)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth, FrmStartY + sideFactor)
        p2 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p3 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        p4 = New PointF(FrmStartX + frameWidth, FrmStartY + height - sideFactor)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - sideFactor, FrmStartY + height)
        p2 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + height - frameSideRabbet)
        p3 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + height - frameSideRabbet)
        p4 = New PointF(FrmStartX + sideFactor, FrmStartY + height)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + sideFactor, FrmStartY)
        p2 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + frameSideRabbet)
        p3 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + frameSideRabbet)
        p4 = New PointF(FrmStartX + frameWidth - sideFactor, FrmStartY)
        ' The bottom straight piece is the only frame piece that uses the sill texture.
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSillTexture, FrameSillTexWidth, FrameSillTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + sideFactor, FrmStartY + height)
        p2 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + height - frameSideRabbet)
        p3 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        p4 = New PointF(FrmStartX, FrmStartY + height - sideFactor)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth, FrmStartY + height - sideFactor)
        p2 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + height - sideFactor - frmSideFactor)
        p3 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + height - frameSideRabbet)
        p4 = New PointF(FrmStartX + frameWidth - sideFactor, FrmStartY + height)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX + frameWidth - sideFactor, FrmStartY)
        p2 = New PointF(FrmStartX + frameWidth - sideFactor - frmSideFactor, FrmStartY + frameSideRabbet)
        p3 = New PointF(FrmStartX + frameWidth - frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p4 = New PointF(FrmStartX + frameWidth, FrmStartY + sideFactor)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        p1 = New PointF(FrmStartX, FrmStartY + sideFactor)
        p2 = New PointF(FrmStartX + frameSideRabbet, FrmStartY + sideFactor + frmSideFactor)
        p3 = New PointF(FrmStartX + sideFactor + frmSideFactor, FrmStartY + frameSideRabbet)
        p4 = New PointF(FrmStartX + sideFactor, FrmStartY)
        FrameComps.AddPrime(CreateStraightComponentMesh(p1, p2, p3, p4, 0, WinDepth, FrameSideTexture, FrameSideTexWidth, FrameSideTexHeight, False, interiorView))

        lstSashAndFrame.Add(FrameComps)
        ' The hit-test layer covers the whole bounding rectangle, corners included.
        lstSashAndFrame.Add(GetRectangleHitTestLayer(FrmStartX, FrmStartY, height, frameWidth, interiorView))

        Dim pc As DorroTo.RenderControl.Primes.PrimeContainer = window.GetPC(drawingSection)

        ' Layers are added as sash, then frame, then hit test.
        For Each anObj As Object In lstSashAndFrame
            pc.AddLayer(anObj)
        Next

        ' The grille receives the single sash's offset and depth, so it is placed relative to that
        ' sash.
        DrawGrilleForWindow3D(window, drawingSection, parameters, SashLeftThick, SashDepth)

    End Sub

    ''' <summary>
    ''' The base version returns a new empty dictionary on every call; overriding classes can supply
    ''' entries.
    ''' </summary>
    Public Overridable Function Get3DImageParameters(ByVal Params As WeltaRia.Get3DImageParametersParam) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)
    End Function
    ''' <summary>
    ''' By default the drawing product type is the window's own product type.
    ''' </summary>
    Public Overridable Function GetDrawingProductType(ByVal window As WeltaRia.AWindow) As WeltaRia.ProductTypes
        Return window.ProductType
    End Function
    ''' <summary>
    ''' Same default for a window set, which returns the set's own product type.
    ''' </summary>
    Public Overridable Function GetDrawingProductType(ByVal windowset As WeltaRia.AWindowset) As WeltaRia.ProductTypes
        Return windowset.ProductType
    End Function

End Class
