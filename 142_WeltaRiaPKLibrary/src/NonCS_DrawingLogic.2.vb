' Builds drawing primes for mulls and for the common object that groups windows, and sends each
' drawing section to the matching drawing routine. The mull path turns a mull's shape (peaked,
' arched, sloped or plain rectangle) into one flat textured mesh in the z = 0 plane, mirrors it in
' X for interior views, and stores it in the mull's prime container for that section. The common
' path picks elevation, cross-section, detail or general drawing from the section, then sets the
' draw order of the named image layers of each window. Detail drawings, their XAML paths and their
' DXF text all come from the components that GetCurrentDetailComponents returns, which is empty
' here unless a subclass overrides it.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports DorroTo.RenderControl.Primes
Imports System.Windows.Media.Media3D
Imports Meta.Numerics.Functions
Imports ZALDETIA.CommonLibrary
Imports System.Resources
Imports ZALDETIA.Languages
Imports System.Text
Imports System.Collections.Generic
Imports ZALDETIA.DrawingLibrary


Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "  Mull3D Object  "
    ' Draws the Mull object
    Private Sub DrawMull3D(ByVal currentMull As Mull, ByVal section As DrawingSection, ByVal parameters As ParametricItemList)

        ' The mull's prime container for the section is cleared before any check, so a missing
        ' texture, texture height or texture width parameter, or a NotEstablished mull type,
        ' leaves the mull with no primes in that section. Texture height and width divide every
        ' texture coordinate: u is the distance from StartX over the texture width, and v is the
        ' distance down from the shape's top over the texture height, so u = 1 marks one texture
        ' width.
        Dim ddMullTextureHeight, ddMullTextureWidth As Single
        Dim xSign As Integer
        Dim textureFilename As String
        Dim bInteriorView As Boolean
        Dim pcMull As PrimeContainer = currentMull.GetPC(section)


        pcMull.ID = currentMull.MullID
        pcMull.ClearPrimes()

        If parameters.Item("Mull Texture") IsNot Nothing Then

            If parameters.Item("Mull Texture Height") Is Nothing Then
                Return
            End If

            If parameters.Item("Mull Texture Width") Is Nothing Then
                Return
            End If

            ' Only an "Interior View" value equal to "true" in any letter case selects the
            ' interior view; a missing parameter or any other text gives the exterior view.
            bInteriorView = If(parameters.Item("Interior View") IsNot Nothing AndAlso String.Equals(parameters.Item("Interior View").sB, "true", StringComparison.InvariantCultureIgnoreCase), True, False)

            ' Multiplying every X by xSign mirrors the mesh about x = 0, which also reverses
            ' triangle winding; that is why each shape below swaps its index order when
            ' bInteriorView is set.
            xSign = If(bInteriorView = True, -1, 1) 'negative value for interior view, positive for exterior

            ddMullTextureHeight = parameters.Item("Mull Texture Height").f
            ddMullTextureWidth = parameters.Item("Mull Texture Width").f
            textureFilename = parameters.Item("Mull Texture").sB

            If (currentMull.MullType <> MullTypes.NotEstablished) Then

                ' The checks below run in this order, so the first cast that succeeds picks the
                ' shape; a shape of none of these types, or no shape, falls through to the plain
                ' rectangle.
                Dim pointTopShape As Mull.PointTop = TryCast(currentMull.GetShape(), Mull.PointTop)
                Dim rad As Mull.Radius = TryCast(currentMull.GetShape(), Mull.Radius)
                Dim slopeShape As Mull.Slope = TryCast(currentMull.GetShape(), Mull.Slope)

                ' baseX is the mull's right edge and baseY its top edge; the pointed and arched
                ' shapes build on these.
                Dim baseX As Single = currentMull.StartX + currentMull.Width
                Dim baseY As Single = currentMull.StartY + currentMull.Height

                If pointTopShape IsNot Nothing Then

                    Dim pyramidHalfWidth As Single = currentMull.Width / 2.0F
                    Dim pyramidX As Single = currentMull.StartX + pyramidHalfWidth
                    ' The apex sits PeakHeight above the top edge (StartY + Height), centred
                    ' across the width.
                    Dim pyramidY As Single = baseY + pointTopShape.PeakHeight

                    Dim mp As New Draw3DMesh

                    mp.Positions = New List(Of Point3D)(5)
                    ' Five points: bottom-left, bottom-right, right shoulder at RightHeight, apex,
                    ' left shoulder at LeftHeight; the shoulder heights are used as absolute Y
                    ' values, not as offsets from StartY.
                    mp.Positions.Add(New Point3D(xSign * currentMull.StartX, currentMull.StartY, 0)) 'p0
                    mp.Positions.Add(New Point3D(xSign * baseX, currentMull.StartY, 0)) 'p1
                    mp.Positions.Add(New Point3D(xSign * baseX, pointTopShape.RightHeight, 0)) 'p2
                    mp.Positions.Add(New Point3D(xSign * pyramidX, pyramidY, 0)) 'p3
                    mp.Positions.Add(New Point3D(xSign * currentMull.StartX, pointTopShape.LeftHeight, 0)) 'p4

                    If (bInteriorView = True) Then
                        ' Three triangles cover the pentagon: the lower part as (0,1,2) and
                        ' (0,2,4), the peak as (2,3,4); the interior list holds the same triangles
                        ' with two indices swapped to undo the X mirror.
                        mp.TriangleIndices = New List(Of Integer)({0, 2, 1, 0, 4, 2, 2, 4, 3})
                    Else
                        mp.TriangleIndices = New List(Of Integer)({0, 1, 2, 0, 2, 4, 2, 3, 4})
                    End If

                    ' All normals point along +Z in both views; only the winding changes for the
                    ' interior.
                    mp.Normals = New List(Of Vector3D)(5)
                    For i As Integer = 0 To 4
                        mp.Normals.Add(New Vector3D(0, 0, 1))
                    Next

                    mp.TextureCoordinates = New List(Of System.Windows.Point)(5)
                    ' v is measured down from the apex: with StartY 0, Height 100 and PeakHeight
                    ' 20, pyramidY is 120, so the bottom corners get v = 120 / texture height and
                    ' the apex gets v = 0.
                    mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, (pyramidY - currentMull.StartY) / ddMullTextureHeight))
                    mp.TextureCoordinates.Add(New System.Windows.Point((baseX - currentMull.StartX) / ddMullTextureWidth, (pyramidY - currentMull.StartY) / ddMullTextureHeight))
                    mp.TextureCoordinates.Add(New System.Windows.Point((baseX - currentMull.StartX) / ddMullTextureWidth, (pyramidY - pointTopShape.RightHeight) / ddMullTextureHeight))
                    mp.TextureCoordinates.Add(New System.Windows.Point((pyramidX - currentMull.StartX) / ddMullTextureWidth, 0.0F))
                    mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, (pyramidY - pointTopShape.LeftHeight) / ddMullTextureHeight))
                    mp.BrushImageFilename = textureFilename
                    mp.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
                    pcMull.AddPrime(mp)

                ElseIf rad IsNot Nothing Then

                    ' Each y lies on the upper half of the circle around (XCenter, YCenter): (r +
                    ' dx)(r - dx) equals r² - dx², so r 50, XCenter 0, YCenter 10 and x 30 give
                    ' sqrt(1600) + 10 = 50. If x lies farther than r from XCenter the product is
                    ' negative and Sqrt returns NaN.
                    Dim y0 As Single = CSng(Sqrt((rad.MullRadius + currentMull.StartX - rad.XCenter) * (rad.MullRadius - currentMull.StartX + rad.XCenter)) + rad.YCenter)
                    Dim y2 As Single = CSng(Sqrt((rad.MullRadius + baseX - rad.XCenter) * (rad.MullRadius - baseX + rad.XCenter)) + rad.YCenter)
                    Dim x3 As Single = currentMull.StartX + currentMull.Width / 2
                    Dim y3 As Single = CSng(Sqrt((rad.MullRadius + x3 - rad.XCenter) * (rad.MullRadius - x3 + rad.XCenter)) + rad.YCenter)
                    ' The highest of the three arc points becomes the texture's v = 0 line, so the
                    ' arched texture is measured down from its peak, as in the pointed shape.
                    Dim maxY As Single = Max(Max(y3, y0), y2)

                    Dim mr As New Draw3DMesh

                    mr.Positions = New List(Of Point3D)(5)
                    ' The arc is represented only by its two ends and its midpoint, so the top is
                    ' drawn as two straight edges meeting at x3.
                    mr.Positions.Add(New Point3D(xSign * currentMull.StartX, currentMull.StartY, 0))
                    mr.Positions.Add(New Point3D(xSign * baseX, currentMull.StartY, 0))
                    mr.Positions.Add(New Point3D(xSign * baseX, y2, 0))
                    mr.Positions.Add(New Point3D(xSign * x3, y3, 0))
                    mr.Positions.Add(New Point3D(xSign * currentMull.StartX, y0, 0))


                    If (bInteriorView = True) Then
                        mr.TriangleIndices = New List(Of Integer)({0, 2, 1, 0, 4, 2, 2, 4, 3})
                    Else
                        mr.TriangleIndices = New List(Of Integer)({0, 1, 2, 0, 2, 4, 2, 3, 4})
                    End If

                    mr.Normals = New List(Of Vector3D)(5)
                    For i As Integer = 0 To 4
                        mr.Normals.Add(New Vector3D(0, 0, 1))
                    Next

                    mr.TextureCoordinates = New List(Of System.Windows.Point)(5)
                    mr.TextureCoordinates.Add(New System.Windows.Point(0.0F, (maxY - currentMull.StartY) / ddMullTextureHeight))
                    mr.TextureCoordinates.Add(New System.Windows.Point((baseX - currentMull.StartX) / ddMullTextureWidth, (maxY - currentMull.StartY) / ddMullTextureHeight))
                    mr.TextureCoordinates.Add(New System.Windows.Point((baseX - currentMull.StartX) / ddMullTextureWidth, (maxY - y2) / ddMullTextureHeight))
                    mr.TextureCoordinates.Add(New System.Windows.Point((x3 - currentMull.StartX) / ddMullTextureWidth, (maxY - y3) / ddMullTextureHeight))
                    mr.TextureCoordinates.Add(New System.Windows.Point(0.0F, (maxY - y0) / ddMullTextureHeight))
                    mr.BrushImageFilename = textureFilename
                    mr.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
                    pcMull.AddPrime(mr)

                ElseIf slopeShape IsNot Nothing Then

                    Dim ms As New Draw3DMesh

                    ms.Positions = New List(Of Point3D)(4)
                    ms.Positions.Add(New Point3D(xSign * (currentMull.StartX), currentMull.StartY, 0))
                    ms.Positions.Add(New Point3D(xSign * (currentMull.StartX + currentMull.Width), currentMull.StartY, 0))

                    ' IN puts TallSide at the right edge and ShortSide at the left; any other
                    ' facing swaps them. Both are offsets from StartY.
                    If slopeShape.Facing = FacingTypes.IN Then
                        ms.Positions.Add(New Point3D(xSign * (currentMull.StartX + currentMull.Width), currentMull.StartY + slopeShape.TallSide, 0))
                        ms.Positions.Add(New Point3D(xSign * (currentMull.StartX), currentMull.StartY + slopeShape.ShortSide, 0))
                    Else 'facing = OUT
                        ms.Positions.Add(New Point3D(xSign * (currentMull.StartX + currentMull.Width), currentMull.StartY + slopeShape.ShortSide, 0))
                        ms.Positions.Add(New Point3D(xSign * (currentMull.StartX), currentMull.StartY + slopeShape.TallSide, 0))
                    End If

                    If (bInteriorView = True) Then
                        ms.TriangleIndices = New List(Of Integer)({0, 2, 1, 0, 3, 2})
                    Else
                        ms.TriangleIndices = New List(Of Integer)({0, 1, 2, 0, 2, 3})
                    End If

                    ms.Normals = New List(Of Vector3D)(4)
                    For i As Integer = 0 To 3
                        ms.Normals.Add(New Vector3D(0, 0, 1))
                    Next

                    ms.TextureCoordinates = New List(Of System.Windows.Point)(4)
                    ' v = 0 is the top of the tall side, so the bottom edge gets TallSide /
                    ' texture height and the short corner gets the height difference; TallSide 80,
                    ' ShortSide 30 and texture height 100 give 0.8 at the bottom and 0.5 at the
                    ' short corner.
                    ms.TextureCoordinates.Add(New System.Windows.Point(0.0F, slopeShape.TallSide / ddMullTextureHeight))
                    ms.TextureCoordinates.Add(New System.Windows.Point(currentMull.Width / ddMullTextureWidth, slopeShape.TallSide / ddMullTextureHeight))

                    If slopeShape.Facing = FacingTypes.IN Then
                        ms.TextureCoordinates.Add(New System.Windows.Point(currentMull.Width / ddMullTextureWidth, 0.0F))
                        ms.TextureCoordinates.Add(New System.Windows.Point(0.0F, (slopeShape.TallSide - slopeShape.ShortSide) / ddMullTextureHeight))
                    Else 'facing = OUT
                        ms.TextureCoordinates.Add(New System.Windows.Point(currentMull.Width / ddMullTextureWidth, (slopeShape.TallSide - slopeShape.ShortSide) / ddMullTextureHeight))
                        ms.TextureCoordinates.Add(New System.Windows.Point(0.0F, 0.0F))
                    End If

                    ms.BrushImageFilename = textureFilename
                    ms.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
                    pcMull.AddPrime(ms)
                Else

                    Dim mp As New Draw3DMesh

                    mp.Positions = New List(Of Point3D)(4)
                    mp.Positions.Add(New Point3D(xSign * currentMull.StartX, currentMull.StartY, 0))
                    mp.Positions.Add(New Point3D(xSign * (currentMull.StartX + currentMull.Width), currentMull.StartY, 0))
                    mp.Positions.Add(New Point3D(xSign * (currentMull.StartX + currentMull.Width), currentMull.StartY + currentMull.Height, 0))
                    mp.Positions.Add(New Point3D(xSign * currentMull.StartX, currentMull.StartY + currentMull.Height, 0))

                    If (bInteriorView = True) Then
                        mp.TriangleIndices = New List(Of Integer)({0, 2, 1, 0, 3, 2})
                    Else
                        mp.TriangleIndices = New List(Of Integer)({0, 1, 2, 0, 2, 3})
                    End If

                    mp.Normals = New List(Of Vector3D)(4)
                    For i As Integer = 0 To 3
                        mp.Normals.Add(New Vector3D(0, 0, 1))
                    Next

                    mp.TextureCoordinates = New List(Of System.Windows.Point)(4)
                    ' When the mull is taller than wide, the texture is scaled by width across and
                    ' height down; otherwise the two mull dimensions trade places in the
                    ' coordinates, so Width 60, Height 4, texture width 2 and height 10 give u up
                    ' to 4 / 2 = 2 and v up to 60 / 10 = 6. A square mull takes this second path.
                    If currentMull.Height > currentMull.Width Then
                        mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, currentMull.Height / ddMullTextureHeight))
                        mp.TextureCoordinates.Add(New System.Windows.Point(currentMull.Width / ddMullTextureWidth, currentMull.Height / ddMullTextureHeight))
                        mp.TextureCoordinates.Add(New System.Windows.Point(currentMull.Width / ddMullTextureWidth, 0.0F))
                        mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, 0.0F))
                    Else
                        mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, currentMull.Width / ddMullTextureHeight))
                        mp.TextureCoordinates.Add(New System.Windows.Point(currentMull.Height / ddMullTextureWidth, currentMull.Width / ddMullTextureHeight))
                        mp.TextureCoordinates.Add(New System.Windows.Point(currentMull.Height / ddMullTextureWidth, 0.0F))
                        mp.TextureCoordinates.Add(New System.Windows.Point(0.0F, 0.0F))
                    End If

                    mp.BrushImageFilename = textureFilename
                    mp.ImageRelativePath = DataAccess.ConfiguratorImagesRelativePath
                    pcMull.AddPrime(mp)

                End If

            End If
        End If

    End Sub
#End Region

#Region "  Common  "
    ''' <summary>
    ''' Entry point with no section argument; logs its tag and draws with section index 0 through
    ''' IndexedCommonDrawMe, so an override of that method also changes this path.
    ''' </summary>
    Public Overridable Sub CommonDrawMe(ByVal SourceCommon As MIREVELCommon)

        StatusLogging.WriteSimpleLogMessage("<CommonDrawMe>")

        ' Create primes to represent the object at the respective tab.  Primes are object oriented shapes, and
        ' are defined in the RenderControl dll.
        IndexedCommonDrawMe(SourceCommon, 0)
    End Sub

    ''' <summary>
    ''' Draws SourceCommon for a numeric section: each of the two cross-section numbers fetches its
    ''' DrawingSection and draws all windows into the common's container for it, and any other
    ''' number uses CommonDrawMePrivate. Whichever branch ran, the layer draw order is then reset on
    ''' each window's prime container.
    ''' </summary>
    Public Overridable Sub IndexedCommonDrawMe(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal DrawSection As Integer)

        StatusLogging.WriteSimpleLogMessage("<IndexedCommonDrawMe>")
        Select Case DrawSection
            Case DrawingSectionEnum.CrossSectionedElevationDrawingSection
                Dim elevationDrawingSection As DrawingSection = GetCrossSectionedElevationDrawingSection()
                CrossSectionedElevationDrawingLogic( _
                    WindowListToArray(SourceCommon.Windows), _
                    SourceCommon.GetPC(elevationDrawingSection), _
                    elevationDrawingSection)
            Case DrawingSectionEnum.CrossSectionDrawingSection
                Dim crossSectionDrawingSection As DrawingSection = GetCrossSectionDrawingSection()
                CrossSectionedElevationDrawingLogic( _
                    WindowListToArray(SourceCommon.Windows), _
                    SourceCommon.GetPC(crossSectionDrawingSection), _
                    crossSectionDrawingSection)
            Case Else
                CommonDrawMePrivate(SourceCommon)
        End Select

        'reorder the image layers 
        For Each win As Window In SourceCommon.Windows
            ' Windows without a prime container are skipped. Layer names must match exactly,
            ' including case; other layers keep their draw order.
            If win IsNot Nothing AndAlso win.oPC IsNot Nothing Then

                For Each Layer As LayerContainer In win.oPC.oLayers
                    Select Case Layer.sLayerName
                        Case "Slab Images"
                            ' Slab images go to the contiguous background order; glass images go
                            ' behind them only when DrawGlassImageBehindSlab says so for that
                            ' window, and otherwise to the ordinary image order.
                            Layer.DrawOrder = PrimeSortOrder.ContiguousBackgroundImages

                        Case "Glass Images"
                            If DrawGlassImageBehindSlab(win) Then
                                Layer.DrawOrder = PrimeSortOrder.GlassImages_BehindSlabImages
                            Else
                                Layer.DrawOrder = PrimeSortOrder.Images
                            End If
                    End Select
                Next

            End If
        Next


    End Sub

    ''' <summary>
    ''' The base answer is False, so glass images use the ordinary image order unless a subclass
    ''' overrides this per window.
    ''' </summary>
    Public Overridable Function DrawGlassImageBehindSlab(ByVal SourceWindow As WeltaRia.AWindow) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' This function routes execution to the correct "DrawMe" method depending on the drawing 
    ''' section being updated.
    ''' </summary>
    Public Overridable Sub SectionedCommonDrawMe(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal DrawSection As WeltaRia.DrawingSection)

        ' Detail sections are filled from components, and the two cross-section numbers draw into
        ' this section's container. Dimension detail sections are left as they are, while any
        ' other section triggers a full redraw through IndexedCommonDrawMe with index 0, which
        ' does not use the DrawSection passed here.
        If DrawSection.DesignPointDetail Then

            FillDetailPrimeContainers(SourceCommon, DrawSection)

        Else

            Select Case DrawSection.DrawMeNumber
                Case DrawingSectionEnum.CrossSectionedElevationDrawingSection, DrawingSectionEnum.CrossSectionDrawingSection
                    CrossSectionedElevationDrawingLogic(WindowListToArray(SourceCommon.Windows), SourceCommon.GetPC(DrawSection), DrawSection)
                Case Else
                    If DrawMeNumberIsDimensionDetail(DrawSection) Then
                        'no need to override draw behavior for dimension details
                    Else
                        IndexedCommonDrawMe(SourceCommon, 0)
                    End If
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds a detail section's container as at most one layer named after the section. Only
    ''' primes whose runtime type name is exactly DrawLine or DrawArc are kept, so other prime
    ''' types, subclasses of these included, are dropped. Components are visited in list order and
    ''' their primes are kept in that order.
    ''' </summary>
    Public Overridable Sub FillDetailPrimeContainers( _
        ByVal SourceCommon As WeltaRia.MIREVELCommon, _
        ByVal DrawSection As WeltaRia.DrawingSection)

        Dim pc As PrimeContainer = SourceCommon.GetPC(DrawSection)
        pc.ClearPrimes()

        Dim Layer As New LayerContainer()

        Dim componentList As List(Of IComponent) = GetCurrentDetailComponents(DrawSection, SourceCommon)
        For Each komponent As IComponent In componentList
            For Each aDrawItem As ADrawItems In komponent.GenerateGeneralPrimeList()
                Dim primeName As String = aDrawItem.GetType.ToString

                Select Case primeName
                    Case "DorroTo.RenderControl.Primes.DrawLine"
                        DirectCast(Layer, LayerContainer).AddPrime(aDrawItem)
                    Case "DorroTo.RenderControl.Primes.DrawArc"
                        DirectCast(Layer, LayerContainer).AddPrime(aDrawItem)
                End Select
            Next
        Next

        Layer.sLayerName = DrawSection.DisplayName

        ' An empty layer is not added, so when no component yields lines or arcs the container
        ' stays cleared with no layers, as happens with the base GetCurrentDetailComponents.
        If Layer.oPrimes.Count > 0 Then DirectCast(pc, PrimeContainer).AddLayer(Layer)

    End Sub

    ''' <summary>
    ''' Appends each detail component's XAML path string, in list order, to sbXAML, then the
    ''' section's display name to sbDisplayName; neither builder is cleared first, and with no
    ''' components only the name is added.
    ''' </summary>
    Public Overridable Sub GetDetailXamlPathString(ByVal DrawSection As WeltaRia.DrawingSection, _
                                                   ByVal sbXAML As System.Text.StringBuilder, _
                                                   ByVal sbDisplayName As System.Text.StringBuilder, _
                                                   ByVal oC As WeltaRia.MIREVELCommon)

        Dim componentList As List(Of IComponent) = GetCurrentDetailComponents(DrawSection, oC)
        For Each komponent As IComponent In componentList
            sbXAML.Append(komponent.GetXAMLPathString())
        Next

        sbDisplayName.Append(DrawSection.DisplayName)
    End Sub

    ''' <summary>
    ''' Writes DXF text as pairs of group-code and value lines: code 0 SECTION, code 2 ENTITIES,
    ''' then each component's entities tagged with the section's display name, then ENDSEC and EOF.
    ''' With no components the result is still a complete file with an empty ENTITIES section. The
    ''' builder is appended to, not cleared.
    ''' </summary>
    Public Overridable Sub GetDetailDXFString(ByVal DrawSection As WeltaRia.DrawingSection, _
                                              ByVal sbDXF As System.Text.StringBuilder, _
                                              ByVal oC As WeltaRia.MIREVELCommon)

        sbDXF.Append("  0" & vbCrLf & "SECTION" & vbCrLf & "  2" & vbCrLf & "ENTITIES" & vbCrLf)

        Dim componentList As List(Of IComponent) = GetCurrentDetailComponents(DrawSection, oC)
        For Each komponent As IComponent In componentList
            sbDXF.Append(komponent.GetDXFPathString(DrawSection.DisplayName))
        Next

        sbDXF.Append("  0" & vbCrLf & "ENDSEC" & vbCrLf)
        sbDXF.Append("  0" & vbCrLf & "EOF" & vbCrLf)

    End Sub

    ''' <summary>
    ''' This method to be overridden by classes which inherit from this class.
    ''' </summary>
    Public Overridable Function GetCurrentDetailComponents(ByVal DrawSection As WeltaRia.DrawingSection,
                                                           ByVal oC As MIREVELCommon) As List(Of IComponent)
        ' The base returns a new empty list on each call, so the detail methods above draw or
        ' export nothing until a subclass supplies components.
        Return (New List(Of IComponent))
    End Function

    ''' <summary>
    ''' Decides from the first window alone: it follows that window to its windowset and window
    ''' group, and returns True only if one of the group's mull window groups holds this very common
    ''' object (a reference match with Is). No windows, a null first window, or any missing link
    ''' along the way gives False.
    ''' </summary>
    Public Overridable Function ShouldCommonBeDrawn(ByVal SourceCommon As WeltaRia.MIREVELCommon) As Boolean
        ShouldCommonBeDrawn = False

        If SourceCommon.Windows IsNot Nothing AndAlso SourceCommon.Windows.Count > 0 Then
            Dim oWin As WeltaRia.AWindow = SourceCommon.Windows(0)
            If oWin IsNot Nothing AndAlso oWin.ParentWindowset IsNot Nothing Then
                Dim oWinset As WeltaRia.AWindowset = oWin.ParentWindowset
                If oWinset.ParentWindowGroup IsNot Nothing Then
                    Dim oWinGrp As WeltaRia.AWindowGroup = oWinset.ParentWindowGroup
                    If oWinGrp.aMullWindowGroups IsNot Nothing Then
                        For Each oMWG As WeltaRia.AMullWindowGroup In oWinGrp.aMullWindowGroups
                            If oMWG.CommonDLL IsNot Nothing AndAlso oMWG.CommonDLL Is SourceCommon Then
                                ShouldCommonBeDrawn = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Function

#End Region

End Class
