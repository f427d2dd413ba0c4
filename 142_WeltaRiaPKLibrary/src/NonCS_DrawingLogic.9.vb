Imports System.Math
Imports WeltaRia.PK20.DAL.DataAccess
Imports WeltaRia.PK20.Logic.CrossSectionLogic
Imports WeltaRia.PK20.Logic.PKAnchor
Imports WeltaRia.PK20.Logic.Tools
Imports WeltaRia.PK20.My.Resources
Imports DorroTo.RenderControl.Primes
Imports System.Windows.Media
Imports System.Windows.Media.Media3D

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Draws the Half Round (3D version)
    ''' </summary>
    ''' <param name="window">The AWindow being drawn</param>
    ''' <param name="drawingSection">The drawing section on which to draw the unit</param>
    ''' <param name="parameters">The Parametric ItemList containing the information for this retail unit</param>
    ''' <param name="drawingInfo">Current drawing state (start coordinates, repeat #, etc.)</param>
    ''' <remarks></remarks>
    Private Sub DrawHalfRoundParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, _
                                          ByVal drawingInfo As DrawingInformation)
        Dim circleCenterX As Double
        Dim circleCenterY As Double
        Dim arcStartX As Double
        Dim arcStartY As Double
        Dim parentPrimeContainer As PrimeContainer
        Dim uLayers As ArrayList
        Dim curLayer As LayerContainer
        Dim isSashAndFrame As Boolean
        Dim radius As Double
        Dim radiusDepth As Double
        Dim startAngleRad As Double
        Dim sweepAngleRad As Double
        Dim endAngleRad As Double
        Dim outsideSweepAngle As Double
        Dim sweepAngleStep As Double
        Dim outsideSweepAngleStep As Double
        Dim frameRadius As Single
        Dim sagAmount As Double
        Dim sagAmountOffset As Double
        Dim numberAngularSegments As Integer
        Dim sidePoint1 As PointF
        Dim sidePoint2 As PointF
        Dim sidePoint3 As PointF
        Dim sidePoint4 As PointF

        'Only draw the unit when the glass offsets are available
        If Not parameters("Glass Sill Offset") Is Nothing Then
            ' Both glass offsets and the required 3D parameters must be present; otherwise
            ' nothing is drawn and no error is raised.
            If parameters("Glass Head Offset") Is Nothing Then Exit Sub
            If IsMissingRequired3DParameters(parameters) Then Exit Sub

            'Get the needed information for the frame and sash from the passed in parametric list
            'Get the texture information to use
            Dim texture3DName As String = Nothing
            Dim frameTexWidth As Single
            Dim frameTexHeight As Single
            Dim frameLeft3DTextureName As String = Nothing
            Dim frameLeftTexWidth As Single
            Dim frameLeftTexHeight As Single
            Dim sashTextureName As String = Nothing
            Dim sashTexImageWidth As Single
            Dim sashTexImageHeight As Single
            GetFrameSashTextures(parameters, texture3DName, frameTexWidth, frameTexHeight, frameLeft3DTextureName, frameLeftTexWidth, frameLeftTexHeight, _
                                sashTextureName, sashTexImageWidth, sashTexImageHeight)

            uLayers = New ArrayList

            Dim frameWidth As Single = parameters("Frame Width").f
            ' Half the width makes the arc a true semicircle spanning the frame.
            If parameters("Frame Radius") Is Nothing Then    'If for some reason the frame radius parameter is not passed, set the Frame Radius to the Half of the frame width
                frameRadius = frameWidth / 2
            Else
                frameRadius = parameters("Frame Radius").f
            End If
            Dim frameShortSide As Single
            ' "Radius Point Offset" takes precedence over "Frame Short Side". With neither,
            ' the short side stays 0 and the unit is drawn as a plain half round.
            If IsNothing(parameters("Radius Point Offset")) Then
                If Not IsNothing(parameters("Frame Short Side")) Then frameShortSide = parameters("Frame Short Side").f
            Else
                frameShortSide = parameters("Radius Point Offset").f
            End If
            ' Only the text "true", in any case, selects the interior view; a missing
            ' parameter means the exterior.
            Dim isInverted As Boolean = If((Not parameters("Interior View") Is Nothing) AndAlso parameters("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase), True, False)
            ' Despite its name, zDirection is applied only to X coordinates. A value of -1
            ' mirrors the unit left to right for the interior view, and Z values are left
            ' unchanged.
            Dim zDirection As Integer = Convert.ToInt32(IIf(isInverted, -1, 1))
            Dim frameDepth As Single = parameters("Frame Depth").f
            Dim sashDepth As Single = parameters("Sash Depth").f
            Dim sashDepthOffset As Single = parameters("Sash Depth Offset").f
            ' From the interior, the sash offset is measured from the other face of the frame.
            ' Example: frame depth 4, sash depth 1.5 and offset 0.5 give 4 - 1.5 - 0.5 = 2.
            If isInverted Then sashDepthOffset = frameDepth - sashDepth - sashDepthOffset
            Dim startX As Single = parameters("StartX").f
            Dim startY As Single = parameters("StartY").f

            'Get the sill, head, left side, and right side dimensions of the glass
            Dim glassToSillOffset As Single = parameters("Glass Sill Offset").f
            Dim glassToHeadOffset As Single = parameters("Glass Head Offset").f
            Dim glassToHeadOffsetLeft As Single = glassToHeadOffset
            Dim glassToHeadOffsetRight As Single = glassToHeadOffset
            'Get the sill, head, left side, and right side dimensions of the Daylight Opening from the frame
            'Use the new Daylight Opening offsets from glass.  Should all be available from our drop down menu calculations
            Dim dayToSillOffset As Single
            Dim dayToHeadOffset As Single
            Dim dayToHeadOffsetLeft As Single
            Dim dayToHeadOffsetRight As Single

            'Could not hit the centerline of the arc.  We just need to change the daylight opening from glass offset name to
            'the glass to daylight offset name
            If IsNothing(parameters("Glass to Daylight Opening Sill Offset")) = False Then
                dayToSillOffset = parameters("Glass to Daylight Opening Sill Offset").f
                If parameters("Glass to Daylight Opening Side Offset") Is Nothing Then
                    dayToHeadOffsetLeft = parameters("Glass to Daylight Opening Left Side Offset").f
                    dayToHeadOffsetRight = parameters("Glass to Daylight Opening Right Side Offset").f
                Else
                    dayToHeadOffsetLeft = parameters("Glass to Daylight Opening Side Offset").f
                    dayToHeadOffsetRight = dayToHeadOffsetLeft
                End If

                dayToHeadOffset = parameters("Glass to Daylight Opening Head Offset").f
            ElseIf Not parameters("Daylight Opening Sill Offset from Glass") Is Nothing Then
                dayToSillOffset = parameters("Daylight Opening Sill Offset from Glass").f
                If parameters("Daylight Opening Side Offset from Glass") Is Nothing Then
                    dayToHeadOffsetLeft = parameters("Daylight Opening Left Side Offset from Glass").f
                    dayToHeadOffsetRight = parameters("Daylight Opening Right Side Offset from Glass").f
                Else
                    dayToHeadOffsetLeft = parameters("Daylight Opening Side Offset from Glass").f
                    dayToHeadOffsetRight = dayToHeadOffsetLeft
                End If

                dayToHeadOffset = parameters("Daylight Opening Head Offset from Glass").f
            End If
            'Check to see if the unit has sash lines
            isSashAndFrame = DrawSashLinesForUnit(window, parameters, "Glass to Sash Head Offset")
            Dim sashHeadOffset As Single
            Dim sashSillOffset As Single
            Dim sashOffsetLeft As Single
            Dim sashOffsetRight As Single
            ' Without sash lines the four sash offsets stay 0 when passed to
            ' SetFrameDimensions and SetSashDimensions.
            If isSashAndFrame Then
                sashHeadOffset = parameters("Glass to Sash Head Offset").f
                sashSillOffset = parameters("Glass to Sash Sill Offset").f
                sashOffsetLeft = parameters("Glass to Sash Left Side Offset").f
                sashOffsetRight = parameters("Glass to Sash Right Side Offset").f
            End If

            'Set the frame dimensions
            Dim frameOffsetLeft As Single
            Dim frameOffsetRight As Single
            Dim frameHeadOffset As Single
            Dim frameSillOffset As Single
            SetFrameDimensions(window, isSashAndFrame, glassToSillOffset, glassToHeadOffsetLeft, glassToHeadOffsetRight, glassToHeadOffset, sashOffsetLeft, _
                               sashOffsetRight, sashHeadOffset, sashSillOffset, frameOffsetLeft, frameOffsetRight, frameHeadOffset, frameSillOffset)

            'Set the sash dimensions
            Dim sashFrameOffsetLeft As Single
            Dim sashFrameOffsetRight As Single
            Dim sashFrameHeadOffset As Single
            Dim sashFrameSillOffset As Single
            SetSashDimensions(dayToSillOffset, dayToHeadOffsetLeft, dayToHeadOffsetRight, dayToHeadOffset, sashOffsetLeft, sashOffsetRight, sashHeadOffset, _
                              sashSillOffset, sashFrameOffsetLeft, sashFrameOffsetRight, sashFrameHeadOffset, sashFrameSillOffset)

            'If the short side does not reach above the frame and sash sill, draw the unit as a plain half round
            If frameShortSide < sashFrameSillOffset + frameSillOffset Then frameShortSide = 0

            'Draw the sash portion on the window
            'Create the layer for the sash
            curLayer = New LayerContainer("Sash")
            ' Each step adds three vertices and four triangles, so with 45 steps a mesh holds
            ' 138 vertices and 180 triangles. The list capacities below are only initial
            ' sizes.
            numberAngularSegments = 45
            ' radius is the sash's outer edge (the inside of the frame head) and radiusDepth
            ' its inner edge. Example: frame radius 20, frame head 2 and sash head 1.5 give 18
            ' and 16.5.
            radiusDepth = frameRadius - frameHeadOffset - sashFrameHeadOffset
            radius = frameRadius - frameHeadOffset

            ' The circle center sits at the top of the straight sides; with no short side it
            ' lies on the bottom line startY.
            circleCenterY = startY + frameShortSide
            circleCenterX = frameWidth / 2 + startX

            'Determine the startAngle, endAngle, and SweepAngle
            If frameShortSide > 0 Then
                ' Angles are measured from the +X axis with Y up. This is where the sash's
                ' outer arc meets the right straight side. Acos gives NaN if the half width
                ' less the right offset exceeds the radius. Example: width 40, right offset 2
                ' and radius 18 give Acos(1) = 0, a full semicircle.
                startAngleRad = Acos((frameWidth / 2 - frameOffsetRight) / radius)
                endAngleRad = Acos((frameWidth / 2 - frameOffsetRight - sashFrameOffsetRight) / radiusDepth)
                ' A sweep of PI - 2 * angle makes the arc symmetric about the vertical center
                ' line, so the right side offsets alone decide both ends.
                sweepAngleRad = PI - 2 * endAngleRad
                outsideSweepAngle = PI - 2 * startAngleRad

                'Add the straight components for the left and right sides of the sash
                sidePoint1 = New PointF(startX + frameOffsetLeft, CSng(circleCenterY + radius * Sin(startAngleRad + outsideSweepAngle)))
                ' The left side uses angle start + sweep, which equals PI - start, so its top
                ' meets the arc at the same height as the right side.
                sidePoint2 = New PointF(startX + frameOffsetLeft + sashFrameOffsetLeft, CSng(circleCenterY + radiusDepth * Sin(endAngleRad + sweepAngleRad)))
                sidePoint3 = New PointF(startX + frameOffsetLeft + sashFrameOffsetLeft, startY + frameSillOffset + sashFrameSillOffset)
                sidePoint4 = New PointF(startX + frameOffsetLeft, startY + frameSillOffset)
                curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, -sashDepthOffset, sashDepth, sashTextureName, _
                                                              sashTexImageWidth, sashTexImageHeight, False, isInverted))
                sidePoint1 = New PointF(startX + frameWidth - frameOffsetRight, startY + frameSillOffset)
                sidePoint2 = New PointF(startX + frameWidth - frameOffsetRight - sashFrameOffsetRight, startY + frameSillOffset + sashFrameSillOffset)
                sidePoint3 = New PointF(startX + frameWidth - frameOffsetRight - sashFrameOffsetRight, CSng(circleCenterY + radiusDepth * Sin(endAngleRad)))
                sidePoint4 = New PointF(startX + frameWidth - frameOffsetRight, CSng(circleCenterY + radius * Sin(startAngleRad)))
                curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, -sashDepthOffset, sashDepth, sashTextureName, _
                                                              sashTexImageWidth, sashTexImageHeight, False, isInverted))
            Else
                ' Without a short side the arc runs down to the sill line, so it ends where
                ' its height above the center equals the frame sill offset. Example: sill
                ' offset 2 and radius 18 give Asin(2/18) ≈ 0.111 rad and a sweep of about
                ' 2.919 rad.
                startAngleRad = Asin(frameSillOffset / radius)
                endAngleRad = Asin((frameSillOffset + sashFrameSillOffset) / radiusDepth)
                sweepAngleRad = PI - 2 * endAngleRad
                outsideSweepAngle = PI - 2 * startAngleRad
            End If

            'Find the sag amount
            sagAmount = radiusDepth * Abs(sweepAngleRad)
            ' Arc length of the outer edge, used to stretch the texture along the curve.
            ' Example: radius 18 and sweep PI give about 56.55.
            sagAmountOffset = radius * Abs(outsideSweepAngle)
            'Create the curve
            arcStartY = startAngleRad
            arcStartX = endAngleRad
            outsideSweepAngleStep = outsideSweepAngle / numberAngularSegments
            sweepAngleStep = sweepAngleRad / numberAngularSegments

            'Create the drawing 3D meshes to display the sash
            Dim startDrawingPoint As Point3D
            Dim endDrawingPoint As Point3D
            Dim insidePoint As Point3D
            Dim normalVector As Vector3D

            'Create the points and go through and create the start glass point
            startDrawingPoint = New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), _
                                            -sashDepthOffset)
            endDrawingPoint = New Point3D(zDirection * (circleCenterX + radius * Cos(arcStartY)), circleCenterY + radius * Sin(arcStartY), -sashDepthOffset)
            insidePoint = New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), _
                                      -sashDepthOffset - sashDepth)
            Dim xTexVector As Single = Convert.ToSingle(circleCenterX + radius * Cos(startAngleRad + outsideSweepAngle))
            ' zDirection is +1 or -1, so multiplying again undoes the mirroring. xTexOffset is
            ' the unmirrored span from the left end of the outer arc to its right end, and the
            ' closing piece below adds it back to reach the right end.
            Dim xTexOffset As Single = Convert.ToSingle(zDirection * endDrawingPoint.X - xTexVector)

            'Create the 3D Mesh and add the normals and triangle indices for all the points
            Dim sashMesh As Draw3DMesh = New Draw3DMesh
            sashMesh.Positions = New List(Of Point3D)(numberAngularSegments * 3)
            sashMesh.TriangleIndices = New List(Of Integer)
            sashMesh.Normals = New List(Of Vector3D)(numberAngularSegments * 3)

            'Add the starting positions
            sashMesh.Positions.Add(startDrawingPoint)
            sashMesh.Positions.Add(endDrawingPoint)
            sashMesh.Positions.Add(insidePoint)
            sashMesh.Normals.Add(New Vector3D(0, 0, 1))
            sashMesh.Normals.Add(New Vector3D(0, 0, 1))
            normalVector = New Vector3D(zDirection * (-radiusDepth * Cos(arcStartX)), radiusDepth * Sin(arcStartX), 0)
            normalVector.Normalize()
            sashMesh.Normals.Add(normalVector)

            sashMesh.TextureCoordinates = New List(Of System.Windows.Point)
            ' The three start vertices get U by edge: the inner front at the sash head offset,
            ' the outer front at 0, and the inner back one sash depth further. V starts at the
            ' sill offset for the inner edge and at 0 for the outer.
            sashMesh.TextureCoordinates.Add(New System.Windows.Point(sashFrameHeadOffset / sashTexImageWidth, sashFrameSillOffset / sashTexImageHeight))
            sashMesh.TextureCoordinates.Add(New System.Windows.Point(0, 0 / sashTexImageHeight))
            sashMesh.TextureCoordinates.Add(New System.Windows.Point((sashFrameHeadOffset + sashDepth) / sashTexImageWidth, sashFrameSillOffset / sashTexImageHeight))

            'Add all the points along the extrusion
            Dim i As Integer = 1
            ' Runs exactly numberAngularSegments times, i from 1 to 45, so the last angles
            ' land at start + sweep.
            Do While i <= numberAngularSegments
                arcStartX += sweepAngleStep
                arcStartY += outsideSweepAngleStep

                'Fill in the mesh for the straight components
                sashMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), _
                                                    -sashDepthOffset))
                sashMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radius * Cos(arcStartY)), circleCenterY + radius * Sin(arcStartY), -sashDepthOffset))
                sashMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), _
                                                   -sashDepthOffset - sashDepth))

                sashMesh.Normals.Add(New Vector3D(0, 0, 1))
                sashMesh.Normals.Add(New Vector3D(0, 0, 1))
                'Add the normal going in the direction of the change in X and Y
                'This will always be the arc start Radius "arcstartX parameters"
                normalVector = New Vector3D(zDirection * (-radiusDepth * Cos(arcStartX)), radiusDepth * Sin(arcStartX), 0)
                normalVector.Normalize()
                sashMesh.Normals.Add(normalVector)

                'Add triangle indices
                Dim index As Integer = sashMesh.Positions.Count
                Dim triangles() As Integer
                ' Index is the count after this step's three vertices were added. So index-6
                ' to index-4 are the previous step (inner front, outer front, inner back) and
                ' index-3 to index-1 are the current one. The first two triangles fill the
                ' front band between the arcs and the last two fill the inner curved face.
                ' Mirroring X flips handedness, so the inverted set lists each triangle in
                ' reverse order to keep the same facing.
                If isInverted Then
                    triangles = {index - 6, index - 2, index - 5, _
                                 index - 6, index - 3, index - 2, _
                                 index - 4, index - 3, index - 6, _
                                 index - 4, index - 1, index - 3}
                Else
                    triangles = {index - 6, index - 5, index - 2, _
                                 index - 6, index - 2, index - 3, _
                                 index - 4, index - 6, index - 3, _
                                 index - 4, index - 3, index - 1}
                End If
                sashMesh.TriangleIndices.AddRange(triangles)

                ' VB "/" is floating-point division, so i / numberAngularSegments runs from
                ' 1/45 to 1 instead of truncating to 0. The inner edge's V runs from the sill
                ' offset to the arc length minus the sill offset, e.g. arc length 56.55 and
                ' sill 2 end at 54.55 before dividing by the image height. The outer edge on
                ' the next line runs from 0 to the full arc length.
                sashMesh.TextureCoordinates.Add(New System.Windows.Point(sashFrameHeadOffset / sashTexImageWidth, _
                                                          (sashFrameSillOffset + (i / numberAngularSegments) * (sagAmountOffset - 2 * sashFrameSillOffset)) / sashTexImageHeight))
                sashMesh.TextureCoordinates.Add(New System.Windows.Point(0, (i / numberAngularSegments) * sagAmountOffset / sashTexImageHeight))
                sashMesh.TextureCoordinates.Add(New System.Windows.Point((sashFrameHeadOffset + sashDepth) / sashTexImageWidth, _
                                                          (sashFrameSillOffset + (i / numberAngularSegments) * (sagAmountOffset - 2 * sashFrameSillOffset)) / sashTexImageHeight))

                i += 1
            Loop

            'Set the brush image and image path
            sashMesh.BrushImageFilename = sashTextureName
            sashMesh.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath

            'Add the primes to the layer
            curLayer.AddPrime(sashMesh)

            'Add a straight component mesh for the other side of the arc
            sidePoint1 = New PointF(xTexVector, startY + frameSillOffset)
            ' This closing piece along the sill runs between the two ends of the arc. Like the
            ' other side points, its X values are not multiplied by zDirection; isInverted is
            ' passed instead.
            sidePoint2 = New PointF(CSng(circleCenterX + radiusDepth * Cos(endAngleRad + sweepAngleRad)), startY + frameSillOffset + sashFrameSillOffset)
            ' startDrawingPoint.X is already mirrored, so it is multiplied back by zDirection.
            sidePoint3 = New PointF(CSng(zDirection * startDrawingPoint.X), startY + frameSillOffset + sashFrameSillOffset)
            sidePoint4 = New PointF(xTexVector + xTexOffset, startY + frameSillOffset)
            'Create the curve component
            curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, -sashDepthOffset, sashDepth, sashTextureName, _
                                                          sashTexImageWidth, sashTexImageHeight, False, isInverted))

            'Add the sash layer to our 3D list of layers
            uLayers.Add(curLayer)

            'Create the frame portion on the window
            curLayer = New LayerContainer("Frame")
            ' The frame's inner edge uses the same radius as the sash's outer edge, so the two
            ' arcs meet without a gap.
            radiusDepth = frameRadius - frameHeadOffset
            radius = frameRadius

            'Determine the start and sweep angle of the inside and outside of the arc
            If frameShortSide > 0 Then
                ' frameRadius must be at least half the frame width or Acos returns NaN.
                ' Example: width 40 and radius 25 give Acos(0.8) ≈ 0.644 rad, a flatter arc;
                ' radius 20 gives 0.
                startAngleRad = Acos(frameWidth / 2 / frameRadius)
                endAngleRad = Acos((frameWidth / 2 - frameOffsetRight) / (frameRadius - frameHeadOffset))
                sweepAngleRad = PI - 2 * endAngleRad
                outsideSweepAngle = PI - 2 * startAngleRad

                'Add the straight components for the left and right sides of the frame
                sidePoint1 = New PointF(startX, startY + frameShortSide)
                sidePoint2 = New PointF(startX + frameOffsetLeft, CSng(circleCenterY + radiusDepth * Sin(endAngleRad + sweepAngleRad)))
                sidePoint3 = New PointF(startX + frameOffsetLeft, startY + frameSillOffset)
                sidePoint4 = New PointF(startX, startY)
                curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, 0, frameDepth, texture3DName, _
                                                              frameTexWidth, frameTexHeight, False, isInverted))
                sidePoint1 = New PointF(startX + frameWidth, startY)
                sidePoint2 = New PointF(startX + frameWidth - frameOffsetRight, startY + frameSillOffset)
                sidePoint3 = New PointF(startX + frameWidth - frameOffsetRight, CSng(circleCenterY + radiusDepth * Sin(endAngleRad)))
                sidePoint4 = New PointF(startX + frameWidth, startY + frameShortSide)
                curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, 0, frameDepth, texture3DName, _
                                                              frameTexWidth, frameTexHeight, False, isInverted))
            Else
                ' Without a short side the outer frame arc is a full half circle from 0 to PI,
                ' while the inner arc stops at the sill offset.
                endAngleRad = Asin(frameSillOffset / radiusDepth)
                sweepAngleRad = PI - 2 * endAngleRad
                startAngleRad = 0
                outsideSweepAngle = PI
            End If

            'Create the drawing 3D meshes to display the frame
            Dim frameMesh As Draw3DMesh = New Draw3DMesh
            frameMesh.Positions = New List(Of Point3D)(numberAngularSegments * 3)
            frameMesh.TriangleIndices = New List(Of Integer)
            frameMesh.Normals = New List(Of Vector3D)(numberAngularSegments * 3)

            'Determine the sag amount
            sagAmount = radiusDepth * Abs(sweepAngleRad)
            sagAmountOffset = radius * Abs(outsideSweepAngle)
            'Create the curve
            arcStartY = startAngleRad
            arcStartX = endAngleRad
            outsideSweepAngleStep = outsideSweepAngle / numberAngularSegments
            sweepAngleStep = sweepAngleRad / numberAngularSegments

            'Add the starting positions
            insidePoint = New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), -frameDepth)
            startDrawingPoint = New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), 0)
            endDrawingPoint = New Point3D(zDirection * (circleCenterX + radius * Cos(arcStartY)), circleCenterY + radius * Sin(arcStartY), 0)
            frameMesh.Positions.Add(startDrawingPoint)
            frameMesh.Positions.Add(endDrawingPoint)
            frameMesh.Positions.Add(insidePoint)
            frameMesh.Normals.Add(New Vector3D(0, 0, 1))
            frameMesh.Normals.Add(New Vector3D(0, 0, 1))
            normalVector = New Vector3D(zDirection * (-radiusDepth * Cos(arcStartX)), radiusDepth * Sin(arcStartX), 0)
            normalVector.Normalize()
            frameMesh.Normals.Add(normalVector)

            'Add the Texture Coordinates
            frameMesh.TextureCoordinates = New List(Of System.Windows.Point)
            frameMesh.TextureCoordinates.Add(New System.Windows.Point(frameHeadOffset / frameTexWidth, frameSillOffset / frameTexHeight))
            frameMesh.TextureCoordinates.Add(New System.Windows.Point(0, 0 / frameTexHeight))
            frameMesh.TextureCoordinates.Add(New System.Windows.Point((frameHeadOffset + frameDepth) / frameTexWidth, frameSillOffset / frameTexHeight))

            'Add all the points along the extrusion
            i = 1
            Do While i <= numberAngularSegments
                arcStartX += sweepAngleStep
                arcStartY += outsideSweepAngleStep

                frameMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), 0))
                frameMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radius * Cos(arcStartY)), circleCenterY + radius * Sin(arcStartY), 0))
                frameMesh.Positions.Add(New Point3D(zDirection * (circleCenterX + radiusDepth * Cos(arcStartX)), circleCenterY + radiusDepth * Sin(arcStartX), _
                                                   -frameDepth))
                frameMesh.Normals.Add(New Vector3D(0, 0, 1))
                frameMesh.Normals.Add(New Vector3D(0, 0, 1))
                'Add the normal going in the direction of the change in X and Y
                'This will always be the arc start Radius "arcstartX parameters"
                normalVector = New Vector3D(zDirection * (-radiusDepth * Cos(arcStartX)), radiusDepth * Sin(arcStartX), 0)
                normalVector.Normalize()
                frameMesh.Normals.Add(normalVector)

                'Add triangle indices
                Dim index As Integer = frameMesh.Positions.Count
                Dim triangles() As Integer
                ' Same winding rules as the sash mesh; the two blocks must be kept in step.
                If isInverted Then
                    triangles = {index - 6, index - 2, index - 5, _
                                 index - 6, index - 3, index - 2, _
                                 index - 4, index - 3, index - 6, _
                                 index - 4, index - 1, index - 3}
                Else
                    triangles = {index - 6, index - 5, index - 2, _
                                 index - 6, index - 2, index - 3, _
                                 index - 4, index - 6, index - 3, _
                                 index - 4, index - 3, index - 1}
                End If
                frameMesh.TriangleIndices.AddRange(triangles)

                'Add the Texture Coordinates
                frameMesh.TextureCoordinates.Add(New System.Windows.Point(frameHeadOffset / frameTexWidth, (frameSillOffset + (i / numberAngularSegments) * (sagAmountOffset - 2 * frameSillOffset)) / frameTexHeight))
                frameMesh.TextureCoordinates.Add(New System.Windows.Point(0, (i / numberAngularSegments) * sagAmountOffset / frameTexHeight))
                frameMesh.TextureCoordinates.Add(New System.Windows.Point((frameHeadOffset + frameDepth) / frameTexWidth, (frameSillOffset + (i / numberAngularSegments) * (sagAmountOffset - 2 * frameSillOffset)) / frameTexHeight))

                i += 1
            Loop


            'Set the brush image and image path
            frameMesh.BrushImageFilename = texture3DName
            frameMesh.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath

            'Add the primes to the layer
            curLayer.AddPrime(frameMesh)
            'Add a straight component mesh for the other side of the arc
            sidePoint1 = New PointF(startX, startY)
            ' The frame sill piece spans the full frame width at startY and uses the separate
            ' left frame texture.
            sidePoint2 = New PointF(CSng(circleCenterX + radiusDepth * Cos(endAngleRad + sweepAngleRad)), startY + frameSillOffset)
            sidePoint3 = New PointF(CSng(zDirection * startDrawingPoint.X), startY + frameSillOffset)
            sidePoint4 = New PointF(startX + frameWidth, startY)
            'Create the curve components
            curLayer.AddPrime(CreateStraightComponentMesh(sidePoint1, sidePoint2, sidePoint3, sidePoint4, 0, frameDepth, frameLeft3DTextureName, _
                                                          frameLeftTexWidth, frameLeftTexHeight, False, isInverted))

            'Add the frame layer to our 3D list of layers
            uLayers.Add(curLayer)

            'create a layer that holds the inner and outer hit test sections so the curve can be selected in an enclosed area
            Dim curveHitTestLayer As LayerContainer = GetRadiusHitTestLayer(circleCenterX, circleCenterY, radius, startAngleRad, _
                                                                            outsideSweepAngle, isInverted, numberAngularSegments)

            'Create a rectangular hit test for the rectangle side.
            If frameShortSide > 0 Then
                ' The rectangle's primes are merged into the curve hit layer so the arc and
                ' the straight part select as one area.
                Dim rectangularHitTestLayer As LayerContainer = GetRectangleHitTestLayer(startX, startY, frameShortSide, frameWidth, isInverted)
                curveHitTestLayer.oPrimes.AddRange(rectangularHitTestLayer.oPrimes)
            End If

            'set the radius hit test array to the unit area for easy selection from a web based layout drawing
            uLayers.Add(curveHitTestLayer)


            parentPrimeContainer = window.GetPC(drawingSection)
            ' Layers are added in the order sash, frame, hit test.
            For Each uLayer In uLayers
                parentPrimeContainer.AddLayer(uLayer)
            Next
            ' Grille bars start at the middle of the sash depth, using the offset already
            ' adjusted for the interior view. Example: offset 0.5 and depth 1.5 give 1.25.
            Dim zOffset As Single = sashDepthOffset + (sashDepth / 2)

            If Not window.Grillepattern Is Nothing Then
                Dim grilleBar As GrilleBar
                For Each grilleBar In window.Grillepattern.GrilleBars
                    ' Each bar steps 0.001 further so no two bars share the same depth; in the
                    ' example above the first bar sits at 1.249.
                    zOffset = zOffset - 0.001F
                    DrawGrilleBar3D(grilleBar, drawingSection, parameters, zOffset)
                Next
            End If
        End If

    End Sub

End Class
