' Draws a window shutter as layered drawing regions, built from named values looked up in m_AL and
' read as numbers through f or as text through sB. DrawMeLayers takes the frame size and start
' point and adjusts them for an outside mount. It then works out the glass and daylight opening
' rectangles, which may be arched, and appends layer containers in a fixed order to the caller's
' oALLayers. Along the way it rewrites the first Glass in the inherited glass list.
' DrawRectangleRegen builds every rectangle, AddImageToRegion applies image, tiling, colour and
' opacity to a region, and FormatImageFileString turns image names into the path form passed to
' SetImage.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.BusinessLayer
''' <summary>
''' All drawing goes through the overridden DrawMeLayers, which also uses the inherited glass list
''' and LibraryObject; the private helpers in the Draw Methods region do the per-region work.
''' </summary>
Public Class Shutter
    Inherits Parametric


#Region "Public Methods"

    ''' <summary>
    ''' Override the DrawMeLayers to Draw Shutter into layers
    ''' </summary>
    ''' <param name="oALLayers">Collection of Layer containers</param>
    ''' <returns>ArrayList of primes</returns>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        'oal is the arraylist of structure built similarly as one build when building glasssegments and drawsegments
        Dim dDorstartX, dDorstartY, dOpStartX, dOpStartY, doroffleft, doroffsetright, dordoroffsetbottom, doroffsettop As Single
        Dim x1, x2, y2, y1 As Single
        Dim oAL As New ArrayList

        ' bNewGlass decides whether a Glass is created and appended later. A non-empty list
        ' instead has its first entry cleared and refilled in place, so repeated calls keep one
        ' Glass rather than adding another.
        Dim bNewGlass As Boolean
        If glass Is Nothing Then
            glass = New GlassList
            bNewGlass = True
        ElseIf glass.Count > 0 Then
            bNewGlass = False
        Else
            bNewGlass = True
        End If

        ' The unadjusted size is kept in oTmpImageWidth and oTmpImageHeight because the shutter
        ' panels, stiles and rails are sized from it, while the outer frame, glass and trim use
        ' the mount-adjusted size.
        Dim dImageWidth As Single = m_AL("Frame Width").f
        Dim dImageHeight As Single = m_AL("Frame Height").f
        Dim oTmpImageWidth As Single = dImageWidth
        Dim oTmpImageHeight As Single = dImageHeight
        Dim blnOperateOutside As Boolean = True
        Dim oOSWidth, oOSHeight, oOSWidthR, oOSHeightR As Single

        ' StartX and StartY give the lower-left corner of the drawing. tmpLeft and tmpTop keep the
        ' original values, and tmpTop is also the base Y of the stiles, the bottom rail and the
        ' lower panel.
        Dim dWallOpeningWidth As Single = m_Al("StartX").f
        Dim dWallOpeningHeight As Single = m_Al("StartY").f


        Dim tmpLeft As Single = dWallOpeningWidth
        Dim tmpTop As Single = dWallOpeningHeight

        'when mounting type is outside, make some changes
        Dim dMountOffset As Single = 3
        ' The mount offset is 3 when no OutsideMountOffset item exists.
        If m_Al("OutsideMountOffset") IsNot Nothing Then dMountOffset = m_Al("OutsideMountOffset").f

        If m_Al("MountType") IsNot Nothing Then
            ' Only the exact text Outside triggers the change. The width loses one offset on each
            ' side and the start X moves right by one offset. The height loses a single offset
            ' while the start Y stays put, so only the head comes down. Example: width 36, height
            ' 48, offset 3 and StartX 10 give width 30 from X 13, and height 45.
            If m_Al("MountType").sB = "Outside" Then
                'reset the dimensions to be mounted on the outside
                dImageWidth = oTmpImageWidth - (2 * dMountOffset)
                dWallOpeningWidth = tmpLeft + dMountOffset
                dImageHeight = oTmpImageHeight - dMountOffset
            End If
        End If

        Dim bSimulatedArch As Boolean
        Dim dSimulatedArchRadius, dSimulatedArchSpacing As Single
        If m_AL("Simulated Arch") IsNot Nothing Then
            ' The arch is on only for the exact value Yes. Otherwise radius and spacing stay 0 and
            ' the daylight opening is a plain rectangle.
            If m_AL("Simulated Arch").sB = "Yes" Then
                bSimulatedArch = True

                If m_AL("Simulated Arch Radius") IsNot Nothing Then dSimulatedArchRadius = m_AL("Simulated Arch Radius").f
                ' The radius is raised to at least the mount-adjusted frame width. With glass and
                ' daylight offsets that are not negative, this keeps half the daylight opening
                ' width no larger than the radius, so the Sqrt and Acos below stay defined. When
                ' the radius item is absent, the radius equals the frame width.
                If dSimulatedArchRadius < dImageWidth Then dSimulatedArchRadius = dImageWidth

                ' Spacing is the gap left between the highest point of the arch and the head of
                ' the daylight opening, as the centre computed below shows; it stays 0 when
                ' absent.
                If m_Al("Simulated Arch Spacing") IsNot Nothing Then dSimulatedArchSpacing = m_AL("Simulated Arch Spacing").f
            End If
        End If
        Dim oGlass As Glass

        blnOperateOutside = True
        If m_AL("Operation Within Daylight Opening") IsNot Nothing Then
            If m_AL("Operation Within Daylight Opening").sB = "No" Then
                blnOperateOutside = False
            End If
        End If

        Dim dGlassSillOffset As Single
        Dim dGlassLeftOffset As Single
        Dim dGlassRightOffset As Single
        Dim dGlassHeadOffset As Single

        Dim dDOffset As Single
        Dim dDtoffset As Single
        Dim dDLoffset As Single
        Dim dDRoffset As Single

        'Get offset to Glass from frame, only one offset should be defined for Left,Right,Head,Sill - but some setups
        'define two types of offsets for the same glass. So this part of code will not be generalized

        If IsNothing(m_AL("Glass Sill Offset")) = False Then
            dGlassSillOffset = m_AL("Glass Sill Offset").f
            If IsNothing(m_AL("Glass Side Offset")) = True Then
                dGlassLeftOffset = m_AL("Glass Left Side Offset").f
                dGlassRightOffset = m_AL("Glass Right Side Offset").f
            Else
                dGlassLeftOffset = m_AL("Glass Side Offset").f
                dGlassRightOffset = dGlassLeftOffset
            End If
            dGlassHeadOffset = m_AL("Glass Head Offset").f
        End If

        'Get offset to DO from glass. Two types. OpeningSchedule entries has these as different members,
        'the offselts from frame for glass may have different names
        If IsNothing(m_AL("Glass to Daylight Opening Sill Offset")) = False Then
            dDtoffset = m_AL("Glass to Daylight Opening Sill Offset").f
            If IsNothing(m_AL("Glass to Daylight Opening Side Offset")) = True Then
                dDLoffset = m_AL("Glass to Daylight Opening Left Side Offset").f
                dDRoffset = m_AL("Glass to Daylight Opening Right Side Offset").f
            Else
                dDLoffset = m_AL("Glass to Daylight Opening Side Offset").f
                dDRoffset = dDLoffset
            End If
            dDOffset = m_AL("Glass to Daylight Opening Head Offset").f
        ElseIf IsNothing(m_AL("Daylight Opening Sill Offset from Glass")) = False Then
            dDtoffset = m_AL("Daylight Opening Sill Offset from Glass").f
            If IsNothing(m_AL("Daylight Opening Side Offset from Glass")) = True Then
                dDLoffset = m_AL("Daylight Opening Left Side Offset from Glass").f
                dDRoffset = m_AL("Daylight Opening Right Side Offset from Glass").f
            Else
                dDLoffset = m_AL("Daylight Opening Side Offset from Glass").f
                dDRoffset = dDLoffset
            End If
            dDOffset = m_AL("Daylight Opening Head Offset from Glass").f
        End If


        ' x1,y1 is the sill-left corner of the glass and x2,y2 the head-right corner. The daylight
        ' opening moves inward from them: dordoroffsetbottom holds its right X and doroffsettop
        ' its top Y. Example: StartX 10, width 36, side glass offsets 2 and daylight side offsets
        ' 1 give glass X 12 to 44 and daylight X 13 to 43.
        x1 = dWallOpeningWidth + dGlassLeftOffset
        y1 = dWallOpeningHeight + dGlassSillOffset
        x2 = dWallOpeningWidth + dImageWidth - dGlassRightOffset
        y2 = dWallOpeningHeight + dImageHeight - dGlassHeadOffset
        dDorstartX = x1 + dDLoffset
        dDorstartY = y1 + dDtoffset
        dordoroffsetbottom = x2 - dDRoffset
        doroffsettop = y2 - dDOffset

        'Outside of Frame
        Dim oOSLayerContainer As LayerContainer = New LayerContainer("Outside Of Frame")

        ' When OS Frame Sill Offset exists, the left, right and head OS offsets are read as well
        ' and an inset rectangle is added to the Outside Of Frame layer. Without it the bounds are
        ' the frame itself and no inset rectangle is drawn.
        If IsNothing(m_Al("OS Frame Sill Offset")) = False Then
            oOSWidth = dWallOpeningWidth + m_Al("OS Frame Left Side Offset").f
            oOSHeight = dWallOpeningHeight + m_Al("OS Frame Sill Offset").f

            oOSWidthR = dWallOpeningWidth + dImageWidth - m_Al("OS Frame Right Side Offset").f
            oOSHeightR = dWallOpeningHeight + dImageHeight - m_Al("OS Frame Head Offset").f

            oOSLayerContainer.AddPrime(DrawRectangleRegen(oOSWidth, oOSHeight, oOSWidthR - oOSWidth, oOSHeightR - oOSHeight, Color.White, 0, 0F, PrimeFill.Gradient))
        Else
            oOSWidth = dWallOpeningWidth
            oOSHeight = dWallOpeningHeight
            oOSWidthR = dImageWidth + dWallOpeningWidth
            oOSHeightR = dImageHeight + dWallOpeningHeight
        End If

        If blnOperateOutside = False Then
            dOpStartX = oOSWidth
            dOpStartY = oOSHeight
            doroffleft = oOSWidthR
            doroffsetright = oOSHeightR
        End If

        ' The full frame rectangle carries the outside frame image settings and is added after any
        ' inset rectangle, so within this layer it follows that rectangle.
        Dim oOSDR As DrawRegion = DrawRectangleRegen(dWallOpeningWidth, dWallOpeningHeight, dImageWidth, dImageHeight, Color.White, 0, 0F, PrimeFill.Gradient)
        Me.AddImageToRegion(oOSDR, m_AL("OutsideFrameImage"), m_AL("OutsideFrameTileMode"), m_AL("OutsideFrameTileWidth"), m_AL("Outside Frame Tile Height"), m_AL("Outside Frame Color Shading"), m_AL("Outside Frame Opacity"))
        oOSLayerContainer.AddPrime(oOSDR)

        oALLayers.Add(oOSLayerContainer)

        'Grille
        Dim oGrilleLayerContainer As New LayerContainer("Grille")
        Dim oGrilleDrawRegion As New DorroTo.RenderControl.Primes.DrawRegion
        ' The grille region gets no outline lines, only the image. Its path is formatted only when
        ' LibraryObject and its DataAccess both exist, and the layer is added only inside this
        ' branch.
        If IsNothing(m_Al("GrilleImage")) = False Then
            Dim GrilleImage As String = m_Al("GrilleImage").sB
            If LibraryObject IsNot Nothing AndAlso LibraryObject.DataAccess IsNot Nothing Then
                GrilleImage = FormatImageFileString(GrilleImage, LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
            End If
            oGrilleDrawRegion.SetImage(GrilleImage)
            oGrilleLayerContainer.AddPrime(oGrilleDrawRegion)
            oALLayers.Add(oGrilleLayerContainer)
        End If

        Dim oIFLayerContainer As LayerContainer = New LayerContainer("Inside Of Frame")
        Dim oGlasslyr As LayerContainer
        Dim oDOlyr As LayerContainer
        Dim oldp As DorroTo.RenderControl.Primes.DrawRegion
        Dim dTmpStartY As Single
        Dim dTmpAngle1 As Single
        Dim dTmpAngle2 As Single
        Dim i As Integer
        Dim p As DorroTo.RenderControl.Primes.DrawRegion
        ' The glass and daylight layers and the Glass update happen only when the glass lies
        ' strictly inside the frame on all four sides. A zero or absent offset on any side skips
        ' all of it and leaves any existing Glass unchanged.
        If x1 > dWallOpeningWidth And y1 > dWallOpeningHeight And x2 < dWallOpeningWidth + dImageWidth And y2 < dWallOpeningHeight + dImageHeight Then
            oGlasslyr = New LayerContainer("Glass")
            oGlasslyr.AddPrime(DrawRectangleRegen(x1, y1, CSng(x2 - x1), CSng(y2 - y1), Color.Transparent, 0, 0F, PrimeFill.Gradient))
            oALLayers.Add(oGlasslyr)
            oDOlyr = New LayerContainer("Daylight Opening")

            If bSimulatedArch = False Then
                ' Without an arch the daylight opening is one solid white rectangle.
                oDOlyr.AddPrime(DrawRectangleRegen(dDorstartX, dDorstartY, CSng(dordoroffsetbottom - dDorstartX), CSng(doroffsettop - dDorstartY), Color.White, 0, 0F, PrimeFill.Solid))
            Else
                ' With an arch, two regions are added. The first is the full daylight rectangle
                ' with a gradient fill. The second is a solid region bounded by the left side up
                ' to the arch, the arch itself, the right side down and the sill.
                oldp = New DorroTo.RenderControl.Primes.DrawRegion(PrimeFill.Solid)

                oDOlyr.AddPrime(DrawRectangleRegen(dDorstartX, dDorstartY, CSng(dordoroffsetbottom - dDorstartX), CSng(doroffsettop - dDorstartY), Color.White, 0, 0F, PrimeFill.Gradient))

                'CircleCordinates start from the left end center going around in clockwise direction. So the first cordinate of the segment will be 
                'the center minus the arch radius, it goes clockwise and then returns on the right side after one cycle.

                'Circles start drawing from the left hand side bottom point, so set the start points and angles accordingly
                dTmpStartY = CSng(doroffsettop - dSimulatedArchSpacing - dSimulatedArchRadius + Sqrt(Pow(dSimulatedArchRadius, 2) - Pow((dordoroffsetbottom - dDorstartX) / 2, 2)))
                ' The arch circle is centred on the middle of the daylight opening at Y = top -
                ' spacing - radius. dTmpStartY is where the circle meets both sides: centre Y plus
                ' Sqrt(radius² - half width²). Angle1 is Acos(half width / radius) in radians, and
                ' the sweep is PI - 2·Angle1. Example: width 30, radius 30, top 60 and spacing 2
                ' give centre Y 28 and side meeting points at about 53.98. Angle1 is PI/3 and the
                ' sweep is PI/3.
                dTmpAngle1 = Acos((dordoroffsetbottom - dDorstartX) / 2 / dSimulatedArchRadius)
                dTmpAngle2 = PI - dTmpAngle1
                ' The pieces run left side up, arch, right side down, then sill back to the start,
                ' so the outline closes at the lower-left corner.
                oldp.AddLine(dDorstartX, dDorstartY, dDorstartX, dTmpStartY)
                oldp.AddArc(CSng(dDorstartX + (dordoroffsetbottom - dDorstartX) / 2), doroffsettop - dSimulatedArchSpacing - dSimulatedArchRadius, dSimulatedArchRadius, dTmpAngle1, dTmpAngle2 - dTmpAngle1)
                oldp.AddLine(CSng(dordoroffsetbottom), dTmpStartY, CSng(dordoroffsetbottom), dDorstartY)
                oldp.AddLine(CSng(dordoroffsetbottom), dDorstartY, dDorstartX, dDorstartY)

                oDOlyr.AddPrime(oldp)
            End If
            oALLayers.Add(oDOlyr)

            'populate glass. create a new glass
            If bNewGlass Then
                oGlass = New Glass
            Else
                oGlass = glass(0)
            End If

            ' The reused Glass has its primes and both segment lists cleared before refilling, so
            ' nothing from an earlier call survives.
            oGlass.oPC.ClearPrimes()
            oGlass.GlassSegments.Clear()
            oGlass.DOSegments.Clear()
            oGlass.GlassShape = WindowTypes.Rectangle
            oGlass.StartX = x1
            oGlass.StartY = y1
            oGlass.Width = x2 - x1
            oGlass.Height = y2 - y1

            ' Glass segments use the same corner order as DrawRectangleRegen: up the left side,
            ' across the head, down the right side and back along the sill.
            oGlass.GlassSegments.AddLineSegment(x1, y1, x1, y2)
            oGlass.GlassSegments.AddLineSegment(x1, y2, x2, y2)
            oGlass.GlassSegments.AddLineSegment(x2, y2, x2, y1)
            oGlass.GlassSegments.AddLineSegment(x2, y1, x1, y1)

            oGlass.DOStartX = dDorstartX
            oGlass.DOStartY = dDorstartY
            oGlass.DOWidth = dordoroffsetbottom - dDorstartX
            oGlass.DOHeight = doroffsettop - dDorstartY

            If bSimulatedArch = False Then
                oGlass.DOSegments.AddLineSegment(dDorstartX, dDorstartY, dDorstartX, doroffsettop)
                oGlass.DOSegments.AddLineSegment(dDorstartX, doroffsettop, dordoroffsetbottom, doroffsettop)
                oGlass.DOSegments.AddLineSegment(dordoroffsetbottom, doroffsettop, dordoroffsetbottom, dDorstartY)
                oGlass.DOSegments.AddLineSegment(dordoroffsetbottom, dDorstartY, dDorstartX, dDorstartY)
            Else
                ' With the arch, DOHeight is reduced by the spacing. The arch is stored between
                ' the side line segments as one radius segment, using the same centre, radius and
                ' angles as the drawn arch.
                oGlass.DOHeight = oGlass.DOHeight - dSimulatedArchSpacing
                dTmpStartY = CSng(doroffsettop - dSimulatedArchSpacing - dSimulatedArchRadius + Sqrt(Pow(dSimulatedArchRadius, 2) - Pow((dordoroffsetbottom - dDorstartX) / 2, 2)))
                dTmpAngle1 = Acos((dordoroffsetbottom - dDorstartX) / 2 / dSimulatedArchRadius)
                dTmpAngle2 = PI - dTmpAngle1

                oGlass.DOSegments.AddLineSegment(dDorstartX, dDorstartY, dDorstartX, dTmpStartY)
                oGlass.DOSegments.AddRadiusSegment(dSimulatedArchRadius, dDorstartX + (dordoroffsetbottom - dDorstartX) / 2, doroffsettop - dSimulatedArchSpacing - dSimulatedArchRadius, dTmpAngle1, dTmpAngle2 - dTmpAngle1)
                oGlass.DOSegments.AddLineSegment(dordoroffsetbottom, dTmpStartY, dordoroffsetbottom, dDorstartY)
                oGlass.DOSegments.AddLineSegment(dordoroffsetbottom, dDorstartY, dDorstartX, dDorstartY)
            End If
            ' Only a newly created Glass is appended, because the reused one is already the list's
            ' first entry.
            If bNewGlass Then
                glass.Add(oGlass)
            End If
        End If


        Dim oTrimLayerContainer As LayerContainer = New LayerContainer("Trim")
        Dim oImagedraw As DorroTo.RenderControl.Primes.DrawRegion = Nothing

        ' Trim is 2.5 wide by default. No trim pieces are drawn unless a WindowPosition item
        ' exists, but the Trim layer is added either way.
        Dim dTrimwidth As Single = 2.5
        If IsNothing(m_Al("TrimWidth")) = False Then dTrimwidth = m_Al("TrimWidth").f
        Dim oWinType As String = ""
        If IsNothing(m_Al("WindowPosition")) = False Then
            oWinType = m_Al("WindowPosition").sB
            ' Left or None draws the left trim. It has a side strip one trim wide just outside the
            ' frame, starting half a trim below the sill and one trim taller than the frame. Below
            ' it sits a corner block two trims wide, and above the top-left corner a square block.
            ' Example: StartX 10, StartY 0, height 45 and trim 2.5 give a strip from X 7.5 to 10
            ' and Y -1.25 to 46.25.
            If oWinType = "Left" OrElse oWinType = "None" Then
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth - dTrimwidth, dWallOpeningHeight - (dTrimwidth / 2), dTrimwidth, dImageHeight + dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimLeftImage"), m_AL("TrimLeftTileMode"), m_AL("TrimLeftTileWidth"), m_AL("TrimLeftTileHeight"), m_AL("TrimLeftColorShading"), m_AL("TrimLeftOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth - (dTrimwidth * 2), dWallOpeningHeight - dTrimwidth, dTrimwidth * 2, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimBottomLeftImage"), m_AL("TrimBottomLeftTileMode"), m_AL("TrimBottomLeftTileWidth"), m_AL("TrimBottomLeftTileHeight"), m_AL("TrimBottomLeftColorShading"), m_AL("TrimBottomLeftOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth - dTrimwidth, dWallOpeningHeight + dImageHeight, dTrimwidth, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimUpperLeftImage"), m_AL("TrimUpperLeftTileMode"), m_AL("TrimUpperLeftTileWidth"), m_AL("TrimUpperLeftTileHeight"), m_AL("TrimUpperLeftColorShading"), m_AL("TrimUpperLeftOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
            End If
            ' Right or None draws the same kind of pieces at the frame's right edge. Any other
            ' WindowPosition value draws only the top and bottom strips.
            If oWinType = "Right" OrElse oWinType = "None" Then
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth + dImageWidth, dWallOpeningHeight - (dTrimwidth / 2), dTrimwidth, dImageHeight + dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimRightImage"), m_AL("TrimRightTileMode"), m_AL("TrimRightTileWidth"), m_AL("TrimRightTileHeight"), m_AL("Trim RightColorShading"), m_AL("TrimRightOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth + dImageWidth, dWallOpeningHeight - dTrimwidth, dTrimwidth * 2, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimBottomRightImage"), m_AL("TrimBottomRightTileMode"), m_AL("TrimBottomRightTileWidth"), m_AL("TrimBottomRightTileHeight"), m_AL("TrimBottomRightColorShading"), m_AL("TrimBottomRightOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
                oImagedraw = DrawRectangleRegen(dWallOpeningWidth + dImageWidth, dWallOpeningHeight + dImageHeight, dTrimwidth, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oImagedraw, m_AL("TrimUpperRightImage"), m_AL("TrimUpperRightTileMode"), m_AL("TrimUpperRightTileWidth"), m_AL("TrimUpperRightTileHeight"), m_AL("TrimUpperRightColorShading"), m_AL("TrimUpperRightOpacity"))
                oTrimLayerContainer.AddPrime(oImagedraw)
            End If
            ' The top and bottom strips are drawn for every WindowPosition value. Each is the
            ' frame width plus one trim wide and starts half a trim left of the frame. The top
            ' strip rests on the frame head and the bottom strip sits just below the sill.
            oImagedraw = DrawRectangleRegen(dWallOpeningWidth - (dTrimwidth / 2), dWallOpeningHeight + dImageHeight, dImageWidth + dTrimwidth, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oImagedraw, m_AL("TrimUpperImage"), m_AL("TrimUpperTileMode"), m_AL("TrimUpperTileWidth"), m_AL("TrimUpperTileHeight"), m_AL("TrimUpperColorShading"), m_AL("TrimUpperOpacity"))
            oTrimLayerContainer.AddPrime(oImagedraw)
            oImagedraw = DrawRectangleRegen(dWallOpeningWidth - (dTrimwidth / 2), dWallOpeningHeight - dTrimwidth, dImageWidth + dTrimwidth, dTrimwidth, Color.Transparent, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oImagedraw, m_AL("TrimBottomImage"), m_AL("TrimBottomTileMode"), m_AL("TrimBottomTileWidth"), m_AL("TrimBottomTileHeight"), m_AL("TrimBottomColorShading"), m_AL("TrimBottomOpacity"))
            oTrimLayerContainer.AddPrime(oImagedraw)
        End If
        oALLayers.Add(oTrimLayerContainer)

        Dim oLayerContainer As LayerContainer = New LayerContainer("Shutter")

        'Louver Size
        Dim dLouverSize As Single = 2
        ' Louver size is 2 by default and becomes the height of each tile of the shadow overlay
        ' image; the tile width is fixed at 10.
        If IsNothing(m_AL("LouverSize")) = False Then
            dLouverSize = m_AL("LouverSize").f
        End If

        'Numberofpanels

        Dim iNoOfPanels As Integer = 1
        If IsNothing(m_AL("NumberOfPanels")) = False Then
            ' Convert.ToInt32 rounds the float to the nearest integer with ties to even, so 2.5
            ' gives 2. A result of 0 or less leaves the panel width at 0, and the loop below draws
            ' no panels.
            iNoOfPanels = Convert.ToInt32(m_AL("NumberOfPanels").f)
        End If

        'Divider Rail Split
        Dim dDividerRailSplit As Single = 0

        If IsNothing(m_AL("DividerRailSplit")) = False Then
            ' DividerRailSplit is the fraction of the frame height where the middle rail is
            ' centred. With 0 each panel column has a single louver section and no divider rail.
            dDividerRailSplit = m_AL("DividerRailSplit").f
        End If

        Dim oTmpDrawRegion As DorroTo.RenderControl.Primes.DrawRegion

        'Stile width
        Dim dStileWidth As Single = 0

        ' Stile and rail sizes are 0 by default; their regions are still drawn, only with no width
        ' or height.
        If IsNothing(m_AL("StileWidth")) = False Then
            dStileWidth = m_AL("StileWidth").f
        End If

        'Rail Height
        Dim dRailHeight As Single = 0
        If IsNothing(m_AL("RailHeight")) = False Then
            dRailHeight = m_AL("RailHeight").f
        End If

        'Shadow Overlay
        Dim ShadowOverlay As String = ""
        If IsNothing(m_AL("ShadowOverlay")) = False Then ShadowOverlay = m_AL("ShadowOverlay").sB
        ' The overlay path is formatted once here and then reused by every louver region in the
        ' loop.
        If LibraryObject IsNot Nothing AndAlso LibraryObject.DataAccess IsNot Nothing Then
            ShadowOverlay = FormatImageFileString(ShadowOverlay, LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
        End If

        Dim dPanelwidth As Single
        Dim pxleft As Single
        If iNoOfPanels > 0 Then
            ' Panels split the unadjusted frame width evenly, while their left edges start from
            ' the possibly mount-shifted start X. Example: width 36 and 3 panels give 12 per
            ' panel, with left edges at X, X+12 and X+24.
            dPanelwidth = oTmpImageWidth / iNoOfPanels
        End If
        For i = 1 To iNoOfPanels
            pxleft = dWallOpeningWidth + (dPanelwidth * (i - 1))
            p = Nothing
            ' tmpHeight is the upper section: the height above the divider, less half the divider
            ' rail and the whole top rail. Example: height 48, split 0.5 and rail 3 give 24 - 1.5
            ' - 3 = 19.5, running from Y 25.5 up to 45. With split 0 it runs from 1.5 to 45. These
            ' Y values are not shifted by StartY, unlike the stiles and rails placed at tmpTop.
            Dim tmpHeight As Single = (oTmpImageHeight * (1 - dDividerRailSplit)) - (dRailHeight / 2) - dRailHeight
            'draw the top panel here
            p = DrawRectangleRegen(pxleft + dStileWidth, (oTmpImageHeight * dDividerRailSplit) - (dRailHeight / 2) + dRailHeight, dPanelwidth - (dStileWidth * 2), tmpHeight, Color.SlateGray, 0, 0F, PrimeFill.Gradient)
            ' The panel image region comes first. The transparent region that follows has the same
            ' position and size, since H - tmpHeight - rail equals H·split + rail/2, and it layers
            ' the tiled shadow overlay over the panel.
            AddImageToRegion(p, m_AL("PanelImage"), m_AL("PanelTileMode"), m_AL("PanelTileWidth"), m_AL("PanelTileHeight"), m_AL("PanelColorShading"), m_AL("PanelOpacity"))
            oLayerContainer.AddPrime(p)
            'draw the shutter segs
            p = DrawRectangleRegen(pxleft + dStileWidth, oTmpImageHeight - tmpHeight - dRailHeight, dPanelwidth - (dStileWidth * 2), tmpHeight, Color.Transparent, 0, 0F, PrimeFill.Gradient)
            p.SetImage(ShadowOverlay, WrapMode.Tile, 10.0F, dLouverSize)
            oLayerContainer.AddPrime(p)

            'tilt control rod will be added to the bottom layer because it's dimensions have not been decided yet
            'if want to draw tilt control rod need to set the color here as 0.
            If IsNothing(m_Al("TiltControlImage")) = False Then
                'Draw tilt control rod
                oImagedraw = DrawRectangleRegen(pxleft + (dPanelwidth / 2), (oTmpImageHeight * dDividerRailSplit) - (dRailHeight / 2) + dRailHeight, 0.3, tmpHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
                ' The tilt rod is 0.3 wide, starts at the panel's centre X, has the section's
                ' height, and is drawn only when a TiltControlImage item exists.
                AddImageToRegion(oImagedraw, m_AL("TiltControlImage"), m_AL("TiltControlTileMode"), m_AL("TiltControlTileWidth"), m_AL("TiltControlTileHeight"), m_AL("TiltControlColorShading"), m_AL("TiltControlOpacity"))
                oLayerContainer.AddPrime(oImagedraw)
            End If

            ' The lower section exists only for a positive split. Its height thight is the part
            ' below the divider, less half the divider rail and the bottom rail, drawn from tmpTop
            ' plus one rail. With height 48, split 0.5, rail 3 and tmpTop 0 it runs from 3 to
            ' 22.5, meeting the divider rail's lower edge.
            If dDividerRailSplit > 0 Then
                'draw the lower panel here
                Dim thight As Single = (oTmpImageHeight * dDividerRailSplit) - (dRailHeight / 2) - dRailHeight

                p = DrawRectangleRegen(pxleft + dStileWidth, tmpTop + dRailHeight, dPanelwidth - (dStileWidth * 2), thight, Color.SlateGray, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(p, m_AL("PanelImage"), m_AL("PanelTileMode"), m_AL("PanelTileWidth"), m_AL("PanelTileHeight"), m_AL("PanelColorShading"), m_AL("PanelOpacity"))

                oLayerContainer.AddPrime(p)
                'draw the shutter segs
                p = DrawRectangleRegen(pxleft + dStileWidth, tmpTop + dRailHeight, dPanelwidth - (dStileWidth * 2), thight, Color.Transparent, 0, 0F, PrimeFill.Gradient)
                p.SetImage(ShadowOverlay, WrapMode.Tile, 10.0F, dLouverSize)
                oLayerContainer.AddPrime(p)

                'tilt control rod will be added to the bottom layer because it's dimensions have not been decided yet
                'if want to draw tilt control rod need to set the color here as 0.
                If IsNothing(m_Al("TiltControlImage")) = False Then
                    'Draw tilt control rod
                    oImagedraw = DrawRectangleRegen(pxleft + (dPanelwidth / 2), tmpTop + dRailHeight, 0.3, thight, Color.Black, 0, 0F, PrimeFill.Gradient)
                    AddImageToRegion(oImagedraw, m_AL("TiltControlImage"), m_AL("TiltControlTileMode"), m_AL("TiltControlTileWidth"), m_AL("TiltControlTileHeight"), m_AL("TiltControlColorShading"), m_AL("TiltControlOpacity"))
                    oLayerContainer.AddPrime(oImagedraw)
                End If
            End If
            'draw the stiles here
            oTmpDrawRegion = Nothing
            ' Each panel column has two stiles of the unadjusted frame height from tmpTop, one at
            ' each edge. The louver sections fit between them because they are inset by one stile
            ' width and narrowed by two.
            oTmpDrawRegion = DrawRectangleRegen(pxleft, tmpTop, dStileWidth, oTmpImageHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oTmpDrawRegion, m_AL("StileImage"), m_AL("StileTileMode"), m_AL("StileTileWidth"), m_AL("StileTileHeight"), m_AL("StileColorShading"), m_AL("StileOpacity"))
            oLayerContainer.AddPrime(oTmpDrawRegion)
            oTmpDrawRegion = DrawRectangleRegen(pxleft + dPanelwidth - dStileWidth, tmpTop, dStileWidth, oTmpImageHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oTmpDrawRegion, m_AL("StileImage"), m_AL("StileTileMode"), m_AL("StileTileWidth"), m_AL("StileTileHeight"), m_AL("StileColorShading"), m_AL("StileOpacity"))
            oLayerContainer.AddPrime(oTmpDrawRegion)

            'Draw the rails
            Dim oTmpDrawRegion1 As DorroTo.RenderControl.Primes.DrawRegion = Nothing
            ' The top rail sits at the unadjusted frame height minus one rail and the bottom rail
            ' at tmpTop; both span the width between the stiles.
            oTmpDrawRegion1 = DrawRectangleRegen(pxleft + dStileWidth, oTmpImageHeight - dRailHeight, dPanelwidth - (dStileWidth * 2), dRailHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oTmpDrawRegion1, m_AL("RailImage"), m_AL("RailTileMode"), m_AL("RailTileWidth"), m_AL("RailTileHeight"), m_AL("RailColorShading"), m_AL("RailOpacity"))
            oLayerContainer.AddPrime(oTmpDrawRegion1)
            oTmpDrawRegion1 = DrawRectangleRegen(pxleft + dStileWidth, tmpTop, dPanelwidth - (dStileWidth * 2), dRailHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
            AddImageToRegion(oTmpDrawRegion1, m_AL("RailImage"), m_AL("RailTileMode"), m_AL("RailTileWidth"), m_AL("RailTileHeight"), m_AL("RailColorShading"), m_AL("RailOpacity"))
            oLayerContainer.AddPrime(oTmpDrawRegion1)

            If dDividerRailSplit > 0 Then
                ' The divider rail is centred on height × split, so height 48, split 0.5 and rail
                ' 3 give a rail from 22.5 to 25.5.
                oTmpDrawRegion1 = DrawRectangleRegen(pxleft + dStileWidth, (oTmpImageHeight * dDividerRailSplit) - (dRailHeight / 2), dPanelwidth - (dStileWidth * 2), dRailHeight, Color.Black, 0, 0F, PrimeFill.Gradient)
                AddImageToRegion(oTmpDrawRegion1, m_AL("RailImage"), m_AL("RailTileMode"), m_AL("RailTileWidth"), m_AL("RailTileHeight"), m_AL("RailColorShading"), m_AL("RailOpacity"))
                oLayerContainer.AddPrime(oTmpDrawRegion1)
            End If
        Next
        ' Only the Shutter layer gets a DrawOrder, and it is set after all of its primes have been
        ' added.
        oLayerContainer.DrawOrder = 5000
        oALLayers.Add(oLayerContainer)
        Return oAL
    End Function


#End Region

#Region "Draw Methods"

    ''' <summary>
    ''' adds an image into the passed draw region
    ''' </summary>
    ''' <param name="oRegion"></param>
    ''' <param name="filename"></param>
    ''' <param name="TileMode"></param>
    ''' <param name="TileWidth"></param>
    ''' <param name="TileHeight"></param>
    ''' <param name="ColorShading"></param>
    ''' <param name="Opacity"></param>
    ''' <remarks></remarks>
    Private Sub AddImageToRegion(ByRef oRegion As DorroTo.RenderControl.Primes.DrawRegion, ByVal filename As ParametricItem, ByVal _
       TileMode As ParametricItem, ByVal TileWidth As ParametricItem, ByVal TileHeight As ParametricItem, ByVal ColorShading As  _
       ParametricItem, ByVal Opacity As ParametricItem)
        ' Each absent item keeps its default: an empty path, Tile wrap, opacity 1, tile size 0 and
        ' colour text 0,0,0,0. A Nothing region makes the whole call do nothing.
        Dim strImagePath As String = ""
        Dim strTileMode As String = ""
        Dim sngOpacity As Single = 1.0
        Dim strColor As String = "0,0,0,0"
        Dim aryColors() As String
        Dim clrDefaultColor As Color
        Dim sngTileWidth As Single
        Dim sngTileHeight As Single
        Dim wrpMode As WrapMode = Drawing2D.WrapMode.Tile
        If Not oRegion Is Nothing Then
            If filename IsNot Nothing Then strImagePath = filename.sB
            If TileMode IsNot Nothing Then strTileMode = TileMode.sB
            If TileWidth IsNot Nothing Then sngTileWidth = TileWidth.f
            If TileHeight IsNot Nothing Then sngTileHeight = TileHeight.f
            If Opacity IsNot Nothing Then sngOpacity = Opacity.f
            If ColorShading IsNot Nothing Then strColor = ColorShading.sB
            clrDefaultColor = Color.Transparent
            ' Colour text with exactly four comma parts is read as alpha, red, green and blue
            ' through CInt, so a non-numeric part throws. Any other text goes to Color.FromName,
            ' which gives a colour with all ARGB parts 0 for names it does not know.
            aryColors = strColor.Split(","c)
            If aryColors.Length = 4 Then
                clrDefaultColor = Color.FromArgb(CInt(aryColors(0)), CInt(aryColors(1)), CInt(aryColors(2)), CInt(aryColors(3)))
            Else
                clrDefaultColor = Color.FromName(strColor)
            End If
            wrpMode = Drawing2D.WrapMode.Tile
            ' Mode names match regardless of case; unknown or empty names keep Tile.
            Select Case strTileMode.ToLower
                Case "flipx"
                    wrpMode = Drawing2D.WrapMode.TileFlipX
                Case "flipy"
                    wrpMode = Drawing2D.WrapMode.TileFlipY
                Case "flipxy"
                    wrpMode = Drawing2D.WrapMode.TileFlipXY
                Case "tile"
                    wrpMode = Drawing2D.WrapMode.Tile
                Case "clamp"
                    wrpMode = Drawing2D.WrapMode.Clamp
            End Select
            ' No image is set for an empty path. The path is formatted only when LibraryObject and
            ' its DataAccess both exist.
            If strImagePath <> "" Then
                If LibraryObject IsNot Nothing AndAlso LibraryObject.DataAccess IsNot Nothing Then
                    strImagePath = FormatImageFileString(strImagePath, LibraryObject.DataAccess.ConfiguratorImagesRelativePath)
                End If
                ' The overload with wrap mode and tile size is used only when both tile width and
                ' height are non-zero; otherwise only colour and opacity go with the image.
                If sngTileWidth <> 0 AndAlso sngTileHeight <> 0 Then
                    oRegion.SetImage(strImagePath, wrpMode, sngTileWidth, sngTileHeight, clrDefaultColor, sngOpacity)
                Else
                    oRegion.SetImage(strImagePath, clrDefaultColor, sngOpacity)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This function makes sure that the path of the image does not have the drive name
    ''' </summary>
    ''' <param name="FileName">file name</param>
    ''' <param name="RelativePath">relative path for the product</param>
    ''' <returns>formatted path for the image file name passed in</returns>
    ''' <remarks>PBI 53634</remarks>
    Private Function FormatImageFileString(FileName As String, RelativePath As String) As String
        ' Every backslash is doubled, and a leading double backslash is added when absent. A
        ' non-empty RelativePath is then put in front, after another double backslash, without its
        ' own backslashes being doubled. Example: img\a.png with RelativePath Prod becomes
        ' \\Prod\\img\\a.png. A name that already starts with one backslash gets no extra prefix,
        ' because doubling makes it start with two.
        FileName = FileName.Replace("\", "\\")
        If Not FileName.StartsWith("\\") Then
            FileName = "\\" & FileName
        End If
        If Not String.IsNullOrEmpty(RelativePath) Then
            FileName = "\\" & RelativePath & FileName
        End If
        Return FileName
    End Function

    ''' <summary>
    ''' Adds line segment
    ''' </summary>
    ''' <param name="LSStartX"></param>
    ''' <param name="LSStartY"></param>
    ''' <param name="LSEndX"></param>
    ''' <param name="LSEndY"></param>
    ''' <returns>linesegment</returns>
    ''' <remarks></remarks>
    Private Function AddLineSegment(ByVal LSStartX As Single, ByVal LSStartY As Single, ByVal LSEndX As Single, ByVal LSEndY As Single) As LineSegment

        ' Returns a new LineSegment holding the given start and end points; it is not added to any
        ' list here.
        Dim oLS As LineSegment

        oLS = New LineSegment
        oLS.StartX = LSStartX
        oLS.StartY = LSStartY
        oLS.EndX = LSEndX
        oLS.EndY = LSEndY

        Return oLS
    End Function

    ''' <summary>
    ''' Draw Rectangle Regen
    ''' </summary>
    ''' <param name="p1x">P1 bottom left x value</param>
    ''' <param name="p1y">p1 bottom left y value</param>
    ''' <param name="pWidth">Width</param>
    ''' <param name="pHeight">Height</param>
    ''' <param name="linecolor">Color of the line</param>
    ''' <param name="linestyle"></param>
    ''' <param name="linewidth">Width of the line</param>
    ''' <param name="eFill">Fill information</param>
    ''' <returns>Drawregion with the rectangle lines and fill</returns>
    ''' <remarks></remarks>
    Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, ByVal pWidth As Single, _
                                        ByVal pHeight As Single, ByVal linecolor As System.Drawing.Color, _
                                        ByVal linestyle As Short, _
                                        ByVal linewidth As Single, _
                                        ByVal eFill As DorroTo.RenderControl.Primes.PrimeFill) As DorroTo.RenderControl.Primes.DrawRegion
        ' The outline runs from p1 up the left side, across the top, down the right side and back
        ' along the bottom, so a positive height rises from the bottom-left corner. A negative
        ' width or height still gives four lines, mirrored from p1.
        Dim oregion As DorroTo.RenderControl.Primes.DrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(eFill)
        oregion.LineColor = linecolor
        oregion.AddLine(p1x, p1y, p1x, p1y + pHeight)
        oregion.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        oregion.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        oregion.AddLine(p1x + pWidth, p1y, p1x, p1y)

        Return oregion
    End Function

#End Region

End Class
