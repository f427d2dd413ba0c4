' Derives frame and sash rail widths for hung windows from per-panel glass offsets, and builds the
' 3D meshes and layers used to draw and hit-test window parts. SetFrameDimensionsForHung either
' measures rail widths from the supplied glass-to-sash offsets and fills their zero entries, or
' falls back to SetDefaultFrameDimensionsForNonDirectSetUnit and rewrites every glass-to-sash
' entry from those defaults. The offset arrays are changed in place, so callers see the filled
' values. The two hit-test builders return hidden meshes in layers named "Hit Test", with X
' negated and triangle winding reversed for interior views. GetBackgroundShadingLayerFromHitTest
' finds layers by that name, so it only has an effect after such layers are in the PrimeContainer.
Imports System.Drawing
Imports ZALDETIA.Services.RenderControlService
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.CommonLibrary
Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "Methods"

    ''' <summary>
    ''' The sill width comes from index 0 and the head width from the last index, and every loop
    ''' indexes all parallel arrays with GLSideO's or GHeadO's length, so they must share one length
    ''' and hold at least one element. The arrays are passed ByVal, but they are still the caller's
    ''' arrays, so element writes are visible after the call.
    ''' </summary>
    Private Sub SetFrameDimensionsForHung(ByVal DrawingSashLines As Boolean, ByVal SashDepthOffset() As Single, ByVal GSillO() As Single, ByVal GLSideO() As Single, ByVal GRSideO() As Single, ByVal GHeadO() As Single, ByVal LGlassToSashO() As Single, ByVal RGlassToSashO() As Single, ByVal HGlassToSashO() As Single, ByVal SGlassToSashO() As Single, ByRef LJambWidth As Single, ByRef RJambWidth As Single, ByRef HeadWidth As Single, ByRef SillWidth As Single)

        Dim jHead As Integer
        Dim iJamb As Integer
        Dim iTop As Integer

        Dim MinLSLJ As Single
        Dim MinLSRJ As Single

        ' Measured mode runs only when sash lines are drawn and HasSashOffsetValues accepts the
        ' four glass-to-sash arrays. Otherwise default widths are chosen and all four
        ' glass-to-sash arrays are recomputed from them.
        If DrawingSashLines AndAlso HasSashOffsetValues(LGlassToSashO, RGlassToSashO, HGlassToSashO, SGlassToSashO) Then
            'Sash grid is enabled
            HeadWidth = GHeadO(GHeadO.Length - 1) - HGlassToSashO(HGlassToSashO.Length - 1)
            SillWidth = GSillO(0) - SGlassToSashO(0)
            ' Jamb widths start from panel 0 and are then raised to the widest panel in the loop
            ' below. The head and sill each come from a single panel.
            LJambWidth = GLSideO(0) - LGlassToSashO(0)
            RJambWidth = GRSideO(0) - RGlassToSashO(0)

            ' Takes the largest side offset minus glass-to-sash over all panels, e.g. GLSideO {2,
            ' 3} with LGlassToSashO {0.5, 1} gives differences 1.5 and 2, so LJambWidth = 2.
            For jHead = 0 To GLSideO.Length - 1
                If LJambWidth < (GLSideO(jHead) - LGlassToSashO(jHead)) Then
                    LJambWidth = GLSideO(jHead) - LGlassToSashO(jHead)
                End If

                If RJambWidth < (GRSideO(jHead) - RGlassToSashO(jHead)) Then
                    RJambWidth = GRSideO(jHead) - RGlassToSashO(jHead)
                End If
            Next

            ' Order matters: at index j, the bottom step fills HGlassToSashO(j) and may fill
            ' SGlassToSashO(j+1) before iteration j+1 reads them. A sill value set here is then
            ' non-zero, so the top step at j+1 leaves it alone.
            For jHead = 0 To GHeadO.Length - 1
                'Calculate Top Sash Grid
                If jHead > 0 AndAlso SGlassToSashO(jHead) = 0 Then
                    'If Diff for Sash Depth Offset and prev SGtoS Else
                    If SashDepthOffset(jHead) = SashDepthOffset(jHead - 1) Then
                        'SGtoS(i) = (glass o(i-1) + Sill o(i)) - HGtoS(i-1)
                        SGlassToSashO(jHead) = (GHeadO(jHead - 1) + GSillO(jHead) - HGlassToSashO(jHead - 1))
                    Else
                        ' When the depth offset changes, no previous head glass-to-sash is
                        ' subtracted, e.g. GHeadO(j-1) = 1 and GSillO(j) = 2 give 3.
                        SGlassToSashO(jHead) = GHeadO(jHead - 1) + GSillO(jHead)
                    End If

                End If

                'Calculate Bottom Sash Grid
                If jHead < GHeadO.Length - 1 AndAlso HGlassToSashO(jHead) = 0 Then
                    'If Diff for Sash Depth Offset and next SGtoS Else
                    If SashDepthOffset(jHead) = SashDepthOffset(jHead + 1) Then
                        '(Glass O(i) + Sill O(i+1)) - SGtoS(i+1)
                        If SGlassToSashO(jHead + 1) = 0 Then
                            'If top rail then use sill of piw
                            SGlassToSashO(jHead + 1) = GSillO(jHead + 1)
                            ' When the next panel's sill is still zero, it takes that panel's raw
                            ' sill offset and this head takes its raw head offset.
                            HGlassToSashO(jHead) = GHeadO(jHead)
                        Else
                            ' Example: GHeadO(j) = 1, GSillO(j+1) = 2, SGlassToSashO(j+1) = 0.5
                            ' gives 1 + 2 - 0.5 = 2.5.
                            HGlassToSashO(jHead) = (GHeadO(jHead) + GSillO(jHead + 1) - SGlassToSashO(jHead + 1))
                        End If
                    Else
                        '(Glass O(i) + Sill O(i+1))
                        HGlassToSashO(jHead) = GHeadO(jHead) + GSillO(jHead + 1)
                    End If
                End If
            Next
        Else
            'Sash grid is not enabled
            MinLSLJ = Single.MaxValue
            ' Starting both minimums at Single.MaxValue lets the first panel's side offsets
            ' replace them.
            MinLSRJ = Single.MaxValue

            'Find the min distance's
            For iJamb = 0 To GLSideO.Length - 1
                ' Example: GLSideO {2, 1.2} leaves MinLSLJ = 1.2, so the narrowest panel sets the
                ' default left jamb.
                If MinLSLJ > GLSideO(iJamb) Then MinLSLJ = GLSideO(iJamb)
                If MinLSRJ > GRSideO(iJamb) Then MinLSRJ = GRSideO(iJamb)
            Next
            'Set sash frame according to min distances
            SetDefaultFrameDimensionsForNonDirectSetUnit(GSillO(0), MinLSLJ, MinLSRJ, GHeadO(GHeadO.Length - 1), LJambWidth, RJambWidth, HeadWidth, SillWidth)

            'Loop through coordinates and set sash frame
            For iTop = 0 To LGlassToSashO.Length - 1
                If iTop = 0 Then
                    ' Only the first panel's sill subtracts the frame sill width, e.g. GSillO(0) =
                    ' 2 with an imperial SillWidth of 0.75 gives 1.25.
                    SGlassToSashO(iTop) = GSillO(iTop) - SillWidth
                ElseIf SashDepthOffset(iTop) = SashDepthOffset(iTop - 1) Then
                    'SGtoS(i) = Glass O(i) + Sill O(i)
                    SGlassToSashO(iTop) = GSillO(iTop)
                Else
                    ' A change in depth offset from the previous panel adds that panel's head
                    ' offset to this sill.
                    SGlassToSashO(iTop) = GSillO(iTop) + GHeadO(iTop - 1)
                End If
                If iTop = LGlassToSashO.Length - 1 Then
                    ' Only the last panel's head subtracts the frame head width. Lower panels use
                    ' the raw head offset, or head plus the next sill when the depth offset
                    ' changes.
                    HGlassToSashO(iTop) = GHeadO(iTop) - HeadWidth
                ElseIf SashDepthOffset(iTop) = SashDepthOffset(iTop + 1) Then
                    HGlassToSashO(iTop) = GHeadO(iTop)
                Else
                    HGlassToSashO(iTop) = GHeadO(iTop) + GSillO(iTop + 1)
                End If

                ' Example: GLSideO(i) = 2 with LJambWidth = 0.75 gives 1.25.
                LGlassToSashO(iTop) = GLSideO(iTop) - LJambWidth
                RGlassToSashO(iTop) = GRSideO(iTop) - RJambWidth

            Next
        End If

    End Sub

    ''' <summary>
    ''' Each sash rail width is its daylight-opening offset plus its glass-to-sash offset, e.g.
    ''' DOLSideO 0.5 and LGlassToSashO 1.25 give LSashWidth 1.75.
    ''' </summary>
    Private Shared Sub SetSashDimensions(ByVal DOSillO As Single, ByVal DOLSideO As Single, ByVal DORSideO As Single, ByVal DOHeadO As Single, ByVal LGlassToSashO As Single, ByVal RGlassToSashO As Single, ByVal HGlassToSashO As Single, ByVal SGlassToSashO As Single, ByRef LSashWidth As Single, ByRef RSashWidth As Single, ByRef SashHeadWidth As Single, ByRef SashSillWidth As Single)

        ' Calculate the width of each frame rail.
        LSashWidth = (DOLSideO + LGlassToSashO)
        RSashWidth = (DORSideO + RGlassToSashO)
        SashHeadWidth = (DOHeadO + HGlassToSashO)
        SashSillWidth = (DOSillO + SGlassToSashO)

    End Sub

    ''' <summary>
    ''' Identifies whether the specifed window is a Direct Set unit based on the Product Type
    ''' </summary>
    ''' <param name="window">The AWindow</param>
    ''' <returns>TRUE if Direct Set, FALSE if not</returns>
    Private Shared Function IsDirectSet(ByVal window As AWindow) As Boolean

        ' Or does not short-circuit, so all four comparisons are evaluated. Any other ProductTypes
        ' value returns False.
        Return window.ProductType = ProductTypes.DoubleHungCurved _
        Or window.ProductType = ProductTypes.SingleHungBasePart1 _
        Or window.ProductType = ProductTypes.SingleHungBasePart1Curved _
        Or window.ProductType = ProductTypes.SingleHungBasePart2

    End Function

    ''' <summary>
    ''' Chooses fixed rail widths when an offset is wide enough, otherwise half the offset, then
    ''' forces both jambs to the same width.
    ''' </summary>
    Private Sub SetDefaultFrameDimensionsForNonDirectSetUnit( _
             ByVal GSillO As Single, _
             ByVal GLSideO As Single, _
             ByVal GRSideO As Single, _
             ByVal GHeadO As Single, _
             ByRef LJambWidth As Single, _
             ByRef RJambWidth As Single, _
             ByRef HeadWidth As Single, _
             ByRef SillWidth As Single)

        ' Frame jamb depth. Varied for metric.
        Dim MinNonDirectSetJambWidth As Single = 0.75
        Dim MinHeadAndSillWidth As Single = 1.5

        'Check if manufacture 0 is set to metric and set the jamb width and sill accordingly
        If DataAccess.UserMeasurementType = ManufacturerMeasurementTypes.ManufacturerTypeMetric Then
            ' Metric users get 20 and 40 instead of 0.75 and 1.5.
            MinNonDirectSetJambWidth = 20
            MinHeadAndSillWidth = 40
        End If

        ' Example (imperial): GLSideO 3 exceeds 1.5, so LJambWidth = 0.75. GLSideO 1 does not, so
        ' LJambWidth = 0.5.
        If GLSideO > MinHeadAndSillWidth Then
            LJambWidth = MinNonDirectSetJambWidth
        Else
            LJambWidth = GLSideO / 2
        End If
        If GRSideO > MinHeadAndSillWidth Then
            RJambWidth = MinNonDirectSetJambWidth
        Else
            RJambWidth = GRSideO / 2
        End If
        If GHeadO > MinHeadAndSillWidth Then
            ' Head and sill compare against MinHeadAndSillWidth but are assigned
            ' MinNonDirectSetJambWidth, e.g. a 2 inch head gets 0.75.
            HeadWidth = MinNonDirectSetJambWidth
        Else
            HeadWidth = GHeadO / 2
        End If

        If GSillO > MinHeadAndSillWidth Then
            SillWidth = MinNonDirectSetJambWidth
        Else
            SillWidth = GSillO / 2
        End If


        ' Use smallest Jamb Width end-to-end
        If LJambWidth < RJambWidth Then
            ' Both jambs take the smaller value, e.g. left 0.5 and right 0.75 both become 0.5.
            ' Equal values take the Else branch with no change.
            RJambWidth = LJambWidth
        Else
            LJambWidth = RJambWidth
        End If
    End Sub

    ''' <summary>
    ''' Builds one hidden quad from (startX, startY) spanning width in X and height in Y at Z 0.
    ''' Note that height comes before width in the parameters.
    ''' </summary>
    Private Function GetRectangleHitTestLayer(ByVal startX As Single, ByVal startY As Single, ByVal height As Single, ByVal width As Single, ByVal interiorView As Boolean) As LayerContainer

        Dim XViewFactor As Integer = 1
        ' Negating X mirrors the quad for an interior view, which reverses its winding.
        If interiorView Then XViewFactor = -1

        Dim hitTest As New LayerContainer("Hit Test")
        Dim hitTestMesh As New Draw3DMesh()

        hitTestMesh.Positions = New List(Of System.Windows.Media.Media3D.Point3D)(4)
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * startX, startY, 0))
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * (startX + width), startY, 0))
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * (startX + width), (startY + height), 0))
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * startX, (startY + height), 0))

        hitTestMesh.Normals = New List(Of System.Windows.Media.Media3D.Vector3D) From {
            New System.Windows.Media.Media3D.Vector3D(0, 0, 1),
            New System.Windows.Media.Media3D.Vector3D(0, 0, 1),
            New System.Windows.Media.Media3D.Vector3D(0, 0, 1),
            New System.Windows.Media.Media3D.Vector3D(0, 0, 1)
        }

        ' The interior order 0-2-1, 0-3-2 undoes the winding flip from the mirrored X, so both
        ' views keep counter-clockwise triangles facing the +Z normals.
        If interiorView Then
            hitTestMesh.TriangleIndices = New List(Of Integer) From {
                0,
                2,
                1,
                0,
                3,
                2
            }

        Else
            hitTestMesh.TriangleIndices = New List(Of Integer) From {
                0,
                1,
                2,
                0,
                2,
                3
            }

        End If
        ' Hidden keeps the mesh out of view while it still serves as a hit target and as the
        ' source for background shading.
        hitTestMesh.Hidden = True

        hitTest.AddPrime(hitTestMesh)

        Return hitTest
    End Function

    ''' <summary>
    ''' Angles are in radians because System.Math.Cos and Sin are used. Positions 0 and 1 are the
    ''' arc's two endpoints, and the loop adds the intermediate arc points.
    ''' </summary>
    Private Shared Function GetRadiusHitTestLayer(ByVal centerX As Double, ByVal centerY As Double, ByVal radius As Double, ByVal startAngle As Double, ByVal sweepAngle As Double, ByVal interiorView As Boolean, ByVal numberOfPoints As Integer) As LayerContainer

        Dim XViewFactor As Integer = 1
        If interiorView Then XViewFactor = -1

        Dim hitTest As New LayerContainer("Hit Test")
        Dim hitTestMesh As New Draw3DMesh()

        hitTestMesh.Normals = New List(Of System.Windows.Media.Media3D.Vector3D)
        hitTestMesh.Positions = New List(Of System.Windows.Media.Media3D.Point3D)()
        hitTestMesh.TriangleIndices = New List(Of Integer)()

        ' The end point is added here, so the loop stops one step short of it and never duplicates
        ' it.
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * (centerX + radius * System.Math.Cos(startAngle)), centerY + radius * System.Math.Sin(startAngle), 0))
        hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * (centerX + radius * System.Math.Cos(startAngle + sweepAngle)), centerY + radius * System.Math.Sin(startAngle + sweepAngle), 0))
        hitTestMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        hitTestMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        Dim currentAngle As Double = startAngle

        ' Example: numberOfPoints 5 and sweep π/2 give a step of π/8, adding points at start +
        ' π/8, π/4 and 3π/8, and so three triangles. With fewer than three points the loop adds
        ' none and the mesh has no triangles.
        Dim deltaAngle As Double = sweepAngle / (numberOfPoints - 1)
        For i As Integer = 1 To numberOfPoints - 2
            currentAngle += deltaAngle
            hitTestMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(XViewFactor * (centerX + radius * System.Math.Cos(currentAngle)), centerY + radius * System.Math.Sin(currentAngle), 0))

            Dim count As Integer = hitTestMesh.Positions.Count
            Dim triangleIndices As Integer()
            ' Each triangle joins the newest arc point to both endpoints, so the triangles share
            ' the chord and roughly cover the area between chord and arc. The index order is
            ' reversed for the interior view to offset the mirrored X.
            If interiorView Then
                triangleIndices = New Integer(2) _
                {
                    count - 1,
                    0,
                    1
                }

            Else
                triangleIndices = New Integer(2) _
                {
                    count - 1,
                    1,
                    0
                }

            End If
            hitTestMesh.TriangleIndices.AddRange(triangleIndices)
            hitTestMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        Next
        hitTestMesh.Hidden = True

        hitTest.AddPrime(hitTestMesh)
        Return hitTest

    End Function

    ''' <summary>
    ''' Adds, for each "Hit Test" layer, a visible "Background" layer of solid-colour copies of its
    ''' meshes, all flattened onto one Z plane.
    ''' </summary>
    Private Sub GetBackgroundShadingLayerFromHitTest(ByVal primeContainer As PrimeContainer, ByVal color As String)

        'pick highest z (closest to the viewer)
        Dim highestZ As Double = Double.MaxValue
        ' Every prime in every layer is cast to Draw3DMesh. The value kept is the smallest Z of
        ' any position, lowered by 0.001 below, so the background lies just behind all existing
        ' geometry. With no positions it stays near Double.MaxValue.
        For Each layerContainer As LayerContainer In primeContainer.oLayers
            For Each hitTestMesh As Draw3DMesh In layerContainer.oPrimes
                For Each pos As System.Windows.Media.Media3D.Point3D In hitTestMesh.Positions
                    highestZ = System.Math.Min(pos.Z, highestZ)
                Next
            Next
        Next

        'sanity check - give a small room for error
        highestZ -= 0.001

        ' New layers are collected first and added after the loop, so primeContainer.oLayers is
        ' not changed while it is being enumerated.
        Dim backgroundLayers As New List(Of LayerContainer)
        For Each hitTestLayerContainer As LayerContainer In primeContainer.oLayers
            'background layers should be on the same z of the furthest hittest object
            If hitTestLayerContainer.sLayerName = "Hit Test" Then
                Dim backgroundContainer As New LayerContainer("Background")
                For Each hitTestMesh As Draw3DMesh In hitTestLayerContainer.oPrimes
                    ' Cloning leaves the hidden hit-test mesh in place, and only the copy is
                    ' restyled.
                    Dim backgroundMesh As Draw3DMesh = CType(hitTestMesh.Clone(), Draw3DMesh)

                    'change the z of every point
                    For i As Integer = 0 To backgroundMesh.Positions.Count - 1
                        ' Point3D is a structure, so each position is replaced with a new value
                        ' rather than having its Z edited.
                        backgroundMesh.Positions(i) = New System.Windows.Media.Media3D.Point3D(backgroundMesh.Positions(i).X, backgroundMesh.Positions(i).Y, highestZ)
                    Next

                    backgroundContainer.AddPrime(backgroundMesh)
                    backgroundMesh.BrushImageFilename = Nothing
                    ' The image brush is cleared so the copy is painted with the flat colour
                    ' resolved from the colour string.
                    backgroundMesh.TextureColor = SharedLibrary.GetColor(color)
                    backgroundMesh.Hidden = False
                Next
                backgroundLayers.Add(backgroundContainer)
            End If
        Next

        'add the new layers
        For Each backgroundLayer As LayerContainer In backgroundLayers
            primeContainer.AddLayer(backgroundLayer)
        Next

    End Sub

    ''' <summary>
    ''' Extrudes the quad facePoint1..4 by depth behind frontFaceZ into a front face plus a side
    ''' wall on edge 2-3, and optionally an outer wall on edge 1-4, with texture coordinates scaled
    ''' by textureWidth and textureHeight.
    ''' </summary>
    Protected Function CreateStraightComponentMesh( _
       ByVal facePoint1 As PointF, _
       ByVal facePoint2 As PointF, _
       ByVal facePoint3 As PointF, _
       ByVal facePoint4 As PointF, _
       ByVal frontFaceZ As Single, _
       ByVal depth As Single, _
       ByVal textureFileName As String, _
       ByVal textureWidth As Single, _
       ByVal textureHeight As Single, _
       ByVal includeOuterEdge As Boolean, _
       ByVal mirrorX As Boolean) As Draw3DMesh

        Dim componentMesh As New Draw3DMesh()
        componentMesh.BrushImageFilename = textureFileName
        componentMesh.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath

        If mirrorX Then
            ' Negating X and reversing the point order (4, 3, 2, 1) mirrors the face while keeping
            ' its winding, and everything below works on the mirrored points.
            Dim facePoint5 As New PointF(facePoint4.X * -1, facePoint4.Y)
            Dim facePoint6 As New PointF(facePoint3.X * -1, facePoint3.Y)
            Dim facePoint7 As New PointF(facePoint2.X * -1, facePoint2.Y)
            Dim facePoint8 As New PointF(facePoint1.X * -1, facePoint1.Y)

            facePoint1 = facePoint5
            facePoint2 = facePoint6
            facePoint3 = facePoint7
            facePoint4 = facePoint8
        End If

        ' The back of every wall sits depth units behind the front face.
        Dim bottomEdgeZ As Single = frontFaceZ - depth
        Dim pointCount As Integer = Convert.ToInt32(IIf(includeOuterEdge, 10, 8))

        ' Position layout: 0-3 are the face points at the front, and 4-5 are points 2 and 3 at the
        ' back. With the outer edge, 6-7 are points 1 and 4 at the back and 8-9 repeat points 1
        ' and 4 at the front, so that wall carries its own normals and texture coordinates.
        componentMesh.Positions = New List(Of System.Windows.Media.Media3D.Point3D)(pointCount)
        'add top rail points
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint1.X, facePoint1.Y, frontFaceZ))
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint2.X, facePoint2.Y, frontFaceZ))
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint3.X, facePoint3.Y, frontFaceZ))
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint4.X, facePoint4.Y, frontFaceZ))

        'add bottom rail points
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint2.X, facePoint2.Y, bottomEdgeZ))
        componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint3.X, facePoint3.Y, bottomEdgeZ))

        If includeOuterEdge Then
            'add extrusion points
            componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint1.X, facePoint1.Y, bottomEdgeZ))
            componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint4.X, facePoint4.Y, bottomEdgeZ))
            componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint1.X, facePoint1.Y, frontFaceZ))
            componentMesh.Positions.Add(New System.Windows.Media.Media3D.Point3D(facePoint4.X, facePoint4.Y, frontFaceZ))
        End If

        If includeOuterEdge Then
            ' Triangles 0-3-1 and 1-3-2 form the front face, 4-1-2 and 4-2-5 the inner wall on
            ' edge 2-3, and 6-7-8 and 8-7-9 the outer wall on edge 1-4.
            componentMesh.TriangleIndices = New List(Of Integer) From {
                0,
                3,
                1,
                1,
                3,
                2,
                4,
                1,
                2,
                4,
                2,
                5,
                6,
                7,
                8,
                8,
                7,
                9
            }

        Else
            componentMesh.TriangleIndices = New List(Of Integer) From {
                0,
                3,
                1,
                1,
                3,
                2,
                4,
                1,
                2,
                4,
                2,
                5
            }

        End If

        componentMesh.Normals = New List(Of System.Windows.Media.Media3D.Vector3D)(pointCount)
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        ' The wall normal is perpendicular to edge 1-4 in the XY plane and is not normalised. The
        ' outer wall's back points use the opposite direction.
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(facePoint1.Y - facePoint4.Y, facePoint4.X - facePoint1.X, 0))
        componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(facePoint1.Y - facePoint4.Y, facePoint4.X - facePoint1.X, 0))
        If includeOuterEdge Then
            componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(facePoint4.Y - facePoint1.Y, facePoint1.X - facePoint4.X, 0))
            componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(facePoint4.Y - facePoint1.Y, facePoint1.X - facePoint4.X, 0))
            componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
            componentMesh.Normals.Add(New System.Windows.Media.Media3D.Vector3D(0, 0, 1))
        End If

        componentMesh.TextureCoordinates = New List(Of System.Windows.Point)(pointCount)
        'keep the original points
        Dim originalFacePoints As New List(Of System.Windows.Point)(4)
        originalFacePoints.Add(New System.Windows.Point(facePoint1.X, facePoint1.Y))
        originalFacePoints.Add(New System.Windows.Point(facePoint2.X, facePoint2.Y))
        originalFacePoints.Add(New System.Windows.Point(facePoint3.X, facePoint3.Y))
        originalFacePoints.Add(New System.Windows.Point(facePoint4.X, facePoint4.Y))

        'find the angle to rotate
        Dim pivotPoint As System.Windows.Point = originalFacePoints(0)
        ' Rotating by this angle about point 1 moves point 4 directly below it, making edge 1-4
        ' vertical. Example: point 1 (0,0) and point 4 (3,4) give sin -0.6 and cos -0.8, so point
        ' 4 maps to (0,-5).
        Dim angle As Double = Math.Atan2(pivotPoint.X - originalFacePoints(3).X, pivotPoint.Y - originalFacePoints(3).Y)

        'now calculate the new frame face points
        Dim frameFacePoints As New List(Of System.Windows.Point)(4)
        Dim cosAngle As Double = Math.Cos(angle)
        Dim sinAngle As Double = Math.Sin(angle)
        For Each frameFacePoint As System.Windows.Point In originalFacePoints
            ' The pivot is copied unchanged; all other points are rotated about it.
            If frameFacePoint = pivotPoint Then
                frameFacePoints.Add(frameFacePoint)
            Else
                Dim x As Double = frameFacePoint.X - pivotPoint.X
                Dim y As Double = frameFacePoint.Y - pivotPoint.Y

                'using the rotation matrix, though compensated for the center point being offset from (0,0)
                frameFacePoints.Add(New System.Windows.Point(cosAngle * x - sinAngle * y + pivotPoint.X, sinAngle * x + cosAngle * y + pivotPoint.Y))
            End If
        Next

        'normalize the points to the component texture
        Dim maxY As Double = Math.Max(frameFacePoints(0).Y, frameFacePoints(1).Y)
        ' After the rotation, points 1 and 4 share X, so the left edge maps to U 0 and the higher
        ' of points 1 and 2 maps to V 0.
        Dim minX As Double = Math.Min(frameFacePoints(0).X, frameFacePoints(3).X)

        Dim xOffset As Double = -1 * minX
        Dim yOffset As Double = -1 * maxY
        Dim xRatio As Double = 1 / textureWidth
        ' The negative Y ratio makes V grow downward. Example: with textureHeight 10, a point 5
        ' units below the top gets V 0.5.
        Dim yRatio As Double = -1 / textureHeight

        For Each frameFacePoint As System.Windows.Point In frameFacePoints
            componentMesh.TextureCoordinates.Add(New System.Windows.Point((frameFacePoint.X + xOffset) * xRatio, (frameFacePoint.Y + yOffset) * yRatio))
        Next

        'calculate extrusion textures, only thing that differs is the y coordinates which are based on depth
        Dim inverseTextureHeight As Double = depth * xRatio
        ' Back points copy the V of face points 2 and 3 and shift their U right by depth /
        ' textureWidth, e.g. depth 2 and textureWidth 10 add 0.1.
        componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(1).X + inverseTextureHeight, componentMesh.TextureCoordinates(1).Y))
        componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(2).X + inverseTextureHeight, componentMesh.TextureCoordinates(2).Y))
        If includeOuterEdge Then
            ' Outer-wall points take U from face points 2 and 3 (shifted for the back pair) and V
            ' from face points 1 and 4.
            componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(1).X + inverseTextureHeight, componentMesh.TextureCoordinates(0).Y))
            componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(2).X + inverseTextureHeight, componentMesh.TextureCoordinates(3).Y))
            componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(1).X, componentMesh.TextureCoordinates(0).Y))
            componentMesh.TextureCoordinates.Add(New System.Windows.Point(componentMesh.TextureCoordinates(2).X, componentMesh.TextureCoordinates(3).Y))
        End If

        Return componentMesh

    End Function

#End Region

End Class
