' Builds the 3D frame, sash, hidden outline and grille geometry for a window unit whose head
' slopes from a tall side down to a short side, and derives the member widths that this geometry
' needs. DrawRightTriangleParametric3D reads the unit's parameters and gets jamb, head and sill
' widths from SetFrameDimensions. It then gets sash widths from SetSashDimensions and computes
' quadrilateral outlines, which are extruded into "Sash" and "Frame" layers. SetFrameDimensions
' must run before SetSashDimensions, because it can rewrite the glass-to-sash offsets that
' SetSashDimensions consumes. The finished layers go into the section's PrimeContainer, followed
' by grille bars and optional background shading. SetFrameDimensionsForSlider does the same width
' derivation over per-interval arrays.
Imports DorroTo.RenderControl
Imports System.Math
Imports System.Drawing
Imports DorroTo.RenderControl.Primes
Imports System.Windows.Media.Media3D

Partial Public Class NonCS_DrawingLogic : Inherits VSAPKLibrary

    ''' <summary>
    ''' Draws one sloped-head unit: the tall side is at X when facing "Right" and at X + FrameWidth
    ''' when facing "Left". When the short side is too low to hold a sash, the short jamb is dropped
    ''' and the head meets the sill, giving a triangle.
    ''' </summary>
    Private Sub DrawRightTriangleParametric3D(ByVal window As WeltaRia.AWindow,
                                              ByVal drawingSection As DrawingSection,
                                              ByVal parameters As ParametricItemList,
                                              ByVal drawingInfo As DrawingInformation)
        ' Nothing is drawn or added to the section when the required 3D parameters are missing.
        If IsMissingRequired3DParameters(parameters) Then
            Exit Sub
        End If

        Dim DrawingSashLines As Boolean
        Dim DLOHeadO, DLOLSideO, DLORSideO, DLOSillO As Single
        Dim Facing As String
        Dim FrameHatch As String = Nothing
        Dim FullFrameDepth, FrameHeight, FrameShortSide, FrameHatchScale, FrameHatchAngle, FrameWidth As Single
        Dim GHeadO, GLSideO, GRSideO, GSillO, hPitch, Slope, HeadWidth, HGlassToSashO As Single
        Dim Fixed As Boolean
        Dim LGlassToSashO, LJambWidth As Single
        Dim RTriangleArray As ArrayList
        Dim LSashWidth As Single
        Dim FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4 As PointF
        Dim frameLayer As LayerContainer
        Dim sashLayer As LayerContainer
        Dim RGlassToSashO, RJambWidth, RSashWidth As Single
        Dim SashHatch As String
        Dim SashDepth, SashDepthOffset, SashLeftX, SashHeadWidth, SashSillWidth, SashHatchAngle, SashHatchScale, SGlassToSashO, SashShortSide As Single
        Dim SillHatch As String = Nothing
        SashHatch = Nothing
        Dim SillHatchScale, SillHatchAngle As Single

        'Now we need to determine if we will be drawing the sash lines for the unit
        GetFrameSashTextures(parameters, FrameHatch, FrameHatchAngle, FrameHatchScale, SillHatch, SillHatchAngle, SillHatchScale, SashHatch, SashHatchAngle, SashHatchScale)
        ' GetFrameSashTextures fills the hatch names, angles and scales through its ByRef
        ' arguments. DrawingSashLines controls whether the four glass-to-sash parameters are read
        ' below and how SetFrameDimensions picks its branch.
        DrawingSashLines = DrawSashLinesForUnit(window, parameters, "Glass to Sash Head Offset")

        'Now setting up the original variables
        RTriangleArray = New ArrayList
        ' The view counts as interior only when the parameter exists and its sB text equals "true"
        ' in any letter case; a missing parameter or any other text gives the exterior view.
        Dim intIVFlag As Integer = If(parameters("Interior View") Is Nothing OrElse Not parameters("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase), 0, 1)
        ' The Integer converts to Boolean as 0 to False and 1 to True.
        Dim isIV As Boolean = intIVFlag

        ' IV is -1 for the interior view and 1 otherwise; below, it is used only to mirror the X
        ' coordinates of the hidden outline mesh.
        Dim IV As Integer = Convert.ToInt32(IIf(isIV, -1, 1))
        FrameWidth = parameters("Frame Width").f
        FrameHeight = parameters("Frame Height").f
        FrameShortSide = parameters("Frame Short Side").f
        FullFrameDepth = parameters("Frame Depth").f
        SashDepthOffset = parameters("Sash Depth Offset").f
        SashDepth = parameters("Sash Depth").f
        'if this is the interior view, then we need to flip the sash depth offset
        If isIV Then
            ' Measures the same sash position from the opposite face of the frame. Example: frame
            ' depth 4, sash depth 1.5 and offset 0.5 give 4 - 1.5 - 0.5 = 2.
            SashDepthOffset = FullFrameDepth - SashDepth - SashDepthOffset
        End If
        Dim SillWidth As Single
        ' StartX/StartY is the bottom-left outer corner; every point below is placed relative to
        ' it.
        Dim X As Single = parameters("StartX").f
        Dim Y As Single = parameters("StartY").f
        GSillO = parameters("Glass Sill Offset").f

        ' When the left-side key exists, the right-side key is read as well; otherwise the single
        ' symmetric side offset is used for both sides.
        If (parameters("Glass Left Side Offset") IsNot Nothing) Then
            GLSideO = parameters("Glass Left Side Offset").f
            GRSideO = parameters("Glass Right Side Offset").f
        Else
            GLSideO = parameters("Glass Side Offset").f
            GRSideO = GLSideO
        End If

        GHeadO = parameters("Glass Head Offset").f

        DLOSillO = parameters("Daylight Opening Sill Offset from Glass").f
        If parameters("Daylight Opening Left Side Offset from Glass") IsNot Nothing Then
            DLOLSideO = parameters("Daylight Opening Left Side Offset from Glass").f
            DLORSideO = parameters("Daylight Opening Right Side Offset from Glass").f
        Else
            DLOLSideO = parameters("Daylight Opening Side Offset from Glass").f
            DLORSideO = DLOLSideO
        End If
        DLOHeadO = parameters("Daylight Opening Head Offset from Glass").f

        ' "Glass to Daylight Opening" keys take precedence over the values read just above. In the
        ' ElseIf branch, the symmetric side key wins when present, whereas the reads above prefer
        ' the left/right pair. When both forms exist, the symmetric one is what remains.
        If Not IsNothing(parameters("Glass to Daylight Opening Sill Offset")) Then
            DLOSillO = parameters("Glass to Daylight Opening Sill Offset").f
            If parameters("Glass to Daylight Opening Side Offset") Is Nothing Then
                DLOLSideO = parameters("Glass to Daylight Opening Left Side Offset").f
                DLORSideO = parameters("Glass to Daylight Opening Right Side Offset").f
            Else
                DLOLSideO = parameters("Glass to Daylight Opening Side Offset").f
                DLORSideO = DLOLSideO
            End If
            DLOHeadO = parameters("Glass to Daylight Opening Head Offset").f
        ElseIf parameters("Daylight Opening Sill Offset from Glass") IsNot Nothing Then
            DLOSillO = parameters("Daylight Opening Sill Offset from Glass").f
            If parameters("Daylight Opening Side Offset from Glass") Is Nothing Then
                DLOLSideO = parameters("Daylight Opening Left Side Offset from Glass").f
                DLORSideO = parameters("Daylight Opening Right Side Offset from Glass").f
            Else
                DLOLSideO = parameters("Daylight Opening Side Offset from Glass").f
                DLORSideO = DLOLSideO
            End If
            DLOHeadO = parameters("Daylight Opening Head Offset from Glass").f
        End If

        'If the sash lines are drawn, read the sash-specific parameters
        If DrawingSashLines Then
            ' When sash lines are not drawn, these four stay 0 unless SetFrameDimensions fills
            ' them.
            HGlassToSashO = parameters("Glass to Sash Head Offset").f
            SGlassToSashO = parameters("Glass to Sash Sill Offset").f
            LGlassToSashO = parameters("Glass to Sash Left Side Offset").f
            RGlassToSashO = parameters("Glass to Sash Right Side Offset").f
        End If

        ' Outputs the jamb, head and sill widths. It may also overwrite the four glass-to-sash
        ' offsets through ByRef, and in every branch it keeps glass offset = frame width +
        ' glass-to-sash offset on each side.
        Call SetFrameDimensions(window, DrawingSashLines, GSillO, GLSideO, GRSideO, GHeadO,
                                LGlassToSashO, RGlassToSashO, HGlassToSashO, SGlassToSashO, LJambWidth, RJambWidth,
                                HeadWidth, SillWidth)

        ' Produces the sash member widths (left, right, head, sill) through its last four ByRef
        ' arguments, using the daylight-opening and glass-to-sash offsets that are final at this
        ' point.
        Call SetSashDimensions(DLOSillO, DLOLSideO, DLORSideO, DLOHeadO, LGlassToSashO, RGlassToSashO,
                               HGlassToSashO, SGlassToSashO, LSashWidth, RSashWidth, SashHeadWidth, SashSillWidth)

        'now we're going to set up the point locations
        hPitch = Atan((FrameHeight - FrameShortSide) / FrameWidth)
        ' hPitch above is the head's angle, with rise FrameHeight - FrameShortSide over
        ' FrameWidth; for example, 60 - 20 over 40 gives atan(1) = 45 degrees.
        Facing = parameters("Facing").sB

        ' SashShortSide converts the perpendicular glass head offset into a vertical drop (divide
        ' by cos) and removes the rise across the short-side glass offset (times tan). At 45
        ' degrees with GHeadO 2 and side offset 1, it is 2.828 - 1 = 1.828. Fixed is True unless
        ' the short side minus the sill offset exceeds it.
        Select Case Facing
            Case "Left"
                SashShortSide = ((GHeadO / Cos(hPitch)) - (GLSideO * Tan(hPitch)))
                If FrameShortSide - GSillO > SashShortSide Then
                    Fixed = False
                Else
                    Fixed = True
                End If
            ' Any Facing other than "Left" uses the right glass offset here. The drawing Select
            ' below, however, handles only the exact values "Right" and "Left".
            Case Else 'right facing as default
                SashShortSide = ((GHeadO / Cos(hPitch)) - (GRSideO * Tan(hPitch)))
                If FrameShortSide - GSillO > SashShortSide Then
                    Fixed = False
                Else
                    Fixed = True
                End If
        End Select

        ' SashLeftX is the inner face of the left jamb, where the left sash stile starts.
        SashLeftX = X + LJambWidth
        sashLayer = New LayerContainer("Sash")
        frameLayer = New LayerContainer("Frame")

        'now we need to add the frames 
        Slope = (FrameHeight - FrameShortSide) / FrameWidth

        ' Slope above is tan(hPitch): the head's rise per unit of X, used to find head heights at
        ' a given distance from the short corner.
        Dim RJambTopY, LJambHeadDrop, LSashHeadDrop, RSashTopY, RSashSillRun, RJambSillRun, LJambTopY, RJambHeadDrop, RSashHeadDrop, LSashTopY, LSashSillRun, LJambSillRun As Single

        ' For "Right", the tall corner is at (X, Y + FrameHeight) and the short corner is at (X +
        ' FrameWidth, Y + FrameShortSide). Any other Facing value adds no frame or sash members,
        ' although the outline mesh is still built.
        Select Case Facing
            Case "Right"
                ' The drop of the head's inner edge where it meets the inner face of the tall
                ' jamb; cos(PI/2 - hPitch) is sin(hPitch) and sin(PI/2 - hPitch) is cos(hPitch).
                ' Example at 45 degrees with jamb and head width 2: (1 + 0.7071) / 0.7071 * 2 =
                ' 4.828.
                LJambHeadDrop = Convert.ToSingle((LJambWidth / HeadWidth + Cos(PI / 2 - hPitch)) / Sin(PI / 2 - hPitch) * LJambWidth)
                LSashHeadDrop = Convert.ToSingle((LSashWidth / SashHeadWidth + Cos(PI / 2 - hPitch)) / Sin(PI / 2 - hPitch) * LSashWidth)
                ' Tall jamb outline, in order: outer top, inner top lowered by the head drop,
                ' inner at the sill top, and outer bottom. It is extruded from depth 0 through the
                ' full frame depth.
                FrameShortPoint1 = New PointF(X, Y + FrameHeight)
                FrameShortPoint2 = New PointF(X + LJambWidth, Y + FrameHeight - LJambHeadDrop)
                FrameShortPoint3 = New PointF(X + LJambWidth, Y + SillWidth)
                FrameShortPoint4 = New PointF(X, Y)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))

                ' When Fixed, the sill's inner edge is cut back at the short end so it meets the
                ' sloped head, using the same formula with the sill width; at 45 degrees with sill
                ' and head width 2 this gives 4.828. Otherwise the cut equals the short jamb
                ' width.
                If Fixed Then
                    RJambSillRun = Convert.ToSingle((SillWidth / HeadWidth + Cos(hPitch)) / Sin(hPitch) * SillWidth)
                Else
                    RJambSillRun = RJambWidth
                End If

                ' The sill spans the full width and uses the sill hatch rather than the frame
                ' hatch.
                FrameShortPoint1 = New PointF(X, Y)
                FrameShortPoint2 = New PointF(X + LJambWidth, Y + SillWidth)
                FrameShortPoint3 = New PointF(X + FrameWidth - RJambSillRun, Y + SillWidth)
                FrameShortPoint4 = New PointF(X + FrameWidth, Y)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, SillHatch, SillHatchAngle, SillHatchScale, False, isIV))

                ' RJambTopY is where the head's inner edge meets the short jamb's inner face.
                ' Moving RJambWidth left from the short corner raises the head by Slope *
                ' RJambWidth, and the head's vertical thickness is HeadWidth / cos(hPitch).
                ' Example: Y 0, short side 20, slope 1, widths 2 gives 2 + 20 - 2.828 = 19.172.
                If Fixed Then
                    RJambTopY = Y + SillWidth
                Else
                    RJambTopY = Convert.ToSingle(Slope * RJambWidth + Y + FrameShortSide - HeadWidth / Sin(PI / 2 - hPitch))
                End If

                ' Head outline runs from the short outer corner to the tall outer corner. When
                ' Fixed, its lower short end sits on the sill top.
                FrameShortPoint1 = New PointF(X + FrameWidth, Y + FrameShortSide)
                FrameShortPoint2 = New PointF(X + FrameWidth - RJambSillRun, RJambTopY)
                FrameShortPoint3 = New PointF(X + LJambWidth, Y + FrameHeight - LJambHeadDrop)
                FrameShortPoint4 = New PointF(X, Y + FrameHeight)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))

                ' The short jamb exists only when the unit is not Fixed.
                If Not Fixed Then
                    FrameShortPoint1 = New PointF(X + FrameWidth, Y)
                    FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                    FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth, RJambTopY)
                    FrameShortPoint4 = New PointF(X + FrameWidth, Y + FrameShortSide)
                    frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))
                End If

                'Drawing the sash here
                FrameShortPoint1 = New PointF(SashLeftX, Y + FrameHeight - LJambHeadDrop)
                ' Sash members are extruded from -SashDepthOffset with thickness SashDepth. Their
                ' outer edges reuse the frame's inner points, so the sash nests exactly inside the
                ' frame.
                FrameShortPoint2 = New PointF(SashLeftX + LSashWidth, Y + FrameHeight - LJambHeadDrop - LSashHeadDrop)
                FrameShortPoint3 = New PointF(SashLeftX + LSashWidth, Y + SillWidth + SashSillWidth)
                FrameShortPoint4 = New PointF(SashLeftX, Y + SillWidth)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                ' Same sill-run formula as the frame, applied to the sash sill and sash head
                ' widths.
                If Fixed Then
                    RSashSillRun = Convert.ToSingle((SashSillWidth / SashHeadWidth + Cos(hPitch)) / Sin(hPitch) * SashSillWidth)
                Else
                    RSashSillRun = RSashWidth
                End If

                FrameShortPoint1 = New PointF(X + LJambWidth, Y + SillWidth)
                FrameShortPoint2 = New PointF(X + LJambWidth + LSashWidth, Y + SillWidth + SashSillWidth)
                ' The sash sill ends short of the frame's own sill cut by its own cut, so both
                ' sloped ends follow the head.
                FrameShortPoint3 = New PointF(X + FrameWidth - RSashSillRun - RJambSillRun, Y + SillWidth + SashSillWidth)
                FrameShortPoint4 = New PointF(X + FrameWidth - RJambSillRun, Y + SillWidth)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                If Fixed Then
                    RSashTopY = Y + SillWidth + SashSillWidth
                Else
                    ' Same construction as RJambTopY, but measured across jamb plus stile width
                    ' and below head plus sash head thickness.
                    RSashTopY = Convert.ToSingle(Slope * (RJambWidth + RSashWidth) + (Y + FrameShortSide) - (SashHeadWidth + HeadWidth) / Sin(PI / 2 - hPitch))
                End If

                FrameShortPoint1 = New PointF(X + FrameWidth - RJambSillRun, RJambTopY)
                FrameShortPoint2 = New PointF(X + FrameWidth - RSashSillRun - RJambSillRun, RSashTopY)
                FrameShortPoint3 = New PointF(SashLeftX + LSashWidth, Y + FrameHeight - LJambHeadDrop - LSashHeadDrop)
                FrameShortPoint4 = New PointF(SashLeftX, Y + FrameHeight - LJambHeadDrop)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                ' The short-side sash stile is drawn only when the unit is not Fixed.
                If Not Fixed Then
                    FrameShortPoint1 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                    FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, Y + SillWidth + SashSillWidth)
                    FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, RSashTopY)
                    FrameShortPoint4 = New PointF(X + FrameWidth - RJambWidth, RJambTopY)
                    sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))
                End If

            ' Mirror of "Right": the tall corner is at (X + FrameWidth, Y + FrameHeight) and the
            ' short corner is at (X, Y + FrameShortSide), so the head drop and sill cuts move to
            ' the opposite jambs.
            Case "Left"
                RJambHeadDrop = Convert.ToSingle((RJambWidth / HeadWidth + Cos(PI / 2 - hPitch)) / Sin(PI / 2 - hPitch) * RJambWidth)
                RSashHeadDrop = Convert.ToSingle((RSashWidth / SashHeadWidth + Cos(PI / 2 - hPitch)) / Sin(PI / 2 - hPitch) * RSashWidth)

                FrameShortPoint1 = New PointF(X + FrameWidth, Y)
                FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth, Y + FrameHeight - RJambHeadDrop)
                FrameShortPoint4 = New PointF(X + FrameWidth, Y + FrameHeight)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))

                If Fixed Then
                    ' When Fixed, this is the sill cut at the short left end, which lets the sill
                    ' meet the sloped head.
                    LJambSillRun = Convert.ToSingle((SillWidth / HeadWidth + Cos(hPitch)) / Sin(hPitch) * SillWidth)
                Else
                    LJambSillRun = LJambWidth
                End If

                FrameShortPoint1 = New PointF(X, Y)
                FrameShortPoint2 = New PointF(X + LJambSillRun, Y + SillWidth)
                FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                FrameShortPoint4 = New PointF(X + FrameWidth, Y)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, SillHatch, SillHatchAngle, SillHatchScale, False, isIV))

                If Fixed Then
                    LJambTopY = Y + SillWidth
                Else
                    ' Moving LJambWidth right from the short left corner raises the head by Slope
                    ' * LJambWidth; the head's vertical thickness is then subtracted.
                    LJambTopY = Convert.ToSingle(Slope * LJambWidth + Y + FrameShortSide - HeadWidth / Sin(PI / 2 - hPitch))
                End If

                FrameShortPoint1 = New PointF(X + FrameWidth, Y + FrameHeight)
                FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth, Y + FrameHeight - RJambHeadDrop)
                FrameShortPoint3 = New PointF(X + LJambSillRun, LJambTopY)
                FrameShortPoint4 = New PointF(X, Y + FrameShortSide)
                frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))

                If Not Fixed Then
                    FrameShortPoint1 = New PointF(X, Y + FrameShortSide)
                    FrameShortPoint2 = New PointF(X + LJambWidth, LJambTopY)
                    FrameShortPoint3 = New PointF(X + LJambWidth, Y + SillWidth)
                    FrameShortPoint4 = New PointF(X, Y)
                    frameLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, 0, FullFrameDepth, FrameHatch, FrameHatchAngle, FrameHatchScale, False, isIV))
                End If

                'Drawing the sash here
                FrameShortPoint1 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, Y + SillWidth + SashSillWidth)
                FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, Y + FrameHeight - RJambHeadDrop - RSashHeadDrop)
                FrameShortPoint4 = New PointF(X + FrameWidth - RJambWidth, Y + FrameHeight - RJambHeadDrop)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                If Fixed Then
                    LSashSillRun = Convert.ToSingle((SashSillWidth / SashHeadWidth + Cos(hPitch)) / Sin(hPitch) * SashSillWidth)
                Else
                    LSashSillRun = LSashWidth
                End If

                FrameShortPoint1 = New PointF(X + LJambSillRun, Y + SillWidth)
                FrameShortPoint2 = New PointF(X + LJambSillRun + LSashSillRun, Y + SillWidth + SashSillWidth)
                FrameShortPoint3 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, Y + SillWidth + SashSillWidth)
                FrameShortPoint4 = New PointF(X + FrameWidth - RJambWidth, Y + SillWidth)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                If Fixed Then
                    LSashTopY = Y + SillWidth + SashSillWidth
                Else
                    ' Since SashLeftX = X + LJambWidth, Slope * (SashLeftX + LSashWidth) - Slope *
                    ' X equals Slope * (LJambWidth + LSashWidth). This is the mirror of RSashTopY.
                    LSashTopY = Convert.ToSingle(Slope * (SashLeftX + LSashWidth) + (Y + FrameShortSide) - Slope * X - (SashHeadWidth + HeadWidth) / Sin(PI / 2 - hPitch))
                End If

                FrameShortPoint1 = New PointF(X + FrameWidth - RJambWidth, Y + FrameHeight - RJambHeadDrop)
                FrameShortPoint2 = New PointF(X + FrameWidth - RJambWidth - RSashWidth, Y + FrameHeight - RJambHeadDrop - RSashHeadDrop)
                FrameShortPoint3 = New PointF(X + LJambSillRun + LSashSillRun, LSashTopY)
                FrameShortPoint4 = New PointF(X + LJambSillRun, LJambTopY)
                sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))

                If Not Fixed Then
                    ' This stile is drawn only when not Fixed, and then LJambSillRun equals
                    ' LJambWidth, so SashLeftX lines up with the sash sill start used above.
                    FrameShortPoint1 = New PointF(SashLeftX, LJambTopY)
                    FrameShortPoint2 = New PointF(SashLeftX + LSashWidth, LSashTopY)
                    FrameShortPoint3 = New PointF(SashLeftX + LSashWidth, Y + SillWidth + SashSillWidth)
                    FrameShortPoint4 = New PointF(SashLeftX, Y + SillWidth)
                    sashLayer.AddPrime(CreateStraightComponentMesh(FrameShortPoint1, FrameShortPoint2, FrameShortPoint3, FrameShortPoint4, -SashDepthOffset, SashDepth, SashHatch, SashHatchAngle, SashHatchScale, False, isIV))
                End If
        End Select

        ' The layer order is sash, frame, then the outline layer; the loop below adds them to the
        ' section in that order.
        Call RTriangleArray.Add(sashLayer)
        RTriangleArray.Add(frameLayer)

        Dim hitTestLayer As New LayerContainer("Hit Test")
        Dim newHitTest3DMesh As New Draw3DMesh

        ' When Fixed, the outline is a single triangle: both bottom corners plus the tall corner.
        ' The tall corner is at the right for "Left" and at the left otherwise.
        If Fixed Then
            'When drawing the Interior View, the view is flipped horizontally 
            'so we are switching the X values.
            newHitTest3DMesh.Positions = New List(Of Point3D)(3)
            newHitTest3DMesh.Positions.Add(New Point3D(IV * X, Y, 0))
            newHitTest3DMesh.Positions.Add(New Point3D(IV * (X + FrameWidth), Y, 0))
            If Facing = "Left" Then
                newHitTest3DMesh.Positions.Add(New Point3D(IV * (X + FrameWidth), Y + FrameHeight, 0))
            Else
                newHitTest3DMesh.Positions.Add(New Point3D(IV * X, Y + FrameHeight, 0))
            End If
            newHitTest3DMesh.Normals = New List(Of Vector3D) From {
                New Vector3D(0, 0, 1),
                New Vector3D(0, 0, 1),
                New Vector3D(0, 0, 1)
            }
            ' Negating X for the interior view reverses the triangle's winding, so the index order
            ' is swapped to keep the face oriented toward the +Z normals.
            If isIV Then
                newHitTest3DMesh.TriangleIndices = New List(Of Integer) From {0, 2, 1}
            Else
                newHitTest3DMesh.TriangleIndices = New List(Of Integer) From {0, 1, 2}
            End If
        Else
            ' When not Fixed, four corners run around the outline from bottom-left, and two
            ' triangles fan from vertex 0.
            newHitTest3DMesh.Positions = New List(Of Point3D)(4)
            newHitTest3DMesh.Positions.Add(New Point3D(IV * X, Y, 0))
            newHitTest3DMesh.Positions.Add(New Point3D(IV * (X + FrameWidth), Y, 0))
            If Facing = "Left" Then
                newHitTest3DMesh.Positions.Add(New Point3D(IV * (X + FrameWidth), Y + FrameHeight, 0))
                newHitTest3DMesh.Positions.Add(New Point3D(IV * X, Y + FrameShortSide, 0))
            Else
                newHitTest3DMesh.Positions.Add(New Point3D(IV * (X + FrameWidth), Y + FrameShortSide, 0))
                newHitTest3DMesh.Positions.Add(New Point3D(IV * X, Y + FrameHeight, 0))
            End If
            newHitTest3DMesh.Normals = New List(Of Vector3D) From {
                                                   New Vector3D(0, 0, 1),
                                                   New Vector3D(0, 0, 1),
                                                   New Vector3D(0, 0, 1),
                                                   New Vector3D(0, 0, 1)
                                               }
            If isIV Then
                newHitTest3DMesh.TriangleIndices = New List(Of Integer) From {0, 2, 1, 0, 3, 2}
            Else
                newHitTest3DMesh.TriangleIndices = New List(Of Integer) From {0, 1, 2, 0, 2, 3}
            End If
        End If
        ' The outline mesh is flagged Hidden and sits at depth 0, covering the unit's full outer
        ' shape.
        newHitTest3DMesh.Hidden = True
        hitTestLayer.AddPrime(newHitTest3DMesh)
        RTriangleArray.Add(hitTestLayer)

        Dim section As PrimeContainer = window.GetPC(drawingSection)
        Dim NoOffsetsArray As New ArrayList
        For Each noOffsetPrime As Object In NoOffsetsArray
            section.AddPrime(noOffsetPrime)
        Next
        ' Layers are added in list order.
        For Each layer As Object In RTriangleArray
            section.AddLayer(layer)
        Next

        ' Grille bars are placed from the sash depth offset, which has already been flipped for
        ' the interior view.
        DrawGrilleForWindow3D(window, drawingSection, parameters, SashDepthOffset, SashDepth)

        ' Background shading is applied only when the parameter exists, working from the section
        ' that now contains the outline layer.
        If (parameters("Background Color Shading") IsNot Nothing) Then
            GetBackgroundShadingLayerFromHitTest(section, parameters("Background Color Shading").sB)
        End If
    End Sub

    ''' <summary>
    ''' Starts at the sash's mid-depth and lowers the depth by 0.001 before each bar, so no two bars
    ''' share a depth. With offset 0.5 and depth 1.5, the bars go at 1.249, 1.248 and so on. Nothing
    ''' is drawn when the window has no grille pattern.
    ''' </summary>
    Private Sub DrawGrilleForWindow3D(ByVal window As AWindow, _
                                   ByVal drawingSection As DrawingSection, _
                                   ByVal parameters As ParametricItemList, _
                                   ByVal SashDepthOffset As Single, _
                                   ByVal SashDepth As Single)

        Dim CurrentOffset As Single = SashDepthOffset + (SashDepth / 2)
        If window.Grillepattern IsNot Nothing Then
            For Each bar As GrilleBar In window.Grillepattern.GrilleBars
                CurrentOffset = CurrentOffset - 0.001F
                DrawGrilleBar3D(bar, drawingSection, parameters, CurrentOffset)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Chooses jamb, head and sill widths in one of three ways and keeps glass offset = frame width
    ''' + glass-to-sash offset on every side. The glass-to-sash offsets are in/out: read in the
    ''' first branch and written in the other two.
    ''' </summary>
    Private Sub SetFrameDimensions(ByVal Unit As AWindow, ByVal DrawingSashLines As Boolean, _
                                       ByVal GSillO As Single, _
                                       ByVal GLSideO As Single, _
                                       ByVal GRSideO As Single, _
                                       ByVal GHeadO As Single, _
                                       ByRef LGlassToSashO As Single, _
                                       ByRef RGlassToSashO As Single, _
                                       ByRef HGlassToSashO As Single, _
                                       ByRef SGlassToSashO As Single, _
                                       ByRef LJambWidth As Single, _
                                       ByRef RJambWidth As Single, _
                                       ByRef HeadWidth As Single, _
                                       ByRef SillWidth As Single)

        'Determine whether the non-sash linework is present 
        'Therfore the "Sash Offset Values" (Sash to Glass) are present
        Dim useSashOffsetValues As Boolean = If(DrawingSashLines AndAlso HasSashOffsetValues(LGlassToSashO, RGlassToSashO, HGlassToSashO, SGlassToSashO), True, False)

        'If so, the SashToGlass values are used rather than the Glass to Frame Offsets
        If useSashOffsetValues Then
            ' Frame members end where the sash begins. Example: glass side offset 3 with
            ' glass-to-sash offset 1 gives a jamb width of 2.
            LJambWidth = GLSideO - LGlassToSashO
            RJambWidth = GRSideO - RGlassToSashO
            HeadWidth = GHeadO - HGlassToSashO
            SillWidth = GSillO - SGlassToSashO

            'Else if the Unit has other Paradigm Offset values defined...
        ElseIf IsDirectSet(Unit) Then
            ' For a direct-set unit, the frame reaches the glass, so every glass-to-sash offset
            ' becomes 0 and the widths equal the glass offsets.
            LGlassToSashO = 0
            RGlassToSashO = 0
            HGlassToSashO = 0
            SGlassToSashO = 0


            LJambWidth = GLSideO
            RJambWidth = GRSideO
            HeadWidth = GHeadO
            SillWidth = GSillO
        Else
            ' The helper supplies default widths, and the glass-to-sash offsets are then
            ' back-computed as whatever remains of each glass offset.
            SetDefaultFrameDimensionsForNonDirectSetUnit(GSillO, GLSideO, GRSideO, GHeadO, LJambWidth, RJambWidth, HeadWidth, SillWidth)

            LGlassToSashO = GLSideO - LJambWidth
            RGlassToSashO = GRSideO - RJambWidth
            SGlassToSashO = GSillO - SillWidth
            HGlassToSashO = GHeadO - HeadWidth
        End If
    End Sub

    ''' <summary>
    ''' Slider version: each array holds one value per sash interval, ordered left to right, and all
    ''' arrays must be the same length. The arrays are passed ByVal, but their elements are written
    ''' in place, so the glass-to-sash changes reach the caller.
    ''' </summary>
    Private Sub SetFrameDimensionsForSlider(ByVal DrawingSashLines As Boolean,
                                       ByVal SashDepthOffset() As Single,
                                       ByVal GSillO() As Single,
                                       ByVal GLSideO() As Single,
                                       ByVal GRSideO() As Single,
                                       ByVal GHeadO() As Single,
                                       ByVal LGlassToSashO() As Single,
                                       ByVal RGlassToSashO() As Single,
                                       ByVal HGlassToSashO() As Single,
                                       ByVal SGlassToSashO() As Single,
                                       ByRef LJambWidth As Single,
                                       ByRef RJambWidth As Single,
                                       ByRef HeadWidth As Single,
                                       ByRef SillWidth As Single)
        Dim i As Integer
        If DrawingSashLines AndAlso HasSashOffsetValues(LGlassToSashO, RGlassToSashO, HGlassToSashO, SGlassToSashO) Then

            ' The outer jambs come from the first interval (left) and the last interval (right); a
            ' single-interval array uses index 0 for both.
            LJambWidth = GLSideO(0) - LGlassToSashO(0)

            'If the array is single interval fixed sash that has Elem index = 0 and in a multi-interval slider, the last interval
            RJambWidth = GRSideO(GRSideO.Length - 1) - RGlassToSashO(RGlassToSashO.Length - 1)
            SillWidth = GSillO(0) - SGlassToSashO(0)
            HeadWidth = GHeadO(0) - HGlassToSashO(0)

            ' The sill and head widths are the largest glass-minus-sash value over all intervals.
            For i = 1 To GSillO.Length - 1
                If SillWidth < (GSillO(i) - SGlassToSashO(i)) Then
                    SillWidth = GSillO(i) - SGlassToSashO(i)
                End If
                If HeadWidth < (GHeadO(i) - HGlassToSashO(i)) Then
                    HeadWidth = GHeadO(i) - HGlassToSashO(i)
                End If
            Next

            ' Fills zero glass-to-sash offsets at interior meeting sides. For a left side, a sash
            ' in the same depth plane as its left neighbour subtracts that neighbour's right
            ' offset. Example: 1 + 1 - 0.5 = 1.5 in the same plane, or 1 + 1 = 2 in a different
            ' plane.
            For i = 0 To GHeadO.Length - 1
                If i > 0 AndAlso LGlassToSashO(i) = 0 Then
                    If SashDepthOffset(i) = SashDepthOffset(i - 1) Then
                        LGlassToSashO(i) = GLSideO(i) + GRSideO(i - 1) - RGlassToSashO(i - 1)
                    Else
                        LGlassToSashO(i) = GLSideO(i) + GRSideO(i - 1)
                    End If
                End If

                ' For a right side in the same plane as the next sash, if the next left offset is
                ' still 0, both sides just take their own glass offsets. The next interval's left
                ' check then sees a non-zero value and is skipped, so the loop order matters.
                If i < GHeadO.Length - 1 AndAlso RGlassToSashO(i) = 0 Then
                    If SashDepthOffset(i) = SashDepthOffset(i + 1) Then
                        If LGlassToSashO(i + 1) = 0 Then
                            LGlassToSashO(i + 1) = GLSideO(i + 1)
                            RGlassToSashO(i) = GRSideO(i)
                        Else
                            RGlassToSashO(i) = GRSideO(i) + GLSideO(i + 1) - LGlassToSashO(i + 1)
                        End If
                    Else
                        RGlassToSashO(i) = GRSideO(i) + GLSideO(i + 1)
                    End If
                End If
            Next
        Else
            ' Uses the smallest sill and head glass offsets over all intervals, so the shared
            ' frame fits every interval. The arrays must hold at least one interval, because
            ' element 0 is read below.
            Dim minSillO As Single = Single.MaxValue
            Dim minHeadO As Single = Single.MaxValue
            For i = 0 To GSillO.Length - 1
                If minSillO > GSillO(i) Then
                    minSillO = GSillO(i)
                End If

                If minHeadO > GHeadO(i) Then
                    minHeadO = GHeadO(i)
                End If
            Next
            SetDefaultFrameDimensionsForNonDirectSetUnit(minSillO,
                                                        GLSideO(0),
                                                        GRSideO(GRSideO.Length - 1),
                                                        minHeadO,
                                                        LJambWidth, RJambWidth, HeadWidth, SillWidth)
            ' Only the outermost sides subtract the jamb width. An interior side keeps its own
            ' glass offset when the neighbour shares its depth, and otherwise adds the neighbour's
            ' facing glass offset.
            For i = 0 To LGlassToSashO.Length - 1
                If i = 0 Then
                    LGlassToSashO(i) = GLSideO(i) - LJambWidth
                ElseIf SashDepthOffset(i) = SashDepthOffset(i - 1) Then
                    LGlassToSashO(i) = GLSideO(i)
                Else
                    LGlassToSashO(i) = GLSideO(i) + GRSideO(i - 1)
                End If

                If i = LGlassToSashO.Length - 1 Then
                    RGlassToSashO(i) = GRSideO(i) - RJambWidth
                ElseIf SashDepthOffset(i) = SashDepthOffset(i + 1) Then
                    RGlassToSashO(i) = GRSideO(i)
                Else
                    RGlassToSashO(i) = GRSideO(i) + GLSideO(i + 1)
                End If
                ' The sill and head widths are shared by all intervals, so each interval's offset
                ' is what remains of its own glass offset; for example, 3 - 2 = 1.
                SGlassToSashO(i) = GSillO(i) - SillWidth
                HGlassToSashO(i) = GHeadO(i) - HeadWidth
            Next

        End If
    End Sub

End Class
