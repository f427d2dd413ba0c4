' Builds 3D models of two sliding-window layouts, a four-panel unit and a two-panel unit, and
' places them in the window's prime container. Each routine reads sizes and offsets from the
' parametric list by key and works out a glass rectangle for each panel. It turns each glass
' rectangle into a sash rectangle and builds one "Sash" layer per panel, then one "Frame" layer
' and a hit-test layer over the whole frame. Last, it draws grille bars at the depth of the panel
' they fall in, and adds background shading if that parameter is present. DrawSashLinesForUnit
' must run before the glass-to-sash offsets are read, because its result decides whether they are
' read at all. SetFrameDimensionsForSlider must run before the frame mesh, which uses the nominal
' frame values it is given.
Imports System.Math
Imports ZALDETIA.BasicShapesLibrary
Imports ZALDETIA.ISDraw
Imports ZALDETIA.DataAccessInterface
Imports DorroTo.RenderControl.Primes
Imports System.Windows.Media
Imports System.Windows
Imports ZALDETIA.InterfaceLibrary
Imports ZALDETIA.CommonLibrary
Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary


#Region "3D"
    'PK.591
    Private Sub DrawQuadDoorParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        ' Returns before anything is built when IsMissingRequired3DParameters reports true, so no
        ' layer reaches the prime container.
        If IsMissingRequired3DParameters(parameters) Then Return
        Dim success As Boolean
        Dim inputSashDepth As Single

        Dim outputFrameDepth, outputSashDepth As Single

        ' Only the GetFrameSashTextures call can change these texture names and repeat counts
        ' before they reach the meshes; otherwise they stay Nothing and zero.
        Dim inputFrameTexture As String = Nothing
        Dim inputFrameTextureHorizontalRepeats, inputFrameTextureVerticalRepeats As Single
        Dim outputFrameTexture As String = Nothing
        Dim outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats As Single
        Dim outputSashTexture As String = Nothing
        Dim outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats As Single

        'Get texture parameters for frame and sash.
        GetFrameSashTextures(parameters, inputFrameTexture, inputFrameTextureHorizontalRepeats, _
                             inputFrameTextureVerticalRepeats, outputFrameTexture, _
                             outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats, _
                             outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats)

        ' Collects the four sash layers, then the frame layer, then the hit-test layer; they are
        ' handed to the container in that order.
        Dim resultingLayers As New ArrayList
        Dim operation As String = String.Empty
        If parameters("Operation") IsNot Nothing Then
            operation = parameters("Operation").SB
        End If
        ' An empty value, or one longer than four characters, falls back to XOOX. This gives one
        ' character per panel, as in the two-panel routine, where X marks an operating panel.
        If String.IsNullOrEmpty(operation) OrElse operation.Length > 4 Then
            operation = "XOOX"
        End If
        ' True only when "Interior View" exists and its text is "true" in any letter case; a
        ' missing item or any other text gives false.
        Dim insideView As Boolean = If(parameters("Interior View") Is Nothing OrElse Not parameters("Interior View").SB.Equals("true", StringComparison.InvariantCultureIgnoreCase), False, True)

        Dim frameWidth, frameHeight, frameDepth As Single
        frameWidth = parameters("Frame Width").F
        frameHeight = parameters("Frame Height").F
        frameDepth = parameters("Frame Depth").F

        'Get depth of sash trim, sash interlock style, sash welt/thickness
        inputSashDepth = parameters("Sash Depth").F

        ' Per-panel depth offsets, indexed left to right: 0 left, 1 left center, 2 right center, 3
        ' right.
        Dim sashDepthOffset(3) As Single
        sashDepthOffset(0) = parameters("Left Sash Depth Offset").F
        sashDepthOffset(1) = parameters("Left Center Sash Depth Offset").F
        sashDepthOffset(2) = parameters("Right Center Sash Depth Offset").F
        sashDepthOffset(3) = parameters("Right Sash Depth Offset").F

        ' For the interior view each offset is measured from the other face of the frame. Example:
        ' frame depth 4, sash depth 1.5 and offset 0.5 give 4 - 1.5 - 0.5 = 2, so the sash spans 2
        ' to 3.5 instead of 0.5 to 2.
        If insideView Then
            sashDepthOffset(0) = frameDepth - inputSashDepth - sashDepthOffset(0)
            sashDepthOffset(1) = frameDepth - inputSashDepth - sashDepthOffset(1)
            sashDepthOffset(2) = frameDepth - inputSashDepth - sashDepthOffset(2)
            sashDepthOffset(3) = frameDepth - inputSashDepth - sashDepthOffset(3)
        End If

        'Get frame line position information
        Dim startOffsetX, startOffsetY As Single 'offset of parent opening
        Dim frameNominalWidth, frameNominalHeight As Single
        Dim frameOffsetX, frameOffsetY As Single
        startOffsetX = parameters("StartX").F
        startOffsetY = parameters("StartY").F

        ' In these arrays the "Side" slot is always the gap on a panel's left glass edge and the
        ' "Interlock" slot the gap on its right edge, whatever key fills them.
        Dim glassFixedSillOffset(3) As Single
        Dim glassFixedSideOffset(3) As Single
        Dim glassFixedInterlockOffset(3) As Single
        Dim glassFixedHeadOffset(3) As Single

        'Daylight opening offset from glass lines
        Dim FoSillOffsetFromGlass(3) As Single
        Dim FoSideOffsetFromGlass(3) As Single
        Dim FoInterlockOffsetFromGlass(3) As Single
        Dim FoHeadOffsetFromGlass(3) As Single

        ' The outer panels 0 and 3 read the Fixed keys. Panel 3 swaps Side and Interlock so that
        ' its frame-side gap lands on the right.
        glassFixedSillOffset(0) = parameters("Glass Fixed Sill Offset").F
        glassFixedSideOffset(0) = parameters("Glass Fixed Side Offset").F
        glassFixedInterlockOffset(0) = parameters("Glass Fixed Interlock Offset").F
        glassFixedHeadOffset(0) = parameters("Glass Fixed Head Offset").F
        FoSillOffsetFromGlass(0) = parameters("Daylight Opening Fixed Sill Offset from Glass").F
        FoSideOffsetFromGlass(0) = parameters("Daylight Opening Fixed Side Offset from Glass").F
        FoInterlockOffsetFromGlass(0) = parameters("Daylight Opening Fixed Interlock Offset from Glass").F
        FoHeadOffsetFromGlass(0) = parameters("Daylight Opening Fixed Head Offset from Glass").F

        ' The middle panels read the Operating keys. Panel 1 has the interlock on its left and the
        ' astragal on its right, and panel 2 is the mirror image, so the two astragal gaps meet at
        ' the center.
        glassFixedSillOffset(1) = parameters("Glass Operating Sill Offset").F
        glassFixedSideOffset(1) = parameters("Glass Operating Interlock Offset").F
        glassFixedInterlockOffset(1) = parameters("Glass Operating Astragal Offset").F
        glassFixedHeadOffset(1) = parameters("Glass Operating Head Offset").F
        FoSillOffsetFromGlass(1) = parameters("Daylight Opening Operating Sill Offset from Glass").F
        FoSideOffsetFromGlass(1) = parameters("Daylight Opening Operating Interlock Offset from Glass").F
        FoInterlockOffsetFromGlass(1) = parameters("Daylight Opening Operating Astragal Offset from Glass").F
        FoHeadOffsetFromGlass(1) = parameters("Daylight Opening Operating Head Offset from Glass").F


        glassFixedSillOffset(2) = parameters("Glass Operating Sill Offset").F
        glassFixedSideOffset(2) = parameters("Glass Operating Astragal Offset").F
        glassFixedInterlockOffset(2) = parameters("Glass Operating Interlock Offset").F
        glassFixedHeadOffset(2) = parameters("Glass Operating Head Offset").F
        FoSillOffsetFromGlass(2) = parameters("Daylight Opening Operating Sill Offset from Glass").F
        FoSideOffsetFromGlass(2) = parameters("Daylight Opening Operating Astragal Offset from Glass").F
        FoInterlockOffsetFromGlass(2) = parameters("Daylight Opening Operating Interlock Offset from Glass").F
        FoHeadOffsetFromGlass(2) = parameters("Daylight Opening Operating Head Offset from Glass").F

        glassFixedSillOffset(3) = parameters("Glass Fixed Sill Offset").F
        glassFixedSideOffset(3) = parameters("Glass Fixed Interlock Offset").F
        glassFixedInterlockOffset(3) = parameters("Glass Fixed Side Offset").F
        glassFixedHeadOffset(3) = parameters("Glass Fixed Head Offset").F
        FoSillOffsetFromGlass(3) = parameters("Daylight Opening Fixed Sill Offset from Glass").F
        FoSideOffsetFromGlass(3) = parameters("Daylight Opening Fixed Interlock Offset from Glass").F
        FoInterlockOffsetFromGlass(3) = parameters("Daylight Opening Fixed Side Offset from Glass").F
        FoHeadOffsetFromGlass(3) = parameters("Daylight Opening Fixed Head Offset from Glass").F

        ' Optional overrides. "Glass Left Side Offset" replaces panel 0's left gap and "Glass
        ' Right Side Offset" replaces panel 3's right gap; when either item is missing, the Fixed
        ' Side value stays.
        Dim parameter As ParametricItem = Nothing
        parameter = parameters("Glass Left Side Offset")
        If parameter IsNot Nothing Then
            glassFixedSideOffset(0) = parameter.F
        End If
        parameter = parameters("Glass Right Side Offset")
        If parameter IsNot Nothing Then
            glassFixedInterlockOffset(3) = parameter.F
        End If


        ' Glass-to-sash gaps per panel. They stay zero unless DrawSashLinesForUnit returns True,
        ' and zero gaps make each sash the same size as its glass.
        Dim pipeSectionSashHeadOffset(3), pipeSectionSashSillOffset(3), pipeSectionSashLeftSideOffset(3), pipeSectionSashRightSideOffset(3) As Single

        ' The returned flag gates the reads below and is also passed to
        ' SetFrameDimensionsForSlider.
        success = DrawSashLinesForUnit(window, parameters, "Left Glass to Sash Sill offset")


        If success = True Then
            ' The outer panels read one side value and use it for both vertical edges; the middle
            ' panels read separate left and right values.
            pipeSectionSashSillOffset(0) = parameters("Left Glass to Sash Sill offset").F
            pipeSectionSashLeftSideOffset(0) = parameters("Left Glass to Sash Side offset").F
            pipeSectionSashRightSideOffset(0) = pipeSectionSashLeftSideOffset(0)
            pipeSectionSashHeadOffset(0) = parameters("Left Glass to Sash Head offset").F

            pipeSectionSashSillOffset(1) = parameters("Left Center Glass to Sash Sill offset").F
            pipeSectionSashLeftSideOffset(1) = parameters("Left Center Glass to Sash Left Side offset").F
            pipeSectionSashRightSideOffset(1) = parameters("Left Center Glass to Sash Right Side offset").F
            pipeSectionSashHeadOffset(1) = parameters("Left Center Glass to Sash Head offset").F

            pipeSectionSashSillOffset(2) = parameters("Right Center Glass to Sash Sill offset").F
            pipeSectionSashLeftSideOffset(2) = parameters("Right Center Glass to Sash Left Side offset").F
            pipeSectionSashRightSideOffset(2) = parameters("Right Center Glass to Sash Right Side offset").F
            pipeSectionSashHeadOffset(2) = parameters("Right Center Glass to Sash Head offset").F

            pipeSectionSashSillOffset(3) = parameters("Right Glass to Sash Sill offset").F
            pipeSectionSashLeftSideOffset(3) = parameters("Right Glass to Sash Side offset").F
            pipeSectionSashRightSideOffset(3) = pipeSectionSashLeftSideOffset(3)
            pipeSectionSashHeadOffset(3) = parameters("Right Glass to Sash Head offset").F


        End If

        'Now have all offsets and dimensions, set frame starting coordinates and draw dimensions
        SetFrameDimensionsForSlider(success, sashDepthOffset, glassFixedSillOffset, glassFixedSideOffset, glassFixedInterlockOffset, glassFixedHeadOffset, pipeSectionSashLeftSideOffset, pipeSectionSashRightSideOffset, pipeSectionSashHeadOffset, pipeSectionSashSillOffset, frameNominalHeight, frameOffsetY, frameOffsetX, frameNominalWidth)
        ' Total glass width shared by the four panels: the frame width minus all eight left and
        ' right glass gaps. Example: frame width 120 with every gap 1 gives 112.
        Dim sashwidth As Single
        sashwidth = frameWidth - glassFixedSideOffset(0) - glassFixedInterlockOffset(0) - glassFixedSideOffset(1) - _
            glassFixedInterlockOffset(1) - glassFixedSideOffset(2) - glassFixedInterlockOffset(2) - _
            glassFixedSideOffset(3) - glassFixedInterlockOffset(3)
        ' Glass width of each panel, indexed like the offsets.
        Dim sashLeftProportion(3) As Single
        If parameters("Proportion Type") IsNot Nothing Then
            Dim strProportionType As String = parameters("Proportion Type").SB
            ' Only "Flanker Glass Width" is handled. The outer panels take that width and the
            ' middle panels split the remainder evenly. Example: 112 of glass with flanker 30
            ' gives (112 - 60) / 2 = 26 for each middle panel.
            Select Case strProportionType
                Case "Flanker Glass Width"
                    If parameters("Flanker Glass Width") IsNot Nothing Then
                        sashLeftProportion(0) = parameters("Flanker Glass Width").F
                        sashLeftProportion(3) = sashLeftProportion(0)
                        sashLeftProportion(1) = (sashwidth - sashLeftProportion(0) - sashLeftProportion(3)) / 2
                        sashLeftProportion(2) = sashLeftProportion(1)
                    End If
            End Select
        End If
        ' Any other outcome falls back to four equal widths: a missing or unknown type, or a
        ' flanker width of zero or less. Example: 112 / 4 = 28 each.
        If sashLeftProportion(0) <= 0 Then
            sashLeftProportion(0) = sashwidth / 4
            sashLeftProportion(1) = sashLeftProportion(0)
            sashLeftProportion(2) = sashLeftProportion(0)
            sashLeftProportion(3) = sashLeftProportion(0)
        End If
        ' Glass rectangles in drawing units from StartX and StartY. Y runs from the sill line up
        ' to frame height minus the head gap.
        Dim GlassStartPointX(3), GlassStartPointY(3) As Single
        Dim GlassEndPointX(3), GlassEndPointY(3) As Single
        GlassStartPointX(0) = startOffsetX + glassFixedSideOffset(0)
        GlassStartPointY(0) = startOffsetY + glassFixedSillOffset(0)

        GlassEndPointX(0) = GlassStartPointX(0) + sashLeftProportion(0)
        GlassEndPointY(0) = startOffsetY + frameHeight - glassFixedHeadOffset(0)

        ' The middle panels chain from the left: each glass start is the previous glass end plus
        ' the previous right gap plus its own left gap.
        GlassStartPointX(1) = GlassEndPointX(0) + glassFixedInterlockOffset(0) + glassFixedSideOffset(1)
        GlassStartPointY(1) = startOffsetY + glassFixedSillOffset(1)
        GlassEndPointX(1) = GlassStartPointX(1) + sashLeftProportion(1)
        GlassEndPointY(1) = startOffsetY + frameHeight - glassFixedHeadOffset(1)

        GlassStartPointX(2) = GlassEndPointX(1) + glassFixedInterlockOffset(1) + glassFixedSideOffset(2)
        GlassStartPointY(2) = startOffsetY + glassFixedSillOffset(2)
        GlassEndPointX(2) = GlassStartPointX(2) + sashLeftProportion(2)
        GlassEndPointY(2) = startOffsetY + frameHeight - glassFixedHeadOffset(2)

        ' Panel 3 is anchored to the right frame edge rather than chained. Example: start 0, gaps
        ' 1 and widths 30/26/26/30 give glass at 1–31, 33–59, 61–87 and 120 - 1 - 30 = 89 to 119,
        ' meeting the chain since 87 + 1 + 1 = 89.
        GlassStartPointX(3) = startOffsetX + frameWidth - glassFixedInterlockOffset(3) - sashLeftProportion(3)
        GlassStartPointY(3) = startOffsetY + glassFixedSillOffset(3)

        GlassEndPointX(3) = startOffsetX + frameWidth - glassFixedInterlockOffset(3)
        GlassEndPointY(3) = startOffsetY + frameHeight - glassFixedHeadOffset(3)

        Dim sashIndex As Integer
        Dim sashStock, sashOrientation As Single
        Dim sashLayer As LayerContainer
        ' Each panel gets its own "Sash" layer so that it can be handled apart from the frame.
        For sashIndex = 0 To 3
            ' The last four arguments are the only way sashStock, outputFrameDepth,
            ' outputSashDepth and sashOrientation change in this method; the values from each call
            ' are used for that panel's meshes.
            SetSashDimensions(FoSillOffsetFromGlass(sashIndex), FoSideOffsetFromGlass(sashIndex), FoInterlockOffsetFromGlass(sashIndex), FoHeadOffsetFromGlass(sashIndex), pipeSectionSashLeftSideOffset(sashIndex), pipeSectionSashRightSideOffset(sashIndex), pipeSectionSashHeadOffset(sashIndex), pipeSectionSashSillOffset(sashIndex), sashStock, outputFrameDepth, outputSashDepth, sashOrientation)
            ' The four values passed to the mesh builder are the sash's left x, bottom y, width
            ' and height. Example: glass x 1–31 and y 2–50 with every gap 0.5 give x 0.5, width
            ' 31, y 1.5, top 50.5 and height 49.
            Dim leftSashWidth, leftSashHeight, rightSashHeight As Single
            Dim rightSashtWidth As Single
            'Calculate sash dimensions 
            leftSashWidth = GlassStartPointX(sashIndex) - pipeSectionSashLeftSideOffset(sashIndex)
            rightSashtWidth = pipeSectionSashLeftSideOffset(sashIndex) + pipeSectionSashRightSideOffset(sashIndex) + sashLeftProportion(sashIndex)
            leftSashHeight = GlassStartPointY(sashIndex) - pipeSectionSashSillOffset(sashIndex)
            rightSashHeight = GlassEndPointY(sashIndex) + pipeSectionSashHeadOffset(sashIndex)

            ' Until this step the variable holds the sash's top coordinate; subtracting the bottom
            ' y turns it into a height.
            rightSashHeight = rightSashHeight - leftSashHeight

            sashLayer = New LayerContainer("Sash") ' these will add to sashLayer
            ' The sash depth offset is passed negated, with the sash depth as thickness. The sash
            ' texture serves both texture slots, and the flag is True here against False in the
            ' frame call.
            For Each asashMesh As Draw3DMesh In CreateRecangleSashMeshes(leftSashWidth, leftSashHeight, rightSashtWidth, rightSashHeight, sashStock, outputFrameDepth, outputSashDepth, sashOrientation, -sashDepthOffset(sashIndex), inputSashDepth, outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats, outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats, True, insideView)
                sashLayer.AddPrime(asashMesh)
            Next
            ' Each panel's layer is queued before the frame layer, so sashes are added to the
            ' container first.
            resultingLayers.Add(sashLayer) 'save this layer to the loop and keep on saving it.
        Next

        'Calculate frame dimensions for frame rectangles
        Dim frameLayer As New LayerContainer("Frame")
        ' The frame uses the raw frame rectangle and the nominal sizes and offsets passed through
        ' SetFrameDimensionsForSlider. It has zero depth offset, the full frame depth, and
        ' separate input and output frame textures.
        For Each frameMesh As Draw3DMesh In CreateRecangleSashMeshes(startOffsetX, startOffsetY, frameWidth, frameHeight, frameNominalHeight, frameOffsetY, frameOffsetX, frameNominalWidth, 0, frameDepth, inputFrameTexture, inputFrameTextureHorizontalRepeats, inputFrameTextureVerticalRepeats, outputFrameTexture, outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats, False, insideView)
            frameLayer.AddPrime(frameMesh)
        Next
        resultingLayers.Add(frameLayer)
        ' The hit-test layer covers the whole frame rectangle; note that height is passed before
        ' width here.
        resultingLayers.Add(GetRectangleHitTestLayer(startOffsetX, startOffsetY, frameHeight, frameWidth, insideView))
        ' All queued layers go into the prime container for this drawing section, in list order.
        Dim pc As PrimeContainer = window.GetPC(drawingSection)
        For Each layer In resultingLayers
            pc.AddLayer(layer)
        Next

        'Pulls sash outline, linedetail, trim and bead for operating/fixed sash and trim and beading for flankers
        '   Frames drawn from outside
        Dim xCenterPlaneOffset(3) As Single
        ' Grille bars sit on the middle plane of their sash's depth, using the offsets after any
        ' interior mirroring. Example: offset 2 and sash depth 1.5 give 2.75.
        xCenterPlaneOffset(0) = sashDepthOffset(0) + inputSashDepth / 2
        xCenterPlaneOffset(1) = sashDepthOffset(1) + inputSashDepth / 2
        xCenterPlaneOffset(2) = sashDepthOffset(2) + inputSashDepth / 2
        xCenterPlaneOffset(3) = sashDepthOffset(3) + inputSashDepth / 2
        If window.Grillepattern IsNot Nothing Then
            For Each grille As GrilleBar In window.Grillepattern.GrilleBars
                'need to mark it so which sash does it belongs to. By checking origin and end coordinate of grille bar. 
                Dim sashIndex1 As Integer = 0
                ' Assigns a bar to a panel by its x extent, testing the panels in order. With the
                ' widths above, a bar at 34–58 goes to 1, one at 62–86 goes to 2, one at 90–118
                ' goes to 3, and anything that matches no test, such as 5–25, stays on 0.
                If grille.DrawStartX >= GlassEndPointX(0) AndAlso grille.DrawEndX <= GlassStartPointX(2) Then
                    sashIndex1 = 1
                ElseIf grille.DrawStartX >= GlassEndPointX(1) AndAlso grille.DrawEndX <= GlassStartPointX(3) Then
                    sashIndex1 = 2
                ElseIf grille.DrawStartX >= GlassEndPointX(2) Then
                    sashIndex1 = 3
                End If
                ' Each bar lowers its panel's plane by a further 0.001, so the nth bar in a panel
                ' sits n thousandths below the sash center and no two bars of one panel share a
                ' plane.
                xCenterPlaneOffset(sashIndex1) -= 0.001
                DrawGrilleBar3D(grille, drawingSection, parameters, xCenterPlaneOffset(sashIndex1))
            Next
        End If
        ' Runs last, after the hit-test layer is already in the container.
        If parameters("Background Color Shading") IsNot Nothing Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters("Background Color Shading").SB)
        End If

    End Sub


    'PK.591
    Private Sub DrawSliderParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        ' Returns before anything is built when IsMissingRequired3DParameters reports true.
        If IsMissingRequired3DParameters(parameters) Then Return
        Dim success As Boolean

        Dim outputFrameDepth, outputSashDepth As Single

        Dim inputFrameTexture As String = Nothing
        Dim inputFrameTextureHorizontalRepeats, inputFrameTextureVerticalRepeats As Single
        Dim outputFrameTexture As String = Nothing
        Dim outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats As Single
        Dim outputSashTexture As String = Nothing
        Dim outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats As Single

        'Get texture parameters for frame and sash.
        GetFrameSashTextures(parameters, inputFrameTexture, inputFrameTextureHorizontalRepeats, _
                             inputFrameTextureVerticalRepeats, outputFrameTexture, _
                             outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats, _
                             outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats)

        'Fiured out if there is any interlock configuration prior to drawing elements drawn here
        success = DrawSashLinesForUnit(window, parameters, "Fixed Glass to Sash Head Offset")

        Dim resultingLayers As New ArrayList
        Dim sashLayers As New ArrayList

        ' Holds "Operating" or "Fixed" for each of the two panels to build parameter keys. When
        ' the gaps are read, "Operating" is shortened to "Op", which also affects the later
        ' equality test.
        Dim sashIndexStrings(1) As String
        ' The first two characters of this value choose each panel's key set and depth offset.
        Dim operation As String = parameters("Operation").SB
        'get operating sash proportion
        Dim proportionType As String = parameters("Proportion Type").SB
        ' The raw value is turned into the meeting-line position further down, after the glass
        ' offsets are known.
        Dim proportion As Single = parameters("Proportion").F

        Dim insideView As Boolean = If(parameters("Interior View") Is Nothing OrElse Not parameters("Interior View").SB.Equals("true", StringComparison.InvariantCultureIgnoreCase), False, True)

        Dim frameWidth As Single
        frameWidth = parameters("Frame Width").F
        Dim frameHeight As Single
        frameHeight = parameters("Frame Height").F

        ' Depth offset of each of the two sashes, left panel first.
        Dim ISSashHeadSashDepthCollar(1) As Single
        Dim frameDepth As Single
        frameDepth = parameters("Frame Depth").F
        'Get depth of sash trim, sash interlock style, sash welt/thickness
        Dim inputSashDepth As Single
        inputSashDepth = parameters("Sash Depth").F



        'Get frame line position information
        Dim startOffsetX, startOffsetY, frameNominalWidth, frameNominalHeight As Single
        Dim frameOffsetX, frameOffsetY As Single
        startOffsetX = parameters("StartX").F
        startOffsetY = parameters("StartY").F
        Dim fixedGlassSillOffset(1) As Single
        Dim fixedGlassSideOffset(1) As Single
        Dim fixedGlassInterlockOffset(1) As Single
        Dim fixedGlassHeadOffset(1) As Single

        'Daylight opening offset from glass lines
        Dim fixedDOSillOffsetFromGlass2(1) As Single
        Dim fixedDOSideOffsetFromGlass2(1) As Single
        Dim fixedDOInterlockOffsetFromGlass2(1) As Single
        Dim fixedDOHeadOffsetFromGlass2(1) As Single

        Dim conf() As Char
        If Not String.IsNullOrEmpty(operation) Then
            conf = operation.ToCharArray
        End If

        Dim pipeSectionSashLeftSideOffset(1), pipeSectionSashRightSideOffset(1), pipeSectionSashHeadOffset(1), pipeSectionSashSillOffset(1) As Single
        'set sash offsets = common for some. Set offsets
        If InStr(1, Mid(operation, 1, 1), "X") > 0 Then
            sashIndexStrings(0) = "Operating"
            ISSashHeadSashDepthCollar(0) = parameters("Operating Sash Depth Offset").F
        Else
            sashIndexStrings(0) = "Fixed"
            ISSashHeadSashDepthCollar(0) = parameters("Fixed Sash Depth Offset").F
        End If
        ' Panel 0 reads its Side key into the left slot and its Interlock key into the right slot,
        ' so the interlock faces the middle.
        fixedGlassSillOffset(0) = parameters("Glass " & sashIndexStrings(0) & " Sill Offset").F
        fixedGlassSideOffset(0) = parameters("Glass " & sashIndexStrings(0) & " Side Offset").F
        fixedGlassInterlockOffset(0) = parameters("Glass " & sashIndexStrings(0) & " Interlock Offset").F
        fixedGlassHeadOffset(0) = parameters("Glass " & sashIndexStrings(0) & " Head Offset").F
        fixedDOSillOffsetFromGlass2(0) = parameters("Daylight Opening " & sashIndexStrings(0) & " Sill Offset from Glass").F
        fixedDOSideOffsetFromGlass2(0) = parameters("Daylight Opening " & sashIndexStrings(0) & " Side Offset from Glass").F
        fixedDOInterlockOffsetFromGlass2(0) = parameters("Daylight Opening " & sashIndexStrings(0) & " Interlock Offset from Glass").F
        fixedDOHeadOffsetFromGlass2(0) = parameters("Daylight Opening " & sashIndexStrings(0) & " Head Offset from Glass").F


        'from pipesection and offset parameters
        If success = True Then

            ' Panel 0's right glass-to-sash gap reuses the glass interlock offset. Its other gaps
            ' come from keys prefixed "Op" or "Fixed".
            pipeSectionSashRightSideOffset(0) = parameters("Glass " & sashIndexStrings(0) & " Interlock Offset").F
            If sashIndexStrings(0).Equals("Operating") Then
                sashIndexStrings(0) = "Op"
            End If
            pipeSectionSashHeadOffset(0) = parameters(sashIndexStrings(0) & " Glass to Sash Head Offset").F
            pipeSectionSashSillOffset(0) = parameters(sashIndexStrings(0) & " Glass to Sash Sill Offset").F
            pipeSectionSashLeftSideOffset(0) = parameters(sashIndexStrings(0) & " Glass to Sash Side Offset").F
        End If
        ' The second character decides panel 1 the same way.
        If InStr(1, Mid(operation, 2, 1), "X") > 0 Then
            sashIndexStrings(1) = "Operating"
            ISSashHeadSashDepthCollar(1) = parameters("Operating Sash Depth Offset").F
        Else
            sashIndexStrings(1) = "Fixed"
            ISSashHeadSashDepthCollar(1) = parameters("Fixed Sash Depth Offset").F
        End If
        ' Panel 1 is mirrored: its left slot reads the Interlock keys and its right slot the Side
        ' keys, so both interlocks meet at the center.
        fixedGlassSillOffset(1) = parameters("Glass " & sashIndexStrings(1) & " Sill Offset").F
        fixedGlassSideOffset(1) = parameters("Glass " & sashIndexStrings(1) & " Interlock Offset").F
        fixedGlassInterlockOffset(1) = parameters("Glass " & sashIndexStrings(1) & " Side Offset").F
        fixedGlassHeadOffset(1) = parameters("Glass " & sashIndexStrings(1) & " Head Offset").F
        fixedDOSillOffsetFromGlass2(1) = parameters("Daylight Opening " & sashIndexStrings(1) & " Sill Offset from Glass").F
        fixedDOSideOffsetFromGlass2(1) = parameters("Daylight Opening " & sashIndexStrings(1) & " Interlock Offset from Glass").F
        fixedDOInterlockOffsetFromGlass2(1) = parameters("Daylight Opening " & sashIndexStrings(1) & " Side Offset from Glass").F
        fixedDOHeadOffsetFromGlass2(1) = parameters("Daylight Opening " & sashIndexStrings(1) & " Head Offset from Glass").F
        If success = True Then
            ' Panel 1's left glass-to-sash gap reuses the glass interlock offset, mirroring panel
            ' 0.
            pipeSectionSashLeftSideOffset(1) = parameters("Glass " & sashIndexStrings(1) & " Interlock Offset").F
            If sashIndexStrings(1).Equals("Operating") Then
                sashIndexStrings(1) = "Op"
            End If
            pipeSectionSashHeadOffset(1) = parameters(sashIndexStrings(1) & " Glass to Sash Head Offset").F
            pipeSectionSashSillOffset(1) = parameters(sashIndexStrings(1) & " Glass to Sash Sill Offset").F
            pipeSectionSashRightSideOffset(1) = parameters(sashIndexStrings(1) & " Glass to Sash Side Offset").F

        End If
        ' When both panels are the same kind, the second takes the other kind's depth offset, so
        ' the two sashes never sit at one depth. "XX" gives panel 1 the Fixed offset and "OO" the
        ' Operating offset, whether or not the names were shortened.
        If sashIndexStrings(0).Equals(sashIndexStrings(1)) Then
            If sashIndexStrings(0).Equals("Fixed") Then
                ISSashHeadSashDepthCollar(1) = parameters("Operating Sash Depth Offset").F
            Else
                ISSashHeadSashDepthCollar(1) = parameters("Fixed Sash Depth Offset").F
            End If
        End If

        ' Mirrors both depth offsets through the frame depth for the interior view, as in the
        ' four-panel routine.
        If insideView Then
            ISSashHeadSashDepthCollar(0) = frameDepth - inputSashDepth - ISSashHeadSashDepthCollar(0)
            ISSashHeadSashDepthCollar(1) = frameDepth - inputSashDepth - ISSashHeadSashDepthCollar(1)
        End If

        'Now have all offsets and dimensions, set frame starting coordinates and draw dimensions
        SetFrameDimensionsForSlider(success, ISSashHeadSashDepthCollar, fixedGlassSillOffset, fixedGlassSideOffset, fixedGlassInterlockOffset, fixedGlassHeadOffset, pipeSectionSashLeftSideOffset, pipeSectionSashRightSideOffset, pipeSectionSashHeadOffset, pipeSectionSashSillOffset, frameNominalHeight, frameOffsetY, frameOffsetX, frameNominalWidth)

        ' Turns the proportion into the meeting line's x distance from StartX. "Proportion" types
        ' measure from the left only when the type also contains "Left". Example: frame width 60
        ' and value 20 without "Left" give 40. A type containing both "Proportion" and "Percent"
        ' takes this first branch.
        If InStr(proportionType, "Proportion") > 0 Then
            If InStr(proportionType, "Left") <= 0 Then
                proportion = frameWidth - proportion
            End If
        ElseIf InStr(proportionType, "Percent") > 0 Then
            ' For a glass percentage, the value is a fraction of the total glass width, taken from
            ' the left or, without "Left", as 1 minus the fraction. Example: width 60 with four
            ' gaps of 1 gives 56; 0.25 from the left gives 14, and adding panel 0's gaps below
            ' gives 16.
            If InStr(proportionType, "Glass") > 0 Then
                If InStr(proportionType, "Left") > 0 Then
                    proportion = (frameWidth - fixedGlassSideOffset(0) - fixedGlassInterlockOffset(0) - fixedGlassSideOffset(1) - fixedGlassInterlockOffset(1)) * proportion
                Else
                    proportion = (frameWidth - fixedGlassSideOffset(0) - fixedGlassInterlockOffset(0) - fixedGlassSideOffset(1) - fixedGlassInterlockOffset(1)) * (1 - proportion)
                End If
            Else
                ' For a daylight percentage, the four daylight gaps are also taken out before
                ' scaling, and panel 0's two daylight gaps are added back so the result is again a
                ' distance from the frame edge.
                If InStr(proportionType, "Left") > 0 Then
                    proportion = (frameWidth - fixedGlassSideOffset(0) - fixedGlassInterlockOffset(0) - fixedGlassSideOffset(1) - fixedGlassInterlockOffset(1) - fixedDOSideOffsetFromGlass2(0) - fixedDOInterlockOffsetFromGlass2(0) - fixedDOSideOffsetFromGlass2(1) - fixedDOInterlockOffsetFromGlass2(1)) * proportion
                Else
                    proportion = (frameWidth - fixedGlassSideOffset(0) - fixedGlassInterlockOffset(0) - fixedGlassSideOffset(1) - fixedGlassInterlockOffset(1) - fixedDOSideOffsetFromGlass2(0) - fixedDOInterlockOffsetFromGlass2(0) - fixedDOSideOffsetFromGlass2(1) - fixedDOInterlockOffsetFromGlass2(1)) * (1 - proportion)
                End If
                proportion = proportion + fixedDOSideOffsetFromGlass2(0) + fixedDOInterlockOffsetFromGlass2(0)
            End If
            proportion = proportion + fixedGlassSideOffset(0) + fixedGlassInterlockOffset(0)
        ElseIf operation = "OX" Then
            proportion = fixedGlassSideOffset(0) + proportion + fixedGlassInterlockOffset(0)
        ElseIf operation = "XO" Then
            proportion = frameWidth - (fixedGlassSideOffset(1) + proportion + fixedGlassInterlockOffset(1))
        End If

        Dim GlassStartPointX(1), GlassStartPointY(1) As Single
        Dim GlassEndPointX(1), GlassEndPointY(1) As Single
        GlassStartPointX(0) = startOffsetX + fixedGlassSideOffset(0)
        GlassStartPointY(0) = startOffsetY + fixedGlassSillOffset(0)

        GlassEndPointX(0) = startOffsetX + proportion - fixedGlassInterlockOffset(0)
        GlassEndPointY(0) = startOffsetY + frameHeight - fixedGlassHeadOffset(0)

        GlassStartPointX(1) = startOffsetX + proportion + fixedGlassSideOffset(1)
        GlassStartPointY(1) = startOffsetY + fixedGlassSillOffset(1)
        GlassEndPointX(1) = startOffsetX + frameWidth - fixedGlassInterlockOffset(1)
        GlassEndPointY(1) = startOffsetY + frameHeight - fixedGlassHeadOffset(1)


        Dim sashIndex As Integer
        Dim sashStock, sashOrientation As Single
        Dim sashLayer As LayerContainer
        ' Builds one "Sash" layer per panel from its glass rectangle and glass-to-sash gaps, as in
        ' the four-panel routine.
        For sashIndex = 0 To 1
            SetSashDimensions(fixedDOSillOffsetFromGlass2(sashIndex), fixedDOSideOffsetFromGlass2(sashIndex), fixedDOInterlockOffsetFromGlass2(sashIndex), fixedDOHeadOffsetFromGlass2(sashIndex), pipeSectionSashLeftSideOffset(sashIndex), pipeSectionSashRightSideOffset(sashIndex), pipeSectionSashHeadOffset(sashIndex), pipeSectionSashSillOffset(sashIndex), sashStock, outputFrameDepth, outputSashDepth, sashOrientation)
            Dim leftSashWidth, leftSashHeight, rightSashHeight As Single
            Dim rightSashtWidth As Single
            'Calculate sash dimensions 
            leftSashWidth = GlassStartPointX(sashIndex) - pipeSectionSashLeftSideOffset(sashIndex)
            ' The width here comes from the glass rectangle itself rather than from a stored
            ' per-panel width, because the two panels come from one meeting line.
            rightSashtWidth = pipeSectionSashLeftSideOffset(sashIndex) + pipeSectionSashRightSideOffset(sashIndex) + (GlassEndPointX(sashIndex) - GlassStartPointX(sashIndex))
            leftSashHeight = GlassStartPointY(sashIndex) - pipeSectionSashSillOffset(sashIndex)
            rightSashHeight = GlassEndPointY(sashIndex) + pipeSectionSashHeadOffset(sashIndex)

            rightSashHeight = rightSashHeight - leftSashHeight

            sashLayer = New LayerContainer("Sash") ' these will add to sashLayer
            ' The depth offset is passed negated, and the sash texture fills both texture slots.
            For Each asashMesh As Draw3DMesh In CreateRecangleSashMeshes(leftSashWidth, leftSashHeight, rightSashtWidth, rightSashHeight, sashStock, outputFrameDepth, outputSashDepth, sashOrientation, -ISSashHeadSashDepthCollar(sashIndex), inputSashDepth, outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats, outputSashTexture, outputSashTextureHorizontalRepeats, outputSashTextureVerticalRepeats, True, insideView)
                sashLayer.AddPrime(asashMesh)
            Next
            resultingLayers.Add(sashLayer) 'save this layer to the loop and keep on saving it.

        Next

        'Calculate frame dimensions for frame rectangles
        Dim frameLayer As New LayerContainer("Frame")
        ' The frame mesh uses the nominal values passed through SetFrameDimensionsForSlider, zero
        ' depth offset and the full frame depth.
        For Each frameMesh As Draw3DMesh In CreateRecangleSashMeshes(startOffsetX, startOffsetY, frameWidth, frameHeight, frameNominalHeight, frameOffsetY, frameOffsetX, frameNominalWidth, 0, frameDepth, inputFrameTexture, inputFrameTextureHorizontalRepeats, inputFrameTextureVerticalRepeats, outputFrameTexture, outputFrameTextureHorizontalRepeats, outputFrameTextureVerticalRepeats, False, insideView)
            frameLayer.AddPrime(frameMesh)
        Next
        resultingLayers.Add(frameLayer)
        resultingLayers.Add(GetRectangleHitTestLayer(startOffsetX, startOffsetY, frameHeight, frameWidth, insideView))
        ' Adds the sash layers, then the frame layer, then the hit-test layer to this section's
        ' prime container.
        Dim pc As PrimeContainer = window.GetPC(drawingSection)
        For Each layer In resultingLayers
            pc.AddLayer(layer)
        Next

        'Pulls sash outline, linedetail, trim and bead for operating/fixed sash and trim and beading for flankers
        '   Frames drawn from outside
        Dim xCenterPlaneOffset(1) As Single
        ' Grille plane at the middle of each sash's depth, after any interior mirroring.
        xCenterPlaneOffset(0) = ISSashHeadSashDepthCollar(0) + inputSashDepth / 2
        xCenterPlaneOffset(1) = ISSashHeadSashDepthCollar(1) + inputSashDepth / 2
        If window.Grillepattern IsNot Nothing Then
            For Each grille As GrilleBar In window.Grillepattern.GrilleBars
                'need to mark it so which sash does it belongs to. By checking origin and end coordinate of grille bar. 
                Dim sashIndex1 As Integer = 0
                ' A bar starting at or right of panel 0's glass end belongs to panel 1; every
                ' other bar stays on panel 0.
                If grille.DrawStartX >= GlassEndPointX(0) Then
                    sashIndex1 = 1
                End If
                ' Successive bars in one panel step 0.001 deeper each, so none of them share a
                ' plane.
                xCenterPlaneOffset(sashIndex1) -= 0.001
                DrawGrilleBar3D(grille, drawingSection, parameters, xCenterPlaneOffset(sashIndex1))
            Next
        End If
        ' Shading is applied last, after the hit-test layer is in the container.
        If parameters("Background Color Shading") IsNot Nothing Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters("Background Color Shading").SB)
        End If

    End Sub

#End Region

End Class
