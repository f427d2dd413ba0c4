' Builds a rectangular window in 3D as textured meshes: a frame and one sash per unit, each made
' of four mitred members. For a single-unit window, glass, daylight-opening and sash offsets are
' read from the parameter list. They are turned into frame and sash member widths, and the sash is
' placed inside the frame's inner opening. A multi-unit window is drawn once, when its last unit
' is processed, from offsets gathered for every unit, and neighbouring sashes meet halfway between
' their glass edges. Both paths add sash layers, then the frame layer, then a hit-test rectangle
' to the section's prime container, and only then draw grilles and optional background shading.
Imports WeltaRia
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Returns four meshes in this order: left stile, right stile, head rail and sill rail. The
    ''' sill sits on the startY edge and the head on the startY + height edge, which is why the
    ''' inner corners near startY use sillRailWidth and those near startY + height use
    ''' headRailWidth. Each member is a quadrilateral whose inner corners are inset by both the
    ''' stile and the rail width, so neighbouring members meet on a diagonal at every corner.
    ''' </summary>
    Private Function CreateRecangleSashMeshes(
        ByVal startX As Single,
        ByVal startY As Single,
        ByVal width As Single,
        ByVal height As Single,
        ByVal leftStileWidth As Single,
        ByVal rightStileWidth As Single,
        ByVal headRailWidth As Single,
        ByVal sillRailWidth As Single,
        ByVal frontFaceZ As Single,
        ByVal depth As Single,
        ByVal headSideTextureFileName As String,
        ByVal headSideTextureWidth As Single,
        ByVal headSideTextureHeight As Single,
        ByVal sillTextureFileName As String,
        ByVal sillTextureWidth As Single,
        ByVal sillTextureHeight As Single,
        ByVal includeOuterEdge As Boolean,
        ByVal mirrorX As Boolean) As List(Of DorroTo.RenderControl.Primes.Draw3DMesh)

        ' Each member is given as outer start, inner start, inner end, outer end. Taken in the
        ' order left, sill, right, head, the four members walk once around the rectangle in one
        ' rotational direction.
        Dim outerStart As PointF, innerStart As PointF, innerEnd As PointF, outerEnd As PointF
        Dim frame As List(Of DorroTo.RenderControl.Primes.Draw3DMesh)
        Dim leftTopVertex As New PointF(startX, startY)
        Dim rightTopVertex As New PointF(startX + width, startY)
        Dim leftBottomVertex As New PointF(startX, startY + height)
        Dim rightBottomVertex As New PointF(startX + width, startY + height)
        ' Inner corners for startX=0, startY=0, width=100, height=200, stiles 5, sill 6, head 4:
        ' leftTopInner (5,6), rightTopInner (95,6), leftBottomInner (5,196), rightBottomInner
        ' (95,196).
        Dim leftTopInner As New PointF(startX + leftStileWidth, startY + sillRailWidth)
        Dim rightTopInner As New PointF(startX + width - rightStileWidth, startY + sillRailWidth)
        Dim leftBottomInner As New PointF(startX + leftStileWidth, startY + height - headRailWidth)
        Dim rightBottomInner As New PointF(startX + width - rightStileWidth, startY + height - headRailWidth)
        frame = New List(Of DorroTo.RenderControl.Primes.Draw3DMesh)
        'Left stile, right stile, head rail and sill rail
        outerStart = leftBottomVertex
        ' Left stile runs from the startY + height corner back to the startY corner along x =
        ' startX.
        innerStart = leftBottomInner
        innerEnd = leftTopInner
        outerEnd = leftTopVertex
        frame.Add(CreateStraightComponentMesh(outerStart, innerStart, innerEnd, outerEnd, _
                                              frontFaceZ, depth, headSideTextureFileName, headSideTextureWidth, _
                                              headSideTextureHeight, includeOuterEdge, mirrorX))
        ' Right stile runs from the startY corner to the startY + height corner.
        outerStart = rightTopVertex
        innerStart = rightTopInner
        innerEnd = rightBottomInner
        outerEnd = rightBottomVertex
        frame.Add(CreateStraightComponentMesh(outerStart, innerStart, innerEnd, outerEnd, _
                                                frontFaceZ, depth, headSideTextureFileName, headSideTextureWidth, _
                                                headSideTextureHeight, includeOuterEdge, mirrorX))
        ' This member lies along startY + height and so uses headRailWidth, although it takes the
        ' same head/side texture as the stiles.
        outerStart = rightBottomVertex
        innerStart = rightBottomInner
        innerEnd = leftBottomInner
        outerEnd = leftBottomVertex
        frame.Add(CreateStraightComponentMesh(outerStart, innerStart, innerEnd, outerEnd, _
                                                frontFaceZ, depth, headSideTextureFileName, headSideTextureWidth, _
                                                headSideTextureHeight, includeOuterEdge, mirrorX))
        ' Sill member along startY; it is the only one of the four that takes the sill texture.
        outerStart = leftTopVertex
        innerStart = leftTopInner
        innerEnd = rightTopInner
        outerEnd = rightTopVertex
        frame.Add(CreateStraightComponentMesh(outerStart, innerStart, innerEnd, outerEnd, _
                                                frontFaceZ, depth, sillTextureFileName, sillTextureWidth, _
                                                sillTextureHeight, includeOuterEdge, mirrorX))

        Return frame
    End Function

    ''' <summary>
    ''' Draws a one-unit rectangular window. Offsets are gathered from parameters, frame and sash
    ''' member widths are derived from them, and the sash meshes, frame meshes and hit-test area are
    ''' added as layers to the section's prime container.
    ''' </summary>
    Private Sub DrawRectangleParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        'If this is a multi-unit window, the actual drawing of all the units is done by the DrawRectangleMultiParametric3D function
        If drawingInfo.UnitWide > 1 Then
            ' The multi-unit routine draws the whole assembly, so this routine must not draw
            ' anything for such windows.
            DrawRectangleMultiParametric3D(window, drawingSection, parameters, drawingInfo)
            Return
        End If

        ' Without the required 3D parameters nothing is drawn, and none of the lookups below run.
        If Me.IsMissingRequired3DParameters(parameters) Then Return

        Dim sashGlassPresent As Boolean
        Dim frameThickness As Single
        Dim glassToFrameHeadOffset As Single, glassToFrameSillOffset As Single
        Dim glassToFrameLeftSideOffset As Single, glassToFrameRightSideOffset As Single
        Dim glassToSashHeadOffset As Single, glassToSashSillOffset As Single
        Dim glassToSashLeftSideOffset As Single, glassToSashRightSideOffset As Single

        Dim glassToSashNHeadOffset As Single, glassToSashNSillOffset As Single, glassToSashNRightSideOffset As Single, glassToSashNLeftSideOffset As Single
        Dim startXf As Single, startYf As Single, frameWidthf As Single, frameHeightf As Single

        Dim hitTestInfo As ArrayList
        Dim halfFrameThick As Single
        Dim depth As Single
        Dim frameLeftStileWidth As Single, frameRightStileWidth As Single, frameHeadRailWidth As Single, frameSillRailWidth As Single
        Dim sashLeftStileWidth As Single, sashRightStileWidth As Single, sashHeadRailWidth As Single, sashSillRailWidth As Single
        Dim sashHeight As Single, sashWidth As Single
        Dim startDrawXPosition As Single, startDrawYPosition As Single

        'Get the Surface Texture Files for the Frame and the Sash
        Dim frameFrontFace As String = Nothing
        Dim frameFrontFaceTextureWidth As Single
        Dim frameFrontFaceTextureHeight As Single
        Dim frameSillFace As String = Nothing
        Dim frameSillFaceTextureWidth As Single, frameSillFaceTextureHeight As Single
        Dim sashFace As String = Nothing
        Dim sashFaceTextureWidth As Single, sashFaceTextureHeight As Single

        ' The texture names and sizes come back through the arguments after parameters. The frame
        ' gets a front-face texture and a separate sill texture, while the sash uses one texture
        ' for all four members.
        Call GetFrameSashTextures(parameters, frameFrontFace, frameFrontFaceTextureWidth, frameFrontFaceTextureHeight, frameSillFace, frameSillFaceTextureWidth, frameSillFaceTextureHeight, sashFace, sashFaceTextureWidth, sashFaceTextureHeight)

        ' The returned flag controls whether the glass-to-sash offsets are read further down. When
        ' it is False they stay at zero.
        sashGlassPresent = DrawSashLinesForUnit(window, parameters, "Glass to Sash Head Offset")
        hitTestInfo = New ArrayList()
        frameThickness = parameters("Frame Depth").f
        ' The sash sits at this offset in front of the frame's zero plane; its Z is negated when
        ' the sash meshes are built.
        halfFrameThick = parameters("Sash Depth Offset").f
        depth = parameters("Sash Depth").f
        Dim interiorViewBlnValue As Boolean = (Not (parameters("Interior View") Is Nothing) AndAlso (parameters("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase)))

        If (interiorViewBlnValue) Then
            ' For an interior view the sash offset is measured from the other face of the frame.
            ' Example: frame depth 5, sash depth 2 and offset 1 give 5 - 2 - 1 = 2.
            halfFrameThick = frameThickness - depth - halfFrameThick
        End If

        frameWidthf = parameters("Frame Width").f
        frameHeightf = parameters("Frame Height").f
        startXf = parameters("StartX").f
        startYf = parameters("StartY").f
        'Check to see if the user specifified the offsets for the glass or just the daylight opening
        'If they brought in a parameter for glass then use that, else use the calculation for a
        'default daylight opening.
        If Not (parameters("Glass Sill Offset") Is Nothing) Then
            'Offset for the glass
            glassToFrameSillOffset = parameters("Glass Sill Offset").f
            If (parameters("Glass Side Offset") Is Nothing) Then
                glassToFrameLeftSideOffset = parameters("Glass Left Side Offset").f
                glassToFrameRightSideOffset = parameters("Glass Right Side Offset").f
            Else
                glassToFrameLeftSideOffset = parameters("Glass Side Offset").f
                glassToFrameRightSideOffset = glassToFrameLeftSideOffset
            End If
            glassToFrameHeadOffset = parameters("Glass Head Offset").f
        End If

        ' Two naming schemes are accepted for the daylight-opening offsets, and the first one wins
        ' when both are present. If neither is present, all four stay at zero.
        If Not IsNothing(parameters("Glass to Daylight Opening Sill Offset")) Then
            glassToSashNSillOffset = parameters("Glass to Daylight Opening Sill Offset").f
            If (parameters("Glass to Daylight Opening Side Offset") Is Nothing) Then
                glassToSashNLeftSideOffset = parameters("Glass to Daylight Opening Left Side Offset").f
                glassToSashNRightSideOffset = parameters("Glass to Daylight Opening Right Side Offset").f
            Else
                glassToSashNLeftSideOffset = parameters("Glass to Daylight Opening Side Offset").f
                glassToSashNRightSideOffset = glassToSashNLeftSideOffset
            End If
            glassToSashNHeadOffset = parameters("Glass to Daylight Opening Head Offset").f
        ElseIf Not parameters("Daylight Opening Sill Offset from Glass") Is Nothing Then
            glassToSashNSillOffset = parameters("Daylight Opening Sill Offset from Glass").f
            If (parameters("Daylight Opening Side Offset from Glass") Is Nothing) Then
                glassToSashNLeftSideOffset = parameters("Daylight Opening Left Side Offset from Glass").f
                glassToSashNRightSideOffset = parameters("Daylight Opening Right Side Offset from Glass").f
            Else
                glassToSashNLeftSideOffset = parameters("Daylight Opening Side Offset from Glass").f
                glassToSashNRightSideOffset = glassToSashNLeftSideOffset
            End If
            glassToSashNHeadOffset = parameters("Daylight Opening Head Offset from Glass").f
        End If

        If (sashGlassPresent) Then
            glassToSashHeadOffset = parameters("Glass to Sash Head Offset").f
            glassToSashSillOffset = parameters("Glass to Sash Sill Offset").f
            ' A shared side offset is used only when it exists and is not exactly 1. A value of 1
            ' falls through to the separate left and right lookups, just as a missing value does.
            If (parameters("Glass to Sash Side Offset") IsNot Nothing AndAlso parameters("Glass to Sash Side Offset").f <> 1) Then
                glassToSashLeftSideOffset = parameters("Glass to Sash Side Offset").f
                glassToSashRightSideOffset = glassToSashLeftSideOffset
            Else
                glassToSashRightSideOffset = parameters("Glass to Sash Right Side Offset").f
                glassToSashLeftSideOffset = parameters("Glass to Sash Left Side Offset").f
            End If
        End If

        ' The last four arguments are read back below as the frame member widths, so this call is
        ' where they get their values. The glass-to-sash offsets passed in are zero when no sash
        ' glass is present.
        SetFrameDimensions(window, sashGlassPresent, glassToFrameSillOffset, glassToFrameLeftSideOffset, glassToFrameRightSideOffset, glassToFrameHeadOffset, glassToSashLeftSideOffset, glassToSashRightSideOffset, _
                           glassToSashHeadOffset, glassToSashSillOffset, frameLeftStileWidth, frameRightStileWidth, frameHeadRailWidth, frameSillRailWidth)

        ' Fills the sash member widths from the daylight-opening offsets and the glass-to-sash
        ' offsets. The order matters, because the sash rectangle computed next depends on the
        ' frame widths set by the previous call.
        SetSashDimensions(glassToSashNSillOffset, glassToSashNLeftSideOffset, glassToSashNRightSideOffset, _
                          glassToSashNHeadOffset, glassToSashLeftSideOffset, glassToSashRightSideOffset, glassToSashHeadOffset, _
                          glassToSashSillOffset, sashLeftStileWidth, sashRightStileWidth, sashHeadRailWidth, sashSillRailWidth)

        'Calculate the size and the start positions of the sash.
        sashWidth = frameWidthf - frameLeftStileWidth - frameRightStileWidth
        ' The sash fills the frame's inner opening. Example: frame width 36 at X 10 with 2-unit
        ' stiles gives a sash 32 wide starting at X 12.
        startDrawXPosition = startXf + frameLeftStileWidth
        startDrawYPosition = startYf + frameSillRailWidth
        sashHeight = frameHeightf - frameHeadRailWidth - frameSillRailWidth

        Dim sashLayer As New DorroTo.RenderControl.Primes.LayerContainer("Sash")
        ' Sash members sit at Z = -halfFrameThick with the sash depth. The same sash texture is
        ' passed for both the head/side and the sill slots, and in the interior view the meshes
        ' are mirrored in X.
        For Each i As DorroTo.RenderControl.Primes.Draw3DMesh In (CreateRecangleSashMeshes(startDrawXPosition, startDrawYPosition, sashWidth, sashHeight, _
                   sashLeftStileWidth, sashRightStileWidth, sashHeadRailWidth, sashSillRailWidth, _
                                       -halfFrameThick, _
                   depth, sashFace, sashFaceTextureWidth, sashFaceTextureHeight, sashFace, sashFaceTextureWidth, sashFaceTextureHeight, False, interiorViewBlnValue))
            sashLayer.AddPrime(i)
        Next
        hitTestInfo.Add(sashLayer)

        Dim frameFrontFaceLayer As New DorroTo.RenderControl.Primes.LayerContainer("Frame")

        ' The frame is built at Z = 0, spans the full frame depth and uses the frame's own
        ' front-face and sill textures.
        For Each i As DorroTo.RenderControl.Primes.Draw3DMesh In (CreateRecangleSashMeshes(startXf, startYf, frameWidthf, frameHeightf, _
                    frameLeftStileWidth, frameRightStileWidth, frameHeadRailWidth, frameSillRailWidth, 0, _
                    frameThickness, frameFrontFace, frameFrontFaceTextureWidth, frameFrontFaceTextureHeight, frameSillFace, frameSillFaceTextureWidth, frameSillFaceTextureHeight, False, interiorViewBlnValue))
            frameFrontFaceLayer.AddPrime(i)
        Next

        ' Layers go into the container in this order: sash, frame, hit-test rectangle.
        hitTestInfo.Add(frameFrontFaceLayer)

        'Getting the frame's outer rectangle and setting the hit test area to be clicked
        hitTestInfo.Add(GetRectangleHitTestLayer(startXf, startYf, frameHeightf, frameWidthf, interiorViewBlnValue))

        ' Every collected layer is added to the prime container for the given section. The
        ' background-shading step below works on this container, so it has to run after these
        ' additions.
        Dim pc As DorroTo.RenderControl.Primes.PrimeContainer = window.GetPC(drawingSection)
        For Each hitTestInfoItem As Object In hitTestInfo
            pc.AddLayer(hitTestInfoItem)
        Next

        ' Grilles are placed using the same sash offset and depth, so they follow the sash,
        ' including its interior-view position.
        DrawGrilleForWindow3D(window, drawingSection, parameters, halfFrameThick, depth)

        'If the 2d background color shading is present, set it - This method utilizes the color shading from the 2d hit test area 
        If (parameters("Background Color Shading") IsNot Nothing) Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters("Background Color Shading").sB)
        End If
    End Sub

    ''' <summary>
    ''' Builds every unit of a side-by-side window in one pass. It then draws a shared frame around
    ''' all the units.
    ''' </summary>
    Private Sub DrawRectangleMultiParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        ' The method is reached once per unit, but it only draws on the call for the last unit. By
        ' then every unit's parameters are available in drawingInfo.
        If drawingInfo.CurrentUnitProcessing <> drawingInfo.UnitWide Then Return

        If Me.IsMissingRequired3DParameters(parameters) Then Return

        Dim glassToFrameSillOffsetArr() As Single, glassToFrameLeftSideOffsetArr() As Single
        Dim glassToFrameRightSideOffsetArr() As Single, glassToFrameHeadOffsetArr() As Single
        Dim glassToSashNSillOffsetArr() As Single, glassToSashNLeftSideOffsetArr() As Single
        Dim glassToSashNRightSideOffsetArr() As Single, glassToSashNHeadOffsetArr() As Single
        Dim sashXMinArr() As Single, sashYMinArr() As Single, sashXMaxArr() As Single, sashYMaxArr() As Single
        Dim glassToFrameSetSkinnyLeftSideOffsetArr() As Single, glassToFrameSetSkinnyRightSideOffsetArr() As Single
        Dim glassToFrameSetSkinnyHeadOffsetArr() As Single, glassToFrameSetSkinnySillOffsetArr() As Single

        Dim startXf As Single, startYf As Single, frameWidthf As Single, frameHeightf As Single
        Dim hitTestInfo As ArrayList = New ArrayList()
        Dim frameThickness As Single
        Dim frameLeftStileWidth As Single, frameRightStileWidth As Single, frameHeadRailWidth As Single, frameSillRailWidth As Single
        Dim halfFrameThick As Single
        Dim depth As Single

        'Get the Surface Texture Files for the Frame and the Sash
        Dim frameFrontFace As String = Nothing
        Dim frameFrontFaceTextureWidth As Single
        Dim frameFrontFaceTextureHeight As Single
        Dim frameSillFace As String = Nothing
        Dim frameSillFaceTextureWidth As Single, frameSillFaceTextureHeight As Single
        Dim sashFace As String = Nothing
        Dim sashFaceTextureWidth As Single, sashFaceTextureHeight As Single
        Call GetFrameSashTextures(parameters, frameFrontFace, frameFrontFaceTextureWidth, frameFrontFaceTextureHeight, frameSillFace, frameSillFaceTextureWidth, frameSillFaceTextureHeight, sashFace, sashFaceTextureWidth, sashFaceTextureHeight)

        Dim sashLayer As DorroTo.RenderControl.Primes.LayerContainer

        frameThickness = parameters("Frame Depth").f
        halfFrameThick = parameters("Sash Depth Offset").f
        depth = parameters("Sash Depth").f
        ' halfFrameThick is mirrored for the interior view in the same way as in the single-unit
        ' path.
        Dim interiorView As Boolean = (Not (parameters("Interior View") Is Nothing) AndAlso (parameters("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase)))

        Dim mirrorX As Integer = Convert.ToInt32(IIf(interiorView, -1, 1))
        If (interiorView) Then
            halfFrameThick = frameThickness - depth - halfFrameThick
        End If

        frameWidthf = parameters("Frame Width").f
        frameHeightf = parameters("Frame Height").f
        startXf = parameters("StartX").f
        startYf = parameters("StartY").f

        'Initialize the arrays to hold the dimensions and offsets for the top-level unit dims
        ReDim glassToFrameSillOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameLeftSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameRightSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameHeadOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToSashNSillOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToSashNLeftSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToSashNRightSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToSashNHeadOffsetArr(drawingInfo.UnitWide - 1)

        'Collect the glass-to-frame and glass-to-daylight Opening dimensions for all the units 
        For unitCount As Integer = 1 To drawingInfo.UnitWide
            ' The per-unit reads follow the same rules as the single-unit path. A unit that has no
            ' glass sill offset keeps zero in all four glass-to-frame slots.
            If Not (drawingInfo.UnitParameters(unitCount)("Glass Sill Offset") Is Nothing) Then
                glassToFrameSillOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass Sill Offset").FloatValue
                If (drawingInfo.UnitParameters(unitCount)("Glass Side Offset") Is Nothing) Then
                    glassToFrameLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass Left Side Offset").FloatValue
                    glassToFrameRightSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass Right Side Offset").FloatValue
                Else
                    glassToFrameLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass Side Offset").FloatValue
                    glassToFrameRightSideOffsetArr(unitCount - 1) = glassToFrameLeftSideOffsetArr(unitCount - 1)
                End If
                glassToFrameHeadOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass Head Offset").FloatValue
            End If
            'Check to see if the user specifified the offsets for the glass or just the daylight opening
            'If they brought in a parameter for glass then use that, else use the calculation for a
            'default daylight opening.
            If Not IsNothing(drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Sill Offset")) Then
                glassToSashNSillOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Sill Offset").FloatValue
                If (drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Side Offset") Is Nothing) Then
                    glassToSashNLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Left Side Offset").FloatValue
                    glassToSashNRightSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Right Side Offset").FloatValue
                Else
                    glassToSashNLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Side Offset").FloatValue
                    glassToSashNRightSideOffsetArr(unitCount - 1) = glassToSashNLeftSideOffsetArr(unitCount - 1)
                End If
                glassToSashNHeadOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Glass to Daylight Opening Head Offset").FloatValue
            ElseIf Not (drawingInfo.UnitParameters(unitCount)("Daylight Opening Sill Offset from Glass") Is Nothing) Then
                glassToSashNSillOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Daylight Opening Sill Offset from Glass").FloatValue
                If (drawingInfo.UnitParameters(unitCount)("Daylight Opening Side Offset from Glass") Is Nothing) Then
                    glassToSashNLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Daylight Opening Left Side Offset from Glass").FloatValue
                    glassToSashNRightSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Daylight Opening Right Side Offset from Glass").FloatValue
                Else
                    glassToSashNLeftSideOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Daylight Opening Side Offset from Glass").FloatValue
                    glassToSashNRightSideOffsetArr(unitCount - 1) = glassToSashNLeftSideOffsetArr(unitCount - 1)
                End If
                glassToSashNHeadOffsetArr(unitCount - 1) = drawingInfo.UnitParameters(unitCount)("Daylight Opening Head Offset from Glass").FloatValue
            End If
        Next

        'To compute the Multi Unit dimensions, take the minimum of the dimensions for sill/head
        'glass-to-frame offset for all the units

        Dim overallGlassToFrameSillOffset As Single = Single.MaxValue
        ' Starting at Single.MaxValue means the first unit always sets the minimum. Example: sill
        ' offsets 3 and 2.5 give 2.5. A unit left at zero pulls the minimum down to zero.
        Dim overallGlassToFrameHeadOffset As Single = Single.MaxValue
        Dim index As Integer
        For index = 0 To glassToFrameSillOffsetArr.Length - 1
            If (overallGlassToFrameSillOffset > glassToFrameSillOffsetArr(index)) Then
                overallGlassToFrameSillOffset = glassToFrameSillOffsetArr(index)
            End If
            If (overallGlassToFrameHeadOffset > glassToFrameHeadOffsetArr(index)) Then
                overallGlassToFrameHeadOffset = glassToFrameHeadOffsetArr(index)
            End If
        Next

        ' The frame's left stile is sized from the first unit's left offset and its right stile
        ' from the last unit's right offset. The sill and head use the minimums across all units,
        ' and the last four arguments receive the frame member widths.
        SetDefaultFrameDimensionsForNonDirectSetUnit(overallGlassToFrameSillOffset, _
                                         glassToFrameLeftSideOffsetArr(0), _
                                         glassToFrameRightSideOffsetArr(glassToFrameRightSideOffsetArr.Length - 1), _
                                         overallGlassToFrameHeadOffset, _
                                         frameLeftStileWidth, _
                                         frameRightStileWidth, _
                                         frameHeadRailWidth, _
                                         frameSillRailWidth)

        ReDim sashXMinArr(drawingInfo.UnitWide - 1)
        ReDim sashYMinArr(drawingInfo.UnitWide - 1)
        ReDim sashXMaxArr(drawingInfo.UnitWide - 1)
        ReDim sashYMaxArr(drawingInfo.UnitWide - 1)

        Dim unitIndex As Integer

        'Calculate the glass edge positions of every unit
        For unitIndex = 0 To drawingInfo.UnitWide - 1
            ' Every unit's glass edges are measured from the edges of the whole frame. Example:
            ' frame X 0 to 60, unit 0 with left 2 and right 31 gives glass from 2 to 29; unit 1
            ' with left 31 and right 2 gives glass from 31 to 58.
            sashXMinArr(unitIndex) = startXf + glassToFrameLeftSideOffsetArr(unitIndex)
            sashXMaxArr(unitIndex) = startXf + frameWidthf - glassToFrameRightSideOffsetArr(unitIndex)
            sashYMinArr(unitIndex) = startYf + glassToFrameSillOffsetArr(unitIndex)
            sashYMaxArr(unitIndex) = startYf + frameHeightf - glassToFrameHeadOffsetArr(unitIndex)
        Next

        ReDim glassToFrameSetSkinnyLeftSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameSetSkinnyRightSideOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameSetSkinnyHeadOffsetArr(drawingInfo.UnitWide - 1)
        ReDim glassToFrameSetSkinnySillOffsetArr(drawingInfo.UnitWide - 1)

        For unitIndex = 0 To drawingInfo.UnitWide - 1
            If (unitIndex = 0) Then
                ' The outer sides of the end units reach the frame's inner edge: glass offset
                ' minus stile width. Example: 2 - 1.5 = 0.5.
                glassToFrameSetSkinnyLeftSideOffsetArr(unitIndex) = glassToFrameLeftSideOffsetArr(0) - frameLeftStileWidth
            Else
                ' Between units, each sash extends half the gap between the neighbouring glass
                ' edges, so adjacent sashes meet at its midpoint. Example: (31 - 29) / 2 = 1.
                glassToFrameSetSkinnyLeftSideOffsetArr(unitIndex) = (sashXMinArr(unitIndex) - sashXMaxArr(unitIndex - 1)) / 2
            End If
            If (unitIndex = drawingInfo.UnitWide - 1) Then
                glassToFrameSetSkinnyRightSideOffsetArr(unitIndex) = glassToFrameRightSideOffsetArr(drawingInfo.UnitWide - 1) - frameRightStileWidth
            Else
                glassToFrameSetSkinnyRightSideOffsetArr(unitIndex) = (sashXMinArr(unitIndex + 1) - sashXMaxArr(unitIndex)) / 2
            End If
            ' Subtracting the frame rail widths makes each sash's sill and head land exactly on
            ' the frame's inner rail edges, whatever the unit's own glass offset is.
            glassToFrameSetSkinnySillOffsetArr(unitIndex) = glassToFrameSillOffsetArr(unitIndex) - frameSillRailWidth
            glassToFrameSetSkinnyHeadOffsetArr(unitIndex) = glassToFrameHeadOffsetArr(unitIndex) - frameHeadRailWidth
        Next

        Dim sashLeftStileWidth As Single, sashRightStileWidth As Single, sashHeadRailWidth As Single, sashSillRailWidth As Single
        Dim glassToFrameSetSkinnyPositionLeft As Single, glassToFrameSetSkinnyPositionWidth As Single
        Dim glassToFrameSetSkinnyPositionTop As Single, glassToFrameSetSkinnyPositionBottom As Single, glassToFrameSetSkinnyPositionHeight As Single
        For unitIndex = 0 To drawingInfo.UnitWide - 1

            ' These "skinny" offsets take the place of the glass-to-sash offsets that the
            ' single-unit path passes here. The per-unit sash member widths therefore follow from
            ' how each sash was stretched.
            Call SetSashDimensions(glassToSashNSillOffsetArr(unitIndex), glassToSashNLeftSideOffsetArr(unitIndex), glassToSashNRightSideOffsetArr(unitIndex), _
                                   glassToSashNHeadOffsetArr(unitIndex), _
                                   glassToFrameSetSkinnyLeftSideOffsetArr(unitIndex), _
                                   glassToFrameSetSkinnyRightSideOffsetArr(unitIndex), _
                                   glassToFrameSetSkinnyHeadOffsetArr(unitIndex), _
                                   glassToFrameSetSkinnySillOffsetArr(unitIndex), _
                                   sashLeftStileWidth, sashRightStileWidth, sashHeadRailWidth, sashSillRailWidth)
            'Get the actual left position and the width of the sash
            glassToFrameSetSkinnyPositionLeft = sashXMinArr(unitIndex) - glassToFrameSetSkinnyLeftSideOffsetArr(unitIndex)
            ' Sash width is the glass width plus both extensions. Example: unit 0 has left 2 - 0.5
            ' = 1.5 and width 0.5 + 27 + 1 = 28.5, reaching 30. Unit 1 starts at 31 - 1 = 30, and
            ' with 27 + 1 + 0.5 it reaches 58.5, the frame's inner edge.
            glassToFrameSetSkinnyPositionWidth = glassToFrameSetSkinnyLeftSideOffsetArr(unitIndex) + glassToFrameSetSkinnyRightSideOffsetArr(unitIndex) + (sashXMaxArr(unitIndex) - sashXMinArr(unitIndex))

            'Get the actual top position and the height of the sash
            glassToFrameSetSkinnyPositionTop = sashYMinArr(unitIndex) - glassToFrameSetSkinnySillOffsetArr(unitIndex)
            ' Top works out to startYf + frameSillRailWidth and bottom to startYf + frameHeightf -
            ' frameHeadRailWidth. Every sash therefore has the same height.
            glassToFrameSetSkinnyPositionBottom = sashYMaxArr(unitIndex) + glassToFrameSetSkinnyHeadOffsetArr(unitIndex)
            glassToFrameSetSkinnyPositionHeight = glassToFrameSetSkinnyPositionBottom - glassToFrameSetSkinnyPositionTop

            ' Each unit gets its own "Sash" layer, so there is one sash layer per unit in the
            ' hit-test list ahead of the single frame layer.
            sashLayer = New DorroTo.RenderControl.Primes.LayerContainer("Sash")
            For Each i As DorroTo.RenderControl.Primes.Draw3DMesh In (CreateRecangleSashMeshes(glassToFrameSetSkinnyPositionLeft, glassToFrameSetSkinnyPositionTop, glassToFrameSetSkinnyPositionWidth, glassToFrameSetSkinnyPositionHeight, sashLeftStileWidth, sashRightStileWidth, sashHeadRailWidth, sashSillRailWidth, _
                           -halfFrameThick, _
                           depth, sashFace, sashFaceTextureWidth, sashFaceTextureHeight, sashFace, sashFaceTextureWidth, sashFaceTextureHeight, False, interiorView))
                sashLayer.AddPrime(i)
            Next
            hitTestInfo.Add(sashLayer)
        Next

        Dim frameFrontFaceLayer As New DorroTo.RenderControl.Primes.LayerContainer("Frame")

        ' There is one frame around all the units, with the stile and rail widths derived from the
        ' combined offsets.
        For Each i As DorroTo.RenderControl.Primes.Draw3DMesh In (CreateRecangleSashMeshes(startXf, startYf, frameWidthf, frameHeightf, _
                    frameLeftStileWidth, frameRightStileWidth, frameHeadRailWidth, frameSillRailWidth, 0, _
                    frameThickness, frameFrontFace, frameFrontFaceTextureWidth, frameFrontFaceTextureHeight, frameSillFace, frameSillFaceTextureWidth, frameSillFaceTextureHeight, False, interiorView))
            frameFrontFaceLayer.AddPrime(i)
        Next

        hitTestInfo.Add(frameFrontFaceLayer)

        'Getting the frame's outer rectangle and setting the hit test area to be clicked
        hitTestInfo.Add(GetRectangleHitTestLayer(startXf, startYf, frameHeightf, frameWidthf, interiorView))

        Dim pc As DorroTo.RenderControl.Primes.PrimeContainer = window.GetPC(drawingSection)
        For Each hitTestInfoItem As Object In hitTestInfo
            pc.AddLayer(hitTestInfoItem)
        Next

        ' Grilles are drawn from the top-level parameters, using the same sash offset and depth as
        ' the sashes.
        DrawGrilleForWindow3D(window, drawingSection, parameters, halfFrameThick, depth)

        'If the 2d background color shading is present, set it - This method utilizes the color shading from the 2d hit test area 
        If (parameters("Background Color Shading") IsNot Nothing) Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters("Background Color Shading").sB)
        End If
    End Sub

End Class
