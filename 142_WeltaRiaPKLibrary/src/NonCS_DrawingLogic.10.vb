' Builds a 3D model of an eyebrow or legged arch window for one drawing section from a list of
' named parameters. The routine works out a circle from the frame's width, height and radius. It
' then makes two passes with the same local variables: first the sash, then the frame around it.
' Each pass makes straight legs when the circle meets the frame sides above the base line, a
' 45-segment arc strip and a bottom rail, and collects them in its own LayerContainer. A hidden
' hit-test layer comes next, and all three layers go into the section's prime container before the
' grille is drawn. SetFrameDimensions must run before SetSashDimensions, and every angle is
' measured counterclockwise from +x around a center that lies below the base line.
Option Explicit On
Option Strict On
Imports WeltaRia.CommonLibrary.UtilitiesLibrary
Imports DorroTo.RenderControl.Primes
Imports WeltaRia.PKLibrary.NonCS_DrawingLogic.ComplexLayerOperations
Imports WeltaRia.PKLibrary.NonCS_DrawingLogic.DimensioningOperations
Imports WeltaRia.PKLibrary.NonCS_DrawingLogic.HitTestOperations
Imports WeltaRia.PKLibrary.NonCS_DrawingLogic.RectangleOperations
Imports WeltaRia.CommonLibrary.MathLibrary.MathLibrary
Imports System.Math
Imports System.Windows.Media.Media3D
Imports WeltaRia.VSAPKLibrary.CurvedVSAP
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Media

Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

#Region "Draw Eyebrow"

    ''' <summary>
    ''' Every length is read from parameters. The circle's center sits ArcDipDistance below StartY.
    ''' A frame narrower than the circle's chord at the base line therefore gets straight legs, and
    ''' a frame at least as wide becomes a pure eyebrow arc.
    ''' </summary>
    Private Sub DrawEyebrowParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        ' Returns before anything is built when either glass offset item is absent, because both
        ' are read through .f further down.
        If parameters.Item("Glass Sill Offset") Is Nothing Then Exit Sub
        If parameters.Item("Glass Head Offset") Is Nothing Then Exit Sub

        ' A further check of the required parameters; when it reports a gap, no layer is added and
        ' no grille is drawn.
        If IsMissingRequired3DParameters(parameters) = True Then Exit Sub

        'Declare Variables
        Dim RightStartAngle, LeftStartAngle, RightEndAngle, LeftEndAngle As Double
        Dim FrameTextureFilename As String = Nothing
        Dim GlassBeadTextureFilename As String = Nothing
        Dim SashTextureFilename As String = Nothing

        Dim flipReference As Integer
        Dim ArcHeight, ArcDipDistance, ArcDipAngle As Double
        Dim ArcRadius As Single
        Dim SashUpAngle As Double
        Dim ArcCenterY As Double

        Dim bInteriorView As Boolean
        Dim StartX, StartY As Single
        Dim FrameTextureWidth, FrameTextureHeight, SashTextureWidth, SashTextureHeight, GlassBeadTextureWidth, GlassBeadTextureHeight As Single
        Dim TotalDistance As Double
        Dim FrameDepth, SashDepth, SashDepthOffset As Single
        Dim TotalFrameWidth, TotalArcHeight As Single
        Dim GlassToFrameHead, GlassToFrameSill As Single
        Dim GlassToFrameLeftSide, GlassToFrameRightSide As Single
        Dim DayLightToGlassHead, DayLightToGlassSill As Single
        Dim DayLightToLeftGlass, DayLightToRightGlass As Single
        Dim GlassToSashHead, GlassToSashSill As Single
        Dim GlassToSashLeftSide, GlassToSashRightSide As Single
        Dim SashToFrameHead, SashToFrameSill As Single
        Dim SashToFrameLeftSide, SashToFrameRightSide As Single
        Dim SashLeftSideWidth, SashRightSideWidth, SashHeadWidth, SashSillWidth As Single
        Dim SashArcLength, SashOuterArcLength As Double
        Dim ArcStartAngle, ArcEndAngle, ArcAngleIncrement, ArcIntervalAngleIncrement As Double
        Dim ArchCenterX, ArchCenterDeltaX As Single
        Dim Point1, Point2, Point3, Point4 As PointF
        Dim ArcPoint1, ArcPoint2, ArcPoint3 As Point3D
        Dim Normal1 As Vector3D


        Dim bSash As Boolean

        Dim GrilleDivisions As Integer

        '******************************************
        'Get Texture File Names for Frame and Sash
        '******************************************
        Call GetFrameSashTextures(parameters, FrameTextureFilename, FrameTextureWidth, FrameTextureHeight, GlassBeadTextureFilename, GlassBeadTextureWidth, GlassBeadTextureHeight, SashTextureFilename, SashTextureWidth, SashTextureHeight)

        ' ****************************
        '   Declare Negative Flip Parameter 
        '   if object is an exterior view then 1
        '   if object is an interior view then -1
        ' ****************************
        If parameters.Item("Interior View") IsNot Nothing AndAlso parameters.Item("Interior View").sB.Equals("true", StringComparison.InvariantCultureIgnoreCase) Then bInteriorView = True Else bInteriorView = False
        ' flipReference multiplies every arc X coordinate, so an interior view mirrors the arc
        ' meshes about x = 0. The triangle winding further down is reversed to match.
        flipReference = System.Convert.ToInt32(IIf(bInteriorView = True, -1, 1))
        FrameDepth = parameters.Item("Frame Depth").f
        SashDepth = parameters.Item("Sash Depth").f
        SashDepthOffset = parameters.Item("Sash Depth Offset").f

        ' In an interior view the sash offset is measured from the other face of the frame. Frame
        ' depth 4, sash depth 2 and offset 0.5 give 4 - 2 - 0.5 = 1.5. This mirrored value is also
        ' handed to the grille.
        If bInteriorView = True Then SashDepthOffset = FrameDepth - SashDepth - SashDepthOffset


        '********************************
        'Create arraylist to hold drawing
        '********************************
        Dim LayerList2d As New ArrayList
        'only 3 arraylist for materials
        Dim Sash2DLayerList As New ArrayList
        Dim Glazing3DLayerList As New ArrayList

        TotalFrameWidth = parameters.Item("Frame Width").f
        TotalArcHeight = parameters.Item("Frame Height").f

        ArcRadius = parameters.Item("Frame Radius").f

        ' Distance from the circle's center down below the base line StartY: radius 30 and height
        ' 20 put the center 10 below it.
        ArcDipDistance = ArcRadius - TotalArcHeight

        ' ArcDipAngle is a length, not an angle: it is the height at which the circle crosses the
        ' frame's side edges, which is the height of the straight legs. With radius 30, height 20
        ' and width 50 it is sqrt(900 - 625) - 10, about 6.58. A width wider than the circle's
        ' chord makes the square root NaN.
        ArcDipAngle = Sqrt(ArcRadius ^ 2 - (TotalFrameWidth / 2) ^ 2) - ArcDipDistance
        ' NaN, negative and tiny leg heights all become 0, and that value selects the eyebrow
        ' geometry in every branch below.
        If ArcDipAngle < 0.001 OrElse Double.IsNaN(ArcDipAngle) Then ArcDipAngle = 0
        StartX = parameters.Item("StartX").f
        StartY = parameters.Item("StartY").f

        'Test if eyebrow or full circle arch
        'If eyebrow arch
        If ArcDipAngle = 0 Then
            Dim vwidth As Single
            ' With no legs, the frame width becomes the chord where the circle crosses the base
            ' line. With radius 30 and dip 10 that is 2 * sqrt(800), about 56.57. StartX is
            ' moved right by half of the leftover width: for width 60 it grows by (60 - 56.57) / 2,
            ' about 1.71.
            vwidth = CSng(Math.Sqrt((ArcRadius ^ 2) - (ArcDipDistance) ^ 2) * 2)
            'Reset StartX translation parameter
            StartX = StartX + (TotalFrameWidth - vwidth) / 2
            ' From here on TotalFrameWidth is the chord, so the center X and every right-hand x
            ' position use the narrowed width.
            TotalFrameWidth = vwidth
        End If

        GlassToFrameSill = parameters.Item("Glass Sill Offset").f
        GlassToFrameHead = parameters.Item("Glass Head Offset").f
        ' Added ability for either individual offsets or single offset
        If parameters.Item("Glass Side Offset") IsNot Nothing Then
            ' A single side offset, when present, takes precedence over the left and right pair,
            ' and both sides get the same value.
            GlassToFrameLeftSide = parameters.Item("Glass Side Offset").f
            GlassToFrameRightSide = GlassToFrameLeftSide
        Else
            GlassToFrameLeftSide = parameters.Item("Glass Left Side Offset").f
            GlassToFrameRightSide = parameters.Item("Glass Right Side Offset").f
        End If
        DayLightToGlassSill = parameters.Item("Daylight Opening Sill Offset from Glass").f
        DayLightToGlassHead = parameters.Item("Daylight Opening Head Offset from Glass").f
        ' Added ability for either individual offsets or single offset
        If parameters.Item("Daylight Opening Side Offset from Glass") IsNot Nothing Then
            ' Same rule as for the glass offsets: one shared daylight side offset takes precedence
            ' over separate left and right values.
            DayLightToLeftGlass = parameters.Item("Daylight Opening Side Offset from Glass").f
            DayLightToRightGlass = DayLightToLeftGlass
        Else
            DayLightToLeftGlass = parameters.Item("Daylight Opening Left Side Offset from Glass").f
            DayLightToRightGlass = parameters.Item("Daylight Opening Right Side Offset from Glass").f
        End If


        '***********************************************************
        ' *  Draw Glass Outline
        ' *
        ' ***********************************************************

        'Set Glass/Sash Dimensions from Frame

        bSash = DrawSashLinesForUnit(window, parameters, "Glass to Sash Head Offset") 'Test if a single pane window

        ' For a single-pane unit the glass-to-sash offsets stay at 0 when they are passed into
        ' SetFrameDimensions.
        If bSash = True Then
            GlassToSashHead = parameters.Item("Glass to Sash Head Offset").f
            GlassToSashSill = parameters.Item("Glass to Sash Sill Offset").f
            GlassToSashLeftSide = parameters.Item("Glass to Sash Left Side Offset").f
            GlassToSashRightSide = parameters.Item("Glass to Sash Right Side Offset").f
        End If

        ' The SashToFrame values are assigned only through this call, and all sash and frame
        ' geometry below depends on them.
        SetFrameDimensions(window, bSash, _
                            GlassToFrameSill, GlassToFrameLeftSide, GlassToFrameRightSide, GlassToFrameHead, _
                            GlassToSashLeftSide, GlassToSashRightSide, GlassToSashHead, GlassToSashSill, _
                            SashToFrameLeftSide, SashToFrameRightSide, SashToFrameHead, SashToFrameSill)

        'Sash to Frame Dimensions must be set first
        SetSashDimensions(DayLightToGlassSill, DayLightToLeftGlass, DayLightToRightGlass, DayLightToGlassHead, _
                                    GlassToSashLeftSide, GlassToSashRightSide, GlassToSashHead, GlassToSashSill, _
                                    SashLeftSideWidth, SashRightSideWidth, SashHeadWidth, SashSillWidth)

        'Number of integer angle divisions
        GrilleDivisions = 45

        'Set 3-point arc parameters
        ArcHeight = ArcRadius - SashToFrameHead - SashHeadWidth
        ' In the sash pass ArcHeight is the inner radius of the sash arc (radius less head
        ' clearance and sash head width), and RightEndAngle, despite its name, is the outer
        ' radius. GrilleDivisions (45) is the number of segments each arc is split into.
        RightEndAngle = ArcRadius - SashToFrameHead
        ' The circle's center Y lies ArcDipDistance below the base line; TotalDistance is its X,
        ' midway across the frame.
        ArcCenterY = StartY - ArcDipDistance
        TotalDistance = TotalFrameWidth / 2 + StartX

        '**********************************************************
        '   Draw Sash parameters
        '**********************************************************

        Dim SashLayerContainer As New LayerContainer("Sash")
        ' Legs case. SashUpAngle is where the sash's outer arc meets the sash's right edge, and
        ' LeftStartAngle is where the inner arc meets the inner edge of the right sash side. Each
        ' sweep is PI minus twice its start angle, so each arc is symmetric about the vertical
        ' through the center.
        If ArcDipAngle > 0 Then
            SashUpAngle = Acos(((TotalFrameWidth / 2) - SashToFrameRightSide) / RightEndAngle)
            LeftStartAngle = Acos(((TotalFrameWidth / 2) - SashToFrameRightSide - SashRightSideWidth) / ArcHeight)
            LeftEndAngle = PI - (2 * LeftStartAngle)
            RightStartAngle = PI - (2 * SashUpAngle)

            ' Left sash leg. SashUpAngle + RightStartAngle equals PI - SashUpAngle, whose sine
            ' equals that of SashUpAngle, so the left leg top is as high as the right one. The
            ' angles come from the right-side offsets and are reused for the left by that
            ' symmetry.
            Point1 = New PointF(StartX + SashToFrameLeftSide, CSng(ArcCenterY + RightEndAngle * Sin(SashUpAngle + RightStartAngle)))
            Point2 = New PointF(StartX + SashToFrameLeftSide + SashLeftSideWidth, CSng(ArcCenterY + ArcHeight * Sin(LeftStartAngle + LeftEndAngle)))
            Point3 = New PointF(StartX + SashToFrameLeftSide + SashLeftSideWidth, StartY + SashToFrameSill + SashSillWidth)
            Point4 = New PointF(StartX + SashToFrameLeftSide, StartY + SashToFrameSill)
            ' Each leg quad is passed the mirrored or plain sash offset as its front position and
            ' SashDepth as its thickness, matching the arc strip's z range.
            SashLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, -SashDepthOffset, SashDepth, SashTextureFilename, SashTextureWidth, SashTextureHeight, False, bInteriorView))

            ' Right sash leg, listed from the sill up: Point4 is the outer arc's right end and
            ' Point3 the inner arc's right end.
            Point1 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide, StartY + SashToFrameSill)
            Point2 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide - SashRightSideWidth, StartY + SashToFrameSill + SashSillWidth)
            Point3 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide - SashRightSideWidth, CSng(ArcCenterY + ArcHeight * Sin(LeftStartAngle)))
            Point4 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide, CSng(ArcCenterY + RightEndAngle * Sin(SashUpAngle)))
            SashLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, -SashDepthOffset, SashDepth, SashTextureFilename, SashTextureWidth, SashTextureHeight, False, bInteriorView))

        Else
            'Find Start and End angles for Curved Sash
            SashUpAngle = Asin((SashToFrameSill + ArcDipDistance) / RightEndAngle)
            ' Eyebrow case. The outer arc ends on the sash's bottom line StartY + SashToFrameSill,
            ' which lies SashToFrameSill + ArcDipDistance above the center, so Asin of that over
            ' the outer radius gives the end angle. The inner arc ends on the top of the sash sill
            ' in the same way. If a ratio exceeds 1, Asin returns NaN, so the radius must exceed
            ' these heights.
            LeftStartAngle = Asin((SashToFrameSill + SashSillWidth + ArcDipDistance) / ArcHeight)
            LeftEndAngle = PI - (2 * LeftStartAngle)
            RightStartAngle = PI - (2 * SashUpAngle)

        End If

        '*************************************************************************
        'Draw Arc Sash
        '*************************************************************************
        SashArcLength = ArcHeight * Abs(LeftEndAngle)
        ' The outer arc length sets the V texture coordinate along the strip.
        SashOuterArcLength = RightEndAngle * Abs(RightStartAngle)

        ArcStartAngle = SashUpAngle
        ArcEndAngle = LeftStartAngle
        ' Both arcs are walked from their right ends in GrilleDivisions equal steps, so the last
        ' step lands on each left end.
        ArcAngleIncrement = RightStartAngle / GrilleDivisions
        ArcIntervalAngleIncrement = LeftEndAngle / GrilleDivisions

        ' The strip starts with three vertices at the right end: inner front, outer front and
        ' inner back. ArcPoint1 keeps the first inner point and is later used for the bottom rail.
        ArcPoint1 = New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -SashDepthOffset)
        ArcPoint2 = New Point3D(flipReference * (TotalDistance + RightEndAngle * Cos(ArcStartAngle)), ArcCenterY + RightEndAngle * Sin(ArcStartAngle), -SashDepthOffset)
        ArcPoint3 = New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -SashDepthOffset - SashDepth)

        ' ArchCenterX is the unflipped x of the outer arc's left end. ArchCenterDeltaX is the span
        ' to the right end, because flipReference applied twice cancels; ends at 2 and 58 give 56.
        ArchCenterX = CSng(TotalDistance + RightEndAngle * Cos(SashUpAngle + RightStartAngle))
        ArchCenterDeltaX = CSng(flipReference * ArcPoint2.X - ArchCenterX)

        Dim ArchTriangleMesh As New Draw3DMesh
        With ArchTriangleMesh
            ' Capacity hints only: the lists still grow, since 3 + 45 * 3 vertices are added.
            .Positions = New List(Of Point3D)(GrilleDivisions * 3)
            .TriangleIndices = New List(Of Integer)
            .Normals = New List(Of Vector3D)(GrilleDivisions * 3)
            .Positions.Add(ArcPoint1)
            .Positions.Add(ArcPoint2)
            .Positions.Add(ArcPoint3)
            'Add Normal
            .Normals.Add(New Vector3D(0, 0, 1))
            .Normals.Add(New Vector3D(0, 0, 1))
            ' The two front vertices face +z. The inner back vertex gets a normal built from the
            ' inner arc angle and normalized to unit length.
            Normal1 = New Vector3D(flipReference * (-ArcHeight * Cos(ArcEndAngle)), ArcHeight * Sin(ArcEndAngle), 0)
            Normal1.Normalize()
            .Normals.Add(Normal1)
            .TextureCoordinates = New List(Of System.Windows.Point)
            ' U runs across the head width and depth of the sash texture; V starts at the sill
            ' width for inner vertices and at 0 for the outer one.
            .TextureCoordinates.Add(New System.Windows.Point(SashHeadWidth / SashTextureWidth, SashSillWidth / SashTextureHeight))
            .TextureCoordinates.Add(New System.Windows.Point(0, 0 / SashTextureHeight))
            .TextureCoordinates.Add(New System.Windows.Point((SashHeadWidth + SashDepth) / SashTextureWidth, SashSillWidth / SashTextureHeight))

            Dim Index As Integer
            ' Each step appends a new triplet plus four triangles joining it to the previous
            ' triplet: two fill the front face between the inner and outer arcs, and two fill the
            ' inner curved face between front and back.
            For Index = 1 To GrilleDivisions
                ArcEndAngle = ArcEndAngle + ArcIntervalAngleIncrement
                ArcStartAngle = ArcStartAngle + ArcAngleIncrement
                .Positions.Add(New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -SashDepthOffset))
                .Positions.Add(New Point3D(flipReference * (TotalDistance + RightEndAngle * Cos(ArcStartAngle)), ArcCenterY + RightEndAngle * Sin(ArcStartAngle), -SashDepthOffset))
                .Positions.Add(New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -SashDepthOffset - SashDepth))
                'Add Normal
                .Normals.Add(New Vector3D(0, 0, 1))
                .Normals.Add(New Vector3D(0, 0, 1))
                Normal1 = New Vector3D(flipReference * (-ArcHeight * Cos(ArcEndAngle)), ArcHeight * Sin(ArcEndAngle), 0)
                Normal1.Normalize()
                .Normals.Add(Normal1)

                ' RunningCount - 6 to - 4 are the previous inner front, outer front and inner back
                ' vertices, and - 3 to - 1 are the new ones. The interior view lists each triangle
                ' in reverse order because mirroring x flips which side faces the viewer.
                Dim RunningCount As Integer = .Positions.Count
                If bInteriorView = True Then
                    .TriangleIndices.AddRange(New Integer() {RunningCount - 6, RunningCount - 2, RunningCount - 5, _
                                                             RunningCount - 6, RunningCount - 3, RunningCount - 2, _
                                                             RunningCount - 4, RunningCount - 3, RunningCount - 6, _
                                                             RunningCount - 4, RunningCount - 1, RunningCount - 3})
                Else
                    .TriangleIndices.AddRange(New Integer() {RunningCount - 6, RunningCount - 5, RunningCount - 2, _
                                                             RunningCount - 6, RunningCount - 2, RunningCount - 3, _
                                                             RunningCount - 4, RunningCount - 6, RunningCount - 3, _
                                                             RunningCount - 4, RunningCount - 3, RunningCount - 1})

                End If
                ' V grows with the fraction Index / GrilleDivisions. At step 9 of 45 (0.2), with
                ' an outer length of 44 and a sill width of 2, the inner vertices get (2 + 0.2 *
                ' 40) = 10 and the outer one 8.8, each divided by the texture height.
                .TextureCoordinates.Add(New System.Windows.Point(SashHeadWidth / SashTextureWidth, (SashSillWidth + (Index / GrilleDivisions) * (SashOuterArcLength - (2 * SashSillWidth))) / SashTextureHeight))
                .TextureCoordinates.Add(New System.Windows.Point(0, (Index / GrilleDivisions) * SashOuterArcLength / SashTextureHeight))
                .TextureCoordinates.Add(New System.Windows.Point((SashHeadWidth + SashDepth) / SashTextureWidth, (SashSillWidth + (Index / GrilleDivisions) * (SashOuterArcLength - (2 * SashSillWidth))) / SashTextureHeight))
            Next

            ' The arc strip carries its own texture name and image path, set after all vertices
            ' are in place, and is added to the sash layer after the legs.
            .BrushImageFilename = SashTextureFilename
            .ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
            SashLayerContainer.AddPrime(ArchTriangleMesh)

        End With

        '*************************************************************************
        'Draw Horizontal Sash Frame
        '*************************************************************************
        Point1 = New PointF(ArchCenterX, StartY + SashToFrameSill)
        ' Bottom sash rail: its bottom edge runs along the sash bottom line between the outer
        ' arc's two ends, and its top edge runs between the inner arc's ends at the top of the
        ' sash sill.
        Point2 = New PointF(CSng(TotalDistance + ArcHeight * Cos(LeftStartAngle + LeftEndAngle)), StartY + SashToFrameSill + SashSillWidth)
        Point3 = New PointF(CSng(flipReference * ArcPoint1.X), StartY + SashToFrameSill + SashSillWidth)
        Point4 = New PointF(ArchCenterX + ArchCenterDeltaX, StartY + SashToFrameSill)

        SashLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, -SashDepthOffset, SashDepth, SashTextureFilename, SashTextureWidth, SashTextureHeight, False, bInteriorView))


        'Add Sash Layer to Layer List
        Glazing3DLayerList.Add(SashLayerContainer)


        '*****************************************************************************************
        'Draw Frame Paramaters
        '*****************************************************************************************
        Dim FrameLayerContainer As New LayerContainer("Frame")
        ' The frame pass reuses the same variables: ArcHeight becomes the frame's inner radius,
        ' equal to the sash's outer radius, and RightEndAngle becomes the full radius.
        ArcHeight = ArcRadius - SashToFrameHead
        RightEndAngle = ArcRadius
        If ArcDipAngle > 0 Then
            ' Legs case: SashUpAngle is where the full circle meets the frame side edge, and
            ' LeftStartAngle is where the inner radius meets the sash-to-frame side line.
            SashUpAngle = Acos(TotalFrameWidth / 2 / ArcRadius)
            LeftStartAngle = Acos((TotalFrameWidth / 2 - SashToFrameRightSide) / (ArcRadius - SashToFrameHead))
            LeftEndAngle = PI - (2 * LeftStartAngle)
            RightStartAngle = PI - (2 * SashUpAngle)

            ' Left frame leg, from the base up to StartY + ArcDipAngle, the height where the
            ' circle meets the side edge.
            Point1 = New PointF(StartX, CSng(StartY + ArcDipAngle))
            Point2 = New PointF(StartX + SashToFrameLeftSide, CSng(ArcCenterY + ArcHeight * Sin(LeftStartAngle + LeftEndAngle)))
            Point3 = New PointF(StartX + SashToFrameLeftSide, StartY + SashToFrameSill)
            Point4 = New PointF(StartX, StartY)

            FrameLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, 0, FrameDepth, FrameTextureFilename, FrameTextureWidth, FrameTextureHeight, False, bInteriorView))

            ' Right frame leg, mirrored, from the base corner up to the same leg height.
            Point1 = New PointF(StartX + TotalFrameWidth, StartY)
            Point2 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide, StartY + SashToFrameSill)
            Point3 = New PointF(StartX + TotalFrameWidth - SashToFrameRightSide, CSng(ArcCenterY + ArcHeight * Sin(LeftStartAngle)))
            Point4 = New PointF(StartX + TotalFrameWidth, CSng(StartY + ArcDipAngle))
            FrameLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, 0, FrameDepth, FrameTextureFilename, FrameTextureWidth, FrameTextureHeight, False, bInteriorView))

        Else
            ' Eyebrow case: Asin(dip / radius) is where the circle crosses the base line, since
            ' the center Y plus radius times that sine equals StartY. Radius 30 and dip 10 give
            ' about 0.340 rad, a sweep of about 2.462 rad, and steps of about 0.0547 rad.
            SashUpAngle = Asin(ArcDipDistance / ArcRadius)
            LeftStartAngle = Asin((SashToFrameSill + ArcDipDistance) / ArcHeight)
            LeftEndAngle = PI - (2 * LeftStartAngle)
            RightStartAngle = PI - (2 * SashUpAngle)

        End If

        '************************************************************************
        'Draw Arc Frame
        '************************************************************************
        SashArcLength = ArcHeight * Abs(LeftEndAngle)
        SashOuterArcLength = RightEndAngle * Abs(RightStartAngle)

        ArcStartAngle = SashUpAngle
        ArcEndAngle = LeftStartAngle
        ArcAngleIncrement = RightStartAngle / GrilleDivisions
        ArcIntervalAngleIncrement = LeftEndAngle / GrilleDivisions

        Dim FrameArchTriangleMesh As New Draw3DMesh
        With FrameArchTriangleMesh
            .Positions = New List(Of Point3D)(GrilleDivisions * 3)
            .TriangleIndices = New List(Of Integer)
            .Normals = New List(Of Vector3D)(GrilleDivisions * 3)

            ' The frame strip spans z = 0 to -FrameDepth and, unlike the sash, is not shifted by a
            ' depth offset.
            ArcPoint3 = New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -FrameDepth)
            ArcPoint1 = New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), 0)
            ArcPoint2 = New Point3D(flipReference * (TotalDistance + RightEndAngle * Cos(ArcStartAngle)), ArcCenterY + RightEndAngle * Sin(ArcStartAngle), 0)

            .Positions.Add(ArcPoint1)
            .Positions.Add(ArcPoint2)
            .Positions.Add(ArcPoint3)
            'Add Normal
            .Normals.Add(New Vector3D(0, 0, 1))
            .Normals.Add(New Vector3D(0, 0, 1))
            Normal1 = New Vector3D(flipReference * (-ArcHeight * Cos(ArcEndAngle)), ArcHeight * Sin(ArcEndAngle), 0)
            Normal1.Normalize()
            .Normals.Add(Normal1)
            .TextureCoordinates = New List(Of System.Windows.Point)
            ' The frame texture uses the head and sill clearances where the sash used its own
            ' widths.
            .TextureCoordinates.Add(New System.Windows.Point(SashToFrameHead / FrameTextureWidth, SashToFrameSill / FrameTextureHeight))
            .TextureCoordinates.Add(New System.Windows.Point(0, 0 / FrameTextureHeight))
            .TextureCoordinates.Add(New System.Windows.Point((SashToFrameHead + FrameDepth) / FrameTextureWidth, SashToFrameSill / FrameTextureHeight))

            Dim Index As Integer
            For Index = 1 To GrilleDivisions
                ArcEndAngle = ArcEndAngle + ArcIntervalAngleIncrement
                ArcStartAngle = ArcStartAngle + ArcAngleIncrement
                .Positions.Add(New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), 0))
                .Positions.Add(New Point3D(flipReference * (TotalDistance + RightEndAngle * Cos(ArcStartAngle)), ArcCenterY + RightEndAngle * Sin(ArcStartAngle), 0))
                .Positions.Add(New Point3D(flipReference * (TotalDistance + ArcHeight * Cos(ArcEndAngle)), ArcCenterY + ArcHeight * Sin(ArcEndAngle), -FrameDepth))
                'Add Normal
                .Normals.Add(New Vector3D(0, 0, 1))
                .Normals.Add(New Vector3D(0, 0, 1))
                Normal1 = New Vector3D(flipReference * (-ArcHeight * Cos(ArcEndAngle)), ArcHeight * Sin(ArcEndAngle), 0)
                Normal1.Normalize()
                .Normals.Add(Normal1)

                Dim RunningCount As Integer = .Positions.Count
                If bInteriorView = True Then
                    .TriangleIndices.AddRange(New Integer() {RunningCount - 6, RunningCount - 2, RunningCount - 5, _
                                                             RunningCount - 6, RunningCount - 3, RunningCount - 2, _
                                                             RunningCount - 4, RunningCount - 3, RunningCount - 6, _
                                                             RunningCount - 4, RunningCount - 1, RunningCount - 3})
                Else
                    .TriangleIndices.AddRange(New Integer() {RunningCount - 6, RunningCount - 5, RunningCount - 2, _
                                                             RunningCount - 6, RunningCount - 2, RunningCount - 3, _
                                                             RunningCount - 4, RunningCount - 6, RunningCount - 3, _
                                                             RunningCount - 4, RunningCount - 3, RunningCount - 1})

                End If
                ' Same V rule as the sash, with the sill clearance in place of the sash sill
                ' width.
                .TextureCoordinates.Add(New System.Windows.Point((SashToFrameHead / FrameTextureWidth), (SashToFrameSill + (Index / GrilleDivisions) * (SashOuterArcLength - (2 * SashToFrameSill))) / FrameTextureHeight))
                .TextureCoordinates.Add(New System.Windows.Point(0, ((Index / GrilleDivisions) * SashOuterArcLength) / FrameTextureHeight))
                .TextureCoordinates.Add(New System.Windows.Point(((SashToFrameHead + FrameDepth) / FrameTextureWidth), (SashToFrameSill + (Index / GrilleDivisions) * (SashOuterArcLength - (2 * SashToFrameSill))) / FrameTextureHeight))
            Next

            .BrushImageFilename = FrameTextureFilename
            .ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
            FrameLayerContainer.AddPrime(FrameArchTriangleMesh)


        End With

        '*************************************************************************
        'Draw Horizontal Frame
        '*************************************************************************
        Point1 = New PointF(StartX, StartY)
        ' Bottom frame rail: full width at StartY, with its top edge on the sash bottom line. It
        ' takes the glass bead texture, not the frame texture.
        Point2 = New PointF(CSng(TotalDistance + ArcHeight * Cos(LeftStartAngle + LeftEndAngle)), StartY + SashToFrameSill)
        Point3 = New PointF(CSng(flipReference * ArcPoint1.X), StartY + SashToFrameSill)
        Point4 = New PointF(StartX + TotalFrameWidth, StartY)

        FrameLayerContainer.AddPrime(CreateStraightComponentMesh(Point1, Point2, Point3, Point4, 0, FrameDepth, GlassBeadTextureFilename, GlassBeadTextureWidth, GlassBeadTextureHeight, False, bInteriorView))

        ' Layers go into the list in the order sash, frame, then hit test.
        Glazing3DLayerList.Add(FrameLayerContainer) 'Add Frame Layer to Layer List


        '********************************************************************************************
        'Add a rectangle to the frame layer container to include an arch.  This rectangle is created
        ' from the start x and start y of the overall mullion and the rectangle that encloses the arch.
        ' This allows us to do hittesting accurately for the arch and rectangle of the eyebrow.
        '********************************************************************************************
        Dim ArchHitTestLayer As LayerContainer
        '******************************************
        'Add a Layer Container to hold hittest arc(hidden)
        '******************************************
        ArchHitTestLayer = GetRadiusHitTestLayer(TotalDistance, ArcCenterY, RightEndAngle, SashUpAngle, RightStartAngle, bInteriorView, GrilleDivisions)

        ' The hit-test arc is built from the frame pass's values: full radius, start angle and
        ' sweep. With legs, a rectangle from StartY up to the leg height across the full width is
        ' merged into the same layer, so the straight part of the unit also registers hits.
        If ArcDipAngle > 0 Then
            Dim FrameHitTestLayer As LayerContainer
            FrameHitTestLayer = GetRectangleHitTestLayer(StartX, StartY, CSng(ArcDipAngle), TotalFrameWidth, bInteriorView)
            ArchHitTestLayer.oPrimes.AddRange(FrameHitTestLayer.oPrimes) 'Add Layer Container to Hold Hittest Rectanle(hidden)
        End If

        Glazing3DLayerList.Add(ArchHitTestLayer)

        Dim compLayer As Object
        ' Each collected layer is added to the section's prime container in list order.
        Dim pcGrid As PrimeContainer = window.GetPC(drawingSection)
        For Each compLayer In Glazing3DLayerList
            pcGrid.AddLayer(compLayer)
        Next
        ' The grille is drawn after the layers and is given the possibly mirrored sash offset and
        ' the sash depth.
        DrawGrilleForWindow3D(window, drawingSection, parameters, SashDepthOffset, SashDepth)

    End Sub

#End Region

End Class
